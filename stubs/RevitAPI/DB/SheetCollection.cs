// Stand-in for the host API's SheetCollection: a named group of sheets.
namespace Autodesk.Revit.DB { public class SheetCollection : Element { } }

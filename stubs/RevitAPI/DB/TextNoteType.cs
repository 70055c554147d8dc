// Stand-in for the host API's TextNoteType: a text style (size, font... are its parameters in the model file).
namespace Autodesk.Revit.DB { public class TextNoteType : ElementType { } }

// Stand-in for the host API's TransactWithCentralOptions.
namespace Autodesk.Revit.DB { public class TransactWithCentralOptions { } }

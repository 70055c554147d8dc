// Stand-in for the host API's Result of a command.
namespace Autodesk.Revit.UI { public enum Result { Failed = -1, Succeeded = 0, Cancelled = 1 } }

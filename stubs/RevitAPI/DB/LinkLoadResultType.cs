// Stand-in for the host API's LinkLoadResultType: how loading a link ended (only the outcomes the stand-in gives).
namespace Autodesk.Revit.DB { public enum LinkLoadResultType { LinkLoaded, FileNotFound } }

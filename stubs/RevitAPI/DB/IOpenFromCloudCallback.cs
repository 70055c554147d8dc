// Stand-in for the host API's IOpenFromCloudCallback.
namespace Autodesk.Revit.DB { public interface IOpenFromCloudCallback { } }

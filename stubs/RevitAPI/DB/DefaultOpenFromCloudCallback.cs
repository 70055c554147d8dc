// Stand-in for the host API's DefaultOpenFromCloudCallback.
namespace Autodesk.Revit.DB { public class DefaultOpenFromCloudCallback : IOpenFromCloudCallback { } }

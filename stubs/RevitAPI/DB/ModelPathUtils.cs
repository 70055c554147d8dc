// Stand-in for the host API's ModelPathUtils.
namespace Autodesk.Revit.DB
{
    public static class ModelPathUtils
    {
        public static string CloudRegionUS => "US";
        /// <summary>A cloud model's path (this stand-in has no cloud to open it from).</summary>
        public static ModelPath ConvertCloudGUIDsToCloudPath(string region, System.Guid projectGuid, System.Guid modelGuid) => new ModelPath("cloud://" + region + "/" + projectGuid + "/" + modelGuid);
        public static string ConvertModelPathToUserVisiblePath(ModelPath path) => path.Path;
        public static ModelPath ConvertUserVisiblePathToModelPath(string path) => new ModelPath(path);
    }
}

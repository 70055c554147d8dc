// Stand-in for the host API's LinkLoadResult: the outcome of loading or reloading a link.
namespace Autodesk.Revit.DB
{
    public class LinkLoadResult
    {
        internal LinkLoadResult(LinkLoadResultType loadResult) { LoadResult = loadResult; }
        public LinkLoadResultType LoadResult { get; }
        public static bool IsCodeSuccess(LinkLoadResultType resultType) => resultType == LinkLoadResultType.LinkLoaded;
    }
}

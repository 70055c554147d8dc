// Stand-in for the host API's CADLinkType: a linked CAD file (its "file" attribute, beside the model); a reload reads the file again and notes the time in "reloaded", or fails when the file is missing.
using System.IO;
namespace Autodesk.Revit.DB
{
    public class CADLinkType : ElementType
    {
        public LinkLoadResult Reload()
        {
            var file = Get("file");
            if (file == null || !File.Exists(Path.Combine(Path.GetDirectoryName(Document.ModelFile ?? Document.PathName) ?? "", file)))
                return new LinkLoadResult(LinkLoadResultType.FileNotFound);
            Set("reloaded", System.DateTime.Now.ToString("s"));
            return new LinkLoadResult(LinkLoadResultType.LinkLoaded);
        }
    }
}

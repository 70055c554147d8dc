// Stand-in for the host API's RevitLinkInstance: a placed link of another model; the model file's element names that model's file in its 'file' attribute (beside the host model), which opens as the link's document.
using System.IO;
namespace Autodesk.Revit.DB
{
    public class RevitLinkInstance : Instance
    {
        protected internal RevitLinkInstance() { }
        /// <summary>The linked model, opened from the file named by the element (Nothing when unloaded or missing).</summary>
        public Document GetLinkDocument()
        {
            var file = Get("file");
            if (string.IsNullOrEmpty(file)) return null;
            var full = Path.Combine(Path.GetDirectoryName(Document.ModelFile ?? Document.PathName) ?? "", file);
            if (!File.Exists(full)) return null;
            var doc = Document.Application.OpenDocumentFile(full);
            doc.IsLinked = true;
            return doc;
        }
    }
}

// Stand-in for the host API's ExternalFileUtils: the files a model refers to: the model files of its Revit links and the files of its CAD links.
using System.Collections.Generic;
using System.IO;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public static class ExternalFileUtils
    {
        public static ICollection<ElementId> GetAllExternalFileReferences(Document document) => document.Elements.Values.Where(e => (e is RevitLinkInstance || e is CADLinkType) && e.Get("file") != null).Select(e => e.Id).ToList();
        public static ExternalFileReference GetExternalFileReference(Document document, ElementId elementId)
        {
            var file = document.GetElement(elementId)?.Get("file");
            return file == null ? null : new ExternalFileReference(document.GetElement(elementId) is CADLinkType ? ExternalFileReferenceType.CADLink : ExternalFileReferenceType.RevitLink, new ModelPath(Path.Combine(Path.GetDirectoryName(document.ModelFile ?? document.PathName) ?? "", file)));
        }
    }
}

// Stand-in for the host API's ExternalFileReference: a file a model refers to (a link's "file", beside the model).
namespace Autodesk.Revit.DB
{
    public class ExternalFileReference
    {
        readonly ModelPath path;
        internal ExternalFileReference(ExternalFileReferenceType type, ModelPath path) { ExternalFileReferenceType = type; this.path = path; }
        public ExternalFileReferenceType ExternalFileReferenceType { get; }
        public ModelPath GetAbsolutePath() => path;
    }
}

// Stand-in for the host API's RevisionSettings: how revisions are numbered (a model-file value, <extra revisionNumbering>).
namespace Autodesk.Revit.DB
{
    public class RevisionSettings
    {
        readonly Document doc;
        RevisionSettings(Document document) { doc = document; }
        public static RevisionSettings GetRevisionSettings(Document document) => new RevisionSettings(document);
        public RevisionNumbering RevisionNumbering => (string)doc.Extra.Attribute("revisionNumbering") == "PerSheet" ? RevisionNumbering.PerSheet : RevisionNumbering.PerProject;
    }
}

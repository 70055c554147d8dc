// Stand-in for the host API's Workset: a <workset id name kind> entry of the model file.
namespace Autodesk.Revit.DB
{
    public class Workset
    {
        internal Workset(int id, string name, WorksetKind kind) { Id = new WorksetId(id); Name = name; Kind = kind; }
        public WorksetId Id { get; }
        public string Name { get; }
        public WorksetKind Kind { get; }        /// <summary>A new user workset (a <workset> entry of the model file).</summary>
        public static Workset Create(Document document, string name)
        {
            document.CheckModifiable();
            if (!WorksetTable.IsWorksetNameUnique(document, name)) throw new Exceptions.ArgumentException("The workset name is already in use.");
            var id = System.Linq.Enumerable.Max(System.Linq.Enumerable.Select(document.Extra.Elements("workset"), x => (int?)x.Attribute("id")) ) ?? 0;
            document.Extra.Add(new System.Xml.Linq.XElement("workset", new System.Xml.Linq.XAttribute("id", id + 1), new System.Xml.Linq.XAttribute("name", name), new System.Xml.Linq.XAttribute("kind", "UserWorkset")));
            return new Workset(id + 1, name, WorksetKind.UserWorkset);
        }

    }
}

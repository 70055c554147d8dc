// Stand-in for the host API's Revision: a revision of the project (sequence, number, date, description, issued
// to/by are model-file values).
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class Revision : Element
    {
        public static IList<ElementId> GetAllRevisionIds(Document document) => document.Elements.Values.OfType<Revision>().OrderBy(r => r.SequenceNumber).Select(r => r.Id).ToList();
        /// <summary>A new revision, last in the sequence.</summary>
        public static Revision Create(Document document)
        {
            var r = document.AddElement(new Revision(), BuiltInCategory.INVALID, "Revision");
            r.Data["sequence"] = document.Elements.Values.OfType<Revision>().Count().ToString();
            return r;
        }
        public int SequenceNumber => (int)GetDouble("sequence");
        public string RevisionNumber => Get("number") ?? SequenceNumber.ToString();
        public string Description { get => Get("description") ?? ""; set => Set("description", value); }
        public string RevisionDate { get => Get("date") ?? ""; set => Set("date", value); }
        public string IssuedTo { get => Get("issuedTo") ?? ""; set => Set("issuedTo", value); }
        public string IssuedBy { get => Get("issuedBy") ?? ""; set => Set("issuedBy", value); }
        public bool Issued { get => Get("issued") == "true"; set => Set("issued", value ? "true" : "false"); }
    }
}

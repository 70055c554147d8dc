// Stand-in for the host API's RevitLinkType: the type of a model link (category OST_RvtLinks); its name is the linked file's name.
namespace Autodesk.Revit.DB
{
    public class RevitLinkType : ElementType
    {
        protected internal RevitLinkType() { }
        /// <summary>Each phase of the host mapped to the linked model's phase of the same name.</summary>
        public System.Collections.Generic.IDictionary<ElementId, ElementId> GetPhaseMap()
        {
            var map = new System.Collections.Generic.Dictionary<ElementId, ElementId>();
            var link = System.Linq.Enumerable.FirstOrDefault(System.Linq.Enumerable.OfType<RevitLinkInstance>(Document.Elements.Values), i => i.GetTypeId() == Id)?.GetLinkDocument();
            if (link == null) return map;
            foreach (var hp in System.Linq.Enumerable.OfType<Phase>(Document.Elements.Values))
            {
                var lp = System.Linq.Enumerable.FirstOrDefault(System.Linq.Enumerable.OfType<Phase>(link.Elements.Values), p => p.Name == hp.Name);
                if (lp != null) map[hp.Id] = lp.Id;
            }
            return map;
        }
    }
}

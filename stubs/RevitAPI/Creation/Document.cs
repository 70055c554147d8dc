// Stand-in for the host API's Autodesk.Revit.Creation.Document (Document.Create): makes elements in the model.
namespace Autodesk.Revit.Creation
{
    public class Document
    {
        readonly DB.Document doc;
        internal Document(DB.Document doc) { this.doc = doc; }
        /// <summary>A view-specific instance (detail item, annotation) in the view.</summary>
        public DB.FamilyInstance NewFamilyInstance(DB.XYZ origin, DB.FamilySymbol symbol, DB.View specView)
        {
            var f = doc.AddElement(new DB.FamilyInstance(), symbol.Bic, symbol.Name);
            f.TypeIdValue = symbol.Id;
            f.OwnerViewId = specView?.Id ?? DB.ElementId.InvalidElementId;
            f.location = new DB.LocationPoint(origin) { Owner = f };
            return f;
        }
        public DB.Group PlaceGroup(DB.XYZ location, DB.GroupType groupType)
        {
            var g = doc.AddElement(new DB.Group(), groupType.Bic, groupType.Name);
            g.TypeIdValue = groupType.Id;
            g.location = new DB.LocationPoint(location) { Owner = g };
            return g;
        }
    }
}

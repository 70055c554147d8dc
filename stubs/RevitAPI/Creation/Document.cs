// Stand-in for the host API's Autodesk.Revit.Creation.Document (Document.Create): makes elements in the model.
namespace Autodesk.Revit.Creation
{
    public class Document
    {
        readonly DB.Document doc;
        internal Document(DB.Document doc) { this.doc = doc; }
        /// <summary>A line in the view (a DetailCurve of Lines); the host refuses one shorter than 1/256 inch.</summary>
        public DB.DetailCurve NewDetailCurve(DB.View view, DB.Curve geometryCurve)
        {
            if (geometryCurve.Length < 1.0 / 256 / 12) throw new Exceptions.ArgumentsInconsistentException("Curve length is too small for Revit's tolerance.");
            var c = doc.AddElement(new DB.DetailCurve(), DB.BuiltInCategory.OST_Lines, "Detail Lines");
            c.OwnerViewId = view.Id;
            c.location = new DB.LocationCurve(geometryCurve) { Owner = c };
            return c;
        }
        /// <summary>A view-specific instance (detail item, annotation) in the view.</summary>
        public DB.FamilyInstance NewFamilyInstance(DB.XYZ origin, DB.FamilySymbol symbol, DB.View specView)
        {
            var f = doc.AddElement(new DB.FamilyInstance(), symbol.Bic, symbol.Name);
            f.TypeIdValue = symbol.Id;
            f.OwnerViewId = specView?.Id ?? DB.ElementId.InvalidElementId;
            f.location = new DB.LocationPoint(origin) { Owner = f };
            return f;
        }
        /// <summary>A model instance at the point; it has the parameters (without values) that the symbol's other instances have.</summary>
        public DB.FamilyInstance NewFamilyInstance(DB.XYZ location, DB.FamilySymbol symbol, DB.Structure.StructuralType structuralType)
        {
            var f = NewFamilyInstance(location, symbol, (DB.View)null);
            var sibling = System.Linq.Enumerable.FirstOrDefault(System.Linq.Enumerable.OfType<DB.FamilyInstance>(doc.Elements.Values), i => i != f && i.GetTypeId() == symbol.Id);
            if (sibling != null) foreach (var p in sibling.Params) { var c = f.AddParameter(p.Definition.Name, p.StorageType, null, p.BuiltIn); c.IsShared = p.IsShared; c.GUID = p.GUID; }
            return f;
        }
        /// <summary>An instance hosted by the element (a window in a wall); deleting the host deletes it.</summary>
        public DB.FamilyInstance NewFamilyInstance(DB.XYZ location, DB.FamilySymbol symbol, DB.Element host, DB.Structure.StructuralType structuralType)
        {
            var f = NewFamilyInstance(location, symbol, structuralType);
            if (host != null) f.Data["host"] = host.Id.ToString();
            f.LevelId = host?.LevelId ?? f.LevelId;
            return f;
        }
        /// <summary>A face-based instance on the referenced element (or plane), turned to the direction.</summary>
        public DB.FamilyInstance NewFamilyInstance(DB.Reference reference, DB.XYZ location, DB.XYZ referenceDirection, DB.FamilySymbol symbol)
        {
            var f = NewFamilyInstance(location, symbol, doc.GetElement(reference.ElementId), DB.Structure.StructuralType.NonStructural);
            ((DB.LocationPoint)f.location).Rotation = System.Math.Atan2(referenceDirection.Y, referenceDirection.X);
            return f;
        }
        public DB.ReferencePlane NewReferencePlane(DB.XYZ bubbleEnd, DB.XYZ freeEnd, DB.XYZ cutVec, DB.View pView)
        {
            var r = doc.AddElement(new DB.ReferencePlane(), DB.BuiltInCategory.INVALID, "Reference Plane");
            r.location = new DB.LocationCurve(DB.Line.CreateBound(bubbleEnd, freeEnd)) { Owner = r };
            return r;
        }
        public DB.Group PlaceGroup(DB.XYZ location, DB.GroupType groupType)
        {
            var g = doc.AddElement(new DB.Group(), groupType.Bic, groupType.Name);
            g.TypeIdValue = groupType.Id;
            g.location = new DB.LocationPoint(location) { Owner = g };
            return g;
        }
        /// <summary>A space on the level at the point (its box is that of the room there, in this model or a link, if any).</summary>
        public DB.Mechanical.Space NewSpace(DB.Level level, DB.UV point) => NewSpace(level, null, point);
        public DB.Mechanical.Space NewSpace(DB.Level level, DB.Phase phase, DB.UV point)
        {
            var p = new DB.XYZ(point.U, point.V, level.Elevation);
            var room = System.Linq.Enumerable.FirstOrDefault(Regions(level), r => r.Min.X <= p.X && p.X <= r.Max.X && r.Min.Y <= p.Y && p.Y <= r.Max.Y);
            var n = 1; while (System.Linq.Enumerable.Any(System.Linq.Enumerable.OfType<DB.Mechanical.Space>(doc.Elements.Values), s => s.Number == n.ToString())) n++;
            var sp = doc.AddElement(new DB.Mechanical.Space(), DB.BuiltInCategory.OST_MEPSpaces, "Space");
            sp.LevelId = level.Id; sp.Data["number"] = n.ToString();
            if (phase != null) sp.Data["phase"] = phase.Id.ToString();
            sp.location = new DB.LocationPoint(p) { Owner = sp };
            if (room != null) sp.Box = new DB.BoundingBoxXYZ { Min = room.Min, Max = room.Max };
            return sp;
        }
        /// <summary>One space in each region of the level (the boxes of its rooms, here and in loaded links) that has none yet.</summary>
        public System.Collections.Generic.ICollection<DB.ElementId> NewSpaces2(DB.Level level, DB.Phase phase, DB.View view)
        {
            var made = new System.Collections.Generic.List<DB.ElementId>();
            foreach (var r in Regions(level))
            {
                var c = (r.Min + r.Max) / 2;
                if (doc.GetSpaceAtPoint(new DB.XYZ(c.X, c.Y, level.Elevation)) == null) made.Add(NewSpace(level, phase, new DB.UV(c.X, c.Y)).Id);
            }
            return made;
        }
        System.Collections.Generic.IEnumerable<DB.BoundingBoxXYZ> Regions(DB.Level level)
        {
            var docs = new System.Collections.Generic.List<DB.Document> { doc };
            foreach (var l in System.Linq.Enumerable.OfType<DB.RevitLinkInstance>(doc.Elements.Values)) { var d = l.GetLinkDocument(); if (d != null) docs.Add(d); }
            foreach (var d in docs)
                foreach (var r in System.Linq.Enumerable.OfType<DB.Architecture.Room>(d.Elements.Values))
                    if (r.Box != null && (d.GetElement(r.LevelId) as DB.Level)?.Elevation == level.Elevation) yield return r.Box;
        }
        /// <summary>An unplaced room in the phase.</summary>
        public DB.Architecture.Room NewRoom(DB.Phase phase)
        {
            var r = doc.AddElement(new DB.Architecture.Room(), DB.BuiltInCategory.OST_Rooms, "Room");
            if (phase != null) r.Data["phase"] = phase.Id.ToString();
            return r;
        }
        public DB.Architecture.RoomTag NewRoomTag(DB.LinkElementId roomId, DB.UV point, DB.ElementId viewId)
        {
            var t = doc.AddElement(new DB.Architecture.RoomTag(), DB.BuiltInCategory.OST_RoomTags, "Room Tag");
            t.OwnerViewId = viewId;
            t.Data["room"] = (roomId.HostElementId.Value != -1 ? roomId.HostElementId : roomId.LinkedElementId).ToString();
            if (roomId.LinkInstanceId.Value != -1) t.Data["link"] = roomId.LinkInstanceId.ToString();
            t.location = new DB.LocationPoint(new DB.XYZ(point.U, point.V, 0)) { Owner = t };
            return t;
        }
        public DB.Mechanical.SpaceTag NewSpaceTag(DB.Mechanical.Space space, DB.UV point, DB.View view)
        {
            var t = doc.AddElement(new DB.Mechanical.SpaceTag(), DB.BuiltInCategory.OST_MEPSpaceTags, "Space Tag");
            t.OwnerViewId = view.Id; t.Data["space"] = space.Id.ToString();
            t.location = new DB.LocationPoint(new DB.XYZ(point.U, point.V, 0)) { Owner = t };
            return t;
        }
    }
}

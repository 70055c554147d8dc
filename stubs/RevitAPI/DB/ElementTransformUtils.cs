// Stand-in for the host API's ElementTransformUtils: copies elements between models (types whose names the target
// already has are settled by the options' handler; the transform is the identity).
using System;
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public static class ElementTransformUtils
    {
        public static void MoveElement(Document document, ElementId elementToMove, XYZ translation)
        {
            document.CheckModifiable();
            var e = document.GetElement(elementToMove);
            e.location?.Move(translation);            if (e is Viewport vp) vp.SetBoxCenter(vp.GetBoxCenter() + translation);

            if (e.Box != null) e.Box = new BoundingBoxXYZ { Min = e.Box.Min + translation, Max = e.Box.Max + translation };
        }
        /// <summary>Turns a point-located element about the (vertical) axis.</summary>
        public static void RotateElement(Document document, ElementId elementToRotate, Line axis, double angle)
        {
            document.CheckModifiable();
            if (document.GetElement(elementToRotate)?.location is LocationPoint lp)
            {
                var t = Transform.CreateRotationAtPoint(XYZ.BasisZ, angle, axis.GetEndPoint(0));
                lp.Point = t.OfPoint(lp.Point); lp.Rotation += angle;
            }
        }
        /// <summary>Copies view-specific elements into another view (of this model or another), placed by the transform.</summary>
        public static ICollection<ElementId> CopyElements(View sourceView, ICollection<ElementId> elementsToCopy, View destinationView, Transform additionalTransform, CopyPasteOptions options)
        {
            var copies = CopyElements(sourceView.Document, elementsToCopy, destinationView.Document, null, options);
            foreach (var c in copies.Select(destinationView.Document.GetElement).Where(c => !(c is ElementType)))
            {
                c.OwnerViewId = destinationView.Id;
                if (additionalTransform != null && c.location is LocationPoint lp) lp.Point = additionalTransform.OfPoint(lp.Point);
            }
            return copies;
        }
        public static ICollection<ElementId> CopyElements(Document sourceDocument, ICollection<ElementId> elementsToCopy, Document destinationDocument, Transform transform, CopyPasteOptions options)
        {
            destinationDocument.CheckModifiable();
            var sources = elementsToCopy.Select(sourceDocument.GetElement).Where(e => e != null).ToList();
            Element Same(Element s) => destinationDocument.Elements.Values.FirstOrDefault(d => s is ElementType && d.GetType() == s.GetType() && d.Name == s.Name);
            var taken = sources.Where(s => Same(s) != null).Select(s => s.Id).ToList();
            if (taken.Count > 0 && options?.Handler?.OnDuplicateTypeNamesFound(new DuplicateTypeNamesHandlerArgs(taken)) == DuplicateTypeAction.Abort)
                throw new Exceptions.OperationCanceledException();
            var copies = new List<ElementId>(); var map = new Dictionary<ElementId, ElementId>();
            foreach (var s in sources)
            {
                if (Same(s) is Element kept) { copies.Add(map[s.Id] = kept.Id); continue; }
                // A view's name is unique in the host: a name the model has gets the first free number after it ("Detail1").
                var name = s.name; for (int n = 1; s is View && !(s is ViewSheet) && destinationDocument.Elements.Values.Any(v => v is View && v.name == name); n++) name = s.name + n;
                var c = destinationDocument.AddElement((Element)Activator.CreateInstance(s.GetType(), true), s.Bic, name);
                c.Data = new Dictionary<string, string>(s.Data);
                c.Box = s.Box;
                if (s.location is LocationPoint lp) c.location = new LocationPoint(lp.Point) { Owner = c, Rotation = lp.Rotation };
                if (s.location is LocationCurve lc) c.location = new LocationCurve(lc.Curve) { Owner = c };
                foreach (var p in s.Params) c.AddParameter(p.Definition.Name, p.StorageType, p.RawValue, p.BuiltIn);
                copies.Add(map[s.Id] = c.Id);
            }
            // A sheet copied with views placed on it brings their viewports, placing the copies.
            foreach (var vp in sourceDocument.Elements.Values.OfType<Viewport>().Where(v => map.ContainsKey(v.SheetId) && map.ContainsKey(v.ViewId)).ToList())
            {
                var c = destinationDocument.AddElement(new Viewport(), vp.Bic, destinationDocument.GetElement(map[vp.ViewId]).name);
                c.Data = new Dictionary<string, string>(vp.Data) { ["viewId"] = map[vp.ViewId].ToString() };
                c.OwnerViewId = map[vp.SheetId];
            }
            return copies;
        }
    }
}

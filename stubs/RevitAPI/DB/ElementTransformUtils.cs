// Stand-in for the host API's ElementTransformUtils: copies elements between models (types whose names the target
// already has are settled by the options' handler; the transform is the identity).
using System;
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public static class ElementTransformUtils
    {
        public static ICollection<ElementId> CopyElements(Document sourceDocument, ICollection<ElementId> elementsToCopy, Document destinationDocument, Transform transform, CopyPasteOptions options)
        {
            destinationDocument.CheckModifiable();
            var sources = elementsToCopy.Select(sourceDocument.GetElement).Where(e => e != null).ToList();
            Element Same(Element s) => destinationDocument.Elements.Values.FirstOrDefault(d => s is ElementType && d.GetType() == s.GetType() && d.Name == s.Name);
            var taken = sources.Where(s => Same(s) != null).Select(s => s.Id).ToList();
            if (taken.Count > 0 && options?.Handler?.OnDuplicateTypeNamesFound(new DuplicateTypeNamesHandlerArgs(taken)) == DuplicateTypeAction.Abort)
                throw new Exceptions.OperationCanceledException();
            var copies = new List<ElementId>();
            foreach (var s in sources)
            {
                if (Same(s) is Element kept) { copies.Add(kept.Id); continue; }
                var c = destinationDocument.AddElement((Element)Activator.CreateInstance(s.GetType(), true), s.Bic, s.name);
                c.Data = new Dictionary<string, string>(s.Data);
                c.Box = s.Box;
                if (s.location is LocationPoint lp) c.location = new LocationPoint(lp.Point) { Owner = c, Rotation = lp.Rotation };
                if (s.location is LocationCurve lc) c.location = new LocationCurve(lc.Curve) { Owner = c };
                foreach (var p in s.Params) c.AddParameter(p.Definition.Name, p.StorageType, p.RawValue, p.BuiltIn);
                copies.Add(c.Id);
            }
            return copies;
        }
    }
}

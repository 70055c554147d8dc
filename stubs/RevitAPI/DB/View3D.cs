// Stand-in for the host API's View3D: a 3D view.
using System.Linq;
namespace Autodesk.Revit.DB { public class View3D : View
    {
        /// <summary>A new 3D view of the type, named "{3D}" made unique.</summary>
        public static View3D CreateIsometric(Document document, ElementId viewFamilyTypeId) => Make(new View3D(), document, viewFamilyTypeId, null, "{3D}", ViewType.ThreeD);
        /// <summary>The section box is the view's box.</summary>
        public void SetSectionBox(BoundingBoxXYZ boundingBoxXYZ) { Document?.CheckModifiable(); Box = boundingBoxXYZ; }
        /// <summary>The view's own box when the model file gives one, else the box round every element of the model.</summary>
        public BoundingBoxXYZ GetSectionBox()
        {
            if (Box != null) return new BoundingBoxXYZ { Min = Box.Min, Max = Box.Max };
            var boxes = System.Linq.Enumerable.ToList(System.Linq.Enumerable.Where(System.Linq.Enumerable.Select(Document.Elements.Values, e => e.Box), b => b != null));
            if (boxes.Count == 0) return null;
            return new BoundingBoxXYZ { Min = new XYZ(boxes.Min(b => b.Min.X), boxes.Min(b => b.Min.Y), boxes.Min(b => b.Min.Z)), Max = new XYZ(boxes.Max(b => b.Max.X), boxes.Max(b => b.Max.Y), boxes.Max(b => b.Max.Z)) };
        }
    } }

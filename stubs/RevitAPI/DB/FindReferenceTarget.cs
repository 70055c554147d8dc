// Stand-in for the host API's FindReferenceTarget: what a ray cast looks for.
namespace Autodesk.Revit.DB
{
    public enum FindReferenceTarget { Element, Mesh, Edge, Curve, Face, All }
}

// Stand-in for the host API's ViewFamily: what kind of views a view family type makes.
namespace Autodesk.Revit.DB { public enum ViewFamily { Invalid, ThreeDimensional, Drafting, FloorPlan, CeilingPlan, StructuralPlan, AreaPlan, Elevation, Section, Legend, Schedule, Sheet } }

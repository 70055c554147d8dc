// Stand-in for the host API's ViewType: the kind of a view (a model-file value, "viewType").
namespace Autodesk.Revit.DB { public enum ViewType { FloorPlan = 1, CeilingPlan = 2, Elevation = 3, ThreeD = 4, Schedule = 5, DrawingSheet = 6, DraftingView = 10, Section = 117 } }

// Stand-in for the host API's ObjectSnapTypes: the snaps a pick may use.
namespace Autodesk.Revit.UI.Selection { [System.Flags] public enum ObjectSnapTypes { None = 0, Endpoints = 1, Midpoints = 2, Nearest = 4, WorkPlaneGrid = 8, Intersections = 16, Centers = 32 } }

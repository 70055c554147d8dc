// Stand-in for the host API's GraphicsStyleType.
namespace Autodesk.Revit.DB { public enum GraphicsStyleType { Projection, Cut } }

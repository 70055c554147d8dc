// Stand-in for the host API's ColorDepthType.
namespace Autodesk.Revit.DB { public enum ColorDepthType { BlackLine, GrayScale, Color } }

// Stand-in for the host API's ImageFileType.
namespace Autodesk.Revit.DB { public enum ImageFileType { BMP, JPEGLossless, PNG } }

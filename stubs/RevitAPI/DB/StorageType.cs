// Stand-in for the host API's StorageType: how a parameter keeps its value.
namespace Autodesk.Revit.DB { public enum StorageType { None, Integer, Double, String, ElementId } }

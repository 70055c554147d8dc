// Stand-in for the host API's PrintRange.
namespace Autodesk.Revit.DB { public enum PrintRange { Current, Visible, Select } }

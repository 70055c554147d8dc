// Stand-in for the host API's PickBoxStyle.
namespace Autodesk.Revit.UI.Selection { public enum PickBoxStyle { Directional } }

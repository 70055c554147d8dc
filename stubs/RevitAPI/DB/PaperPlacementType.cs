// Stand-in for the host API's PaperPlacementType.
namespace Autodesk.Revit.DB { public enum PaperPlacementType { Center } }

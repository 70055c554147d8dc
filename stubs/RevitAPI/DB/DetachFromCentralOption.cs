// Stand-in for the host API's DetachFromCentralOption.
namespace Autodesk.Revit.DB { public enum DetachFromCentralOption { DoNotDetach, DetachAndPreserveWorksets, DetachAndDiscardWorksets } }

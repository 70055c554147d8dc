// Stand-in for the host API's WorksetConfigurationOption.
namespace Autodesk.Revit.DB { public enum WorksetConfigurationOption { OpenAllWorksets, CloseAllWorksets, OpenLastViewed } }

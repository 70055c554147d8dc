// Stand-in for the host API's SpaceType.
namespace Autodesk.Revit.DB.Mechanical { public enum SpaceType { NoSpaceType, Office, Corridor } }

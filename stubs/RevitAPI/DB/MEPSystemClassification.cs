// Stand-in for the host API's MEPSystemClassification: the kind of an MEP system type.
namespace Autodesk.Revit.DB { public enum MEPSystemClassification { UndefinedSystemClassification = 0, SupplyAir = 1, DomesticColdWater = 19 } }

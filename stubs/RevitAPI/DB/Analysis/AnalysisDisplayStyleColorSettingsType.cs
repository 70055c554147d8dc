// Stand-in for the host API's AnalysisDisplayStyleColorSettingsType.
namespace Autodesk.Revit.DB.Analysis { public enum AnalysisDisplayStyleColorSettingsType { SolidColorRanges } }

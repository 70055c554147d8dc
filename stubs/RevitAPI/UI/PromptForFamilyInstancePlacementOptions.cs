// Stand-in for the host API's PromptForFamilyInstancePlacementOptions.
namespace Autodesk.Revit.UI { public class PromptForFamilyInstancePlacementOptions { } }

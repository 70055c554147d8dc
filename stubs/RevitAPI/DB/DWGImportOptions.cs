// Stand-in for the host API's DWGImportOptions: the settings of a DWG import.
namespace Autodesk.Revit.DB
{
    public class DWGImportOptions
    {
    }
}

// Stand-in for the host API's WorksharingSaveAsOptions: how a workshared model is saved under a new name.
namespace Autodesk.Revit.DB
{
    public class WorksharingSaveAsOptions
    {
        public bool SaveAsCentral { get; set; }
        public SimpleWorksetConfiguration OpenWorksetsDefault { get; set; }
    }
}

// Stand-in for the host API's SaveAsOptions: the settings of Document.SaveAs.
namespace Autodesk.Revit.DB
{
    public class SaveAsOptions
    {
        public bool OverwriteExistingFile { get; set; }
        internal WorksharingSaveAsOptions Worksharing;
        public void SetWorksharingOptions(WorksharingSaveAsOptions options) => Worksharing = options;
    }
}

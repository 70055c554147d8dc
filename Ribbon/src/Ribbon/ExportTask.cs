/*
 * Holds the inputs for one export run: the views to export, the target folder name, the PDF
 * options and two optional yes/no flags.
 */
using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace Ribbon
{ 
    public class ExportTask
    {
        public List<ElementId> ViewIDList { get; set; }
        public string FolderName { get; set; }
        public PDFExportOptions ReceivedPDFExportOptions { get; set; }
        public bool? RunClash { get; set; }
        public bool? UploadToPCT { get; set; }
    }

}

// Stand-in for the host API's ImageExportOptions: what Document.ExportImage writes.
using System.Collections.Generic;
namespace Autodesk.Revit.DB
{
    public class ImageExportOptions
    {
        public ZoomFitType ZoomType { get; set; }
        public FitDirectionType FitDirection { get; set; }
        public int PixelSize { get; set; } = 512;
        public ImageFileType HLRandWFViewsFileType { get; set; }
        public ImageFileType ShadowViewsFileType { get; set; }
        public ExportRange ExportRange { get; set; }
        public ImageResolution ImageResolution { get; set; }
        public bool ShouldCreateWebSite { get; set; }
        public string FilePath { get; set; } = "";
        public void SetViewsAndSheets(IList<ElementId> views) { Views = new List<ElementId>(views); }
        internal List<ElementId> Views = new List<ElementId>();
    }
}

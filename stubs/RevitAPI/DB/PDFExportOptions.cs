// Stand-in for the host API's PDFExportOptions: the settings of a PDF export (Document.Export writes the file).
namespace Autodesk.Revit.DB
{
    public class PDFExportOptions
    {
        public bool StopOnError { get; set; }
        public bool AlwaysUseRaster { get; set; }
        public ColorDepthType ColorDepth { get; set; }
        public PDFExportQualityType ExportQuality { get; set; }
        public bool HideCropBoundaries { get; set; }
        public bool HideReferencePlane { get; set; }
        public bool HideScopeBoxes { get; set; }
        public bool HideUnreferencedViewTags { get; set; }
        public bool MaskCoincidentLines { get; set; }
        public double OriginOffsetX { get; set; }
        public double OriginOffsetY { get; set; }
        public ExportPaperFormat PaperFormat { get; set; }
        public PageOrientationType PaperOrientation { get; set; }
        public PaperPlacementType PaperPlacement { get; set; }
        public RasterQualityType RasterQuality { get; set; }
        public bool ReplaceHalftoneWithThinLines { get; set; }
        public bool ViewLinksInBlue { get; set; }
        public int ZoomPercentage { get; set; }
        public ZoomType ZoomType { get; set; }
        public bool Combine { get; set; }
        public string FileName { get; set; }
    }
}

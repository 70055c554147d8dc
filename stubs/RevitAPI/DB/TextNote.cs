// Stand-in for the host API's TextNote: a text annotation (its "text" attribute).
namespace Autodesk.Revit.DB
{
    public class TextNote : Element
    {
        public string Text { get => Get("text") ?? ""; set => Set("text", value); }
        /// <summary>A note in the view at the point (its location), with the options' type, rotation and alignment ("align").</summary>
        public static TextNote Create(Document document, ElementId viewId, XYZ position, double width, string text, TextNoteOptions options)
        {
            var n = document.AddElement(new TextNote(), BuiltInCategory.OST_TextNotes, "Text Note");
            n.TypeIdValue = options.TypeId ?? ElementId.InvalidElementId; n.OwnerViewId = viewId;
            n.location = new LocationPoint(position) { Owner = n, Rotation = options.Rotation };
            n.Data["text"] = text; n.Data["width"] = width.ToString("R", System.Globalization.CultureInfo.InvariantCulture); n.Data["align"] = options.HorizontalAlignment.ToString();
            n.AddParameter("Show Border", StorageType.Integer, 1, BuiltInParameter.TEXT_BOX_VISIBILITY);
            return n;
        }
        public XYZ Coord => (location as LocationPoint)?.Point;
        public double Width => GetDouble("width");
        public TextNoteType TextNoteType => Document?.GetElement(TypeIdValue) as TextNoteType;
    }
}

// Stand-in for the host API's TextNoteOptions: how TextNote.Create makes a note.
namespace Autodesk.Revit.DB
{
    public class TextNoteOptions
    {
        public ElementId TypeId { get; set; }
        public double Rotation { get; set; }
        public bool KeepRotatedTextReadable { get; set; } = true;
        public HorizontalTextAlignment HorizontalAlignment { get; set; }
    }
}

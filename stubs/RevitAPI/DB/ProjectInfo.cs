// Stand-in for the host API's ProjectInfo: the project information element (made on first use when the model
// file has none).
namespace Autodesk.Revit.DB
{
    public class ProjectInfo : Element
    {
        public string Author { get => Get("author") ?? ""; set => Set("author", value); }
    }
}

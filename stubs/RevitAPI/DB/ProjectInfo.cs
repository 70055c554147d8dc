// Stand-in for the host API's ProjectInfo: the project information element (made when a model file that has none
// is opened).
namespace Autodesk.Revit.DB
{
    public class ProjectInfo : Element
    {
        public string Author { get => Get("author") ?? ""; set => Set("author", value); }
    }
}

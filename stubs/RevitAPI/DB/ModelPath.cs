// Stand-in for the host API's ModelPath: the path of a (central) model.
namespace Autodesk.Revit.DB
{
    public class ModelPath
    {
        internal ModelPath(string path) { Path = path; }
        internal string Path { get; }
    }
}

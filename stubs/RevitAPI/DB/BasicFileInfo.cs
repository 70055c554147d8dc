// Stand-in for the host API's BasicFileInfo: read from a model file without opening it (whether it is a central model).
namespace Autodesk.Revit.DB
{
    public class BasicFileInfo
    {
        public static BasicFileInfo Extract(string file) => new BasicFileInfo { IsCentral = (string)System.Xml.Linq.XElement.Load(file).Attribute("workshared") == "true" };
        public bool IsCentral { get; private set; }
    }
}

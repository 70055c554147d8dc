// Stand-in for the host API's ImportInstance: an imported or linked CAD drawing placed in the model.
namespace Autodesk.Revit.DB
{
    public class ImportInstance : Element
    {
        protected internal ImportInstance() { }
        /// <summary>Linked (not imported) CAD: a model-file value ("linked").</summary>
        public bool IsLinked => Get("linked") == "true";
    }
}

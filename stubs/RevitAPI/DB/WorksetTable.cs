// Stand-in for the host API's WorksetTable: names the model's worksets (its <workset> entries).
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class WorksetTable
    {
        public static bool IsWorksetNameUnique(Document aDoc, string name) => !aDoc.Extra.Elements("workset").Any(x => (string)x.Attribute("name") == name);
        public static void RenameWorkset(Document aDoc, WorksetId worksetId, string name)
        {
            aDoc.CheckModifiable();
            var x = aDoc.Extra.Elements("workset").First(w => (int)w.Attribute("id") == worksetId.IntegerValue);
            if (!IsWorksetNameUnique(aDoc, name)) throw new Exceptions.ArgumentException("The workset name is already in use.");
            x.SetAttributeValue("name", name);
        }
    }
}

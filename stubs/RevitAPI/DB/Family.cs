// Stand-in for the host API's Family: a loadable family; its types are FamilySymbols with its name as familyName.
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class Family : Element
    {
        public Category FamilyCategory => Category;
        /// <summary>An in-place family (modelled in the project): a model-file value ("inPlace").</summary>
        public bool IsInPlace => Get("inPlace") == "true";
        /// <summary>The family's own model file (its "file" attribute, relative to the project's model file), which EditFamily opens.</summary>
        internal string File => Get("file");
        public ISet<ElementId> GetFamilySymbolIds() => new HashSet<ElementId>(Document.Elements.Values.OfType<FamilySymbol>().Where(s => s.FamilyName == Name).Select(s => s.Id));
    }
}

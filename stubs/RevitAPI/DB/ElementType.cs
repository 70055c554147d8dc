// Stand-in for the host API's ElementType: a type element (wall type, family symbol...).
namespace Autodesk.Revit.DB
{
    public class ElementType : Element
    {
        public string FamilyName => Get("familyName") ?? "";
        /// <summary>A copy of the type (its values and parameters) under a new name, which no type of its class may have yet.</summary>
        public ElementType Duplicate(string name)
        {
            if (System.Linq.Enumerable.Any(Document.Elements.Values, e => e.GetType() == GetType() && e.Name == name))
                throw new Exceptions.ArgumentException("The name '" + name + "' is already in use.");
            var copy = Document.AddElement((ElementType)System.Activator.CreateInstance(GetType(), true), Bic, name);
            copy.Data = new System.Collections.Generic.Dictionary<string, string>(Data);
            foreach (var p in Params) copy.AddParameter(p.Definition.Name, p.StorageType, p.RawValue, p.BuiltIn);
            return copy;
        }
    }
}

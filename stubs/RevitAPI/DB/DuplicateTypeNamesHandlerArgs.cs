// Stand-in for the host API's DuplicateTypeNamesHandlerArgs: the types of a copy whose names the target already has.
using System.Collections.Generic;
namespace Autodesk.Revit.DB
{
    public class DuplicateTypeNamesHandlerArgs
    {
        readonly ICollection<ElementId> ids;
        internal DuplicateTypeNamesHandlerArgs(ICollection<ElementId> ids) { this.ids = ids; }
        public ICollection<ElementId> GetTypeIds() => ids;
    }
}

/*
 * Pairs a collection name with the element ids of its views.
 */
using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace Ribbon
{ 
    public class CollectionGroup
    {
        public List<ElementId> ViewIDList { get; set; }
        public string Collection { get; set; }
    }
}

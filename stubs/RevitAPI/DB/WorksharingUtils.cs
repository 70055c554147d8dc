// Stand-in for the host API's WorksharingUtils: checking out elements always succeeds here (one user).
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public static class WorksharingUtils
    {
        public static ICollection<ElementId> CheckoutElements(Document document, ICollection<ElementId> elementsToCheckout) => elementsToCheckout.ToList();
    }
}

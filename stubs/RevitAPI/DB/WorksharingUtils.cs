// Stand-in for the host API's WorksharingUtils: checking out elements always succeeds here (one user).
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public static class WorksharingUtils
    {
        public static WorksharingTooltipInfo GetWorksharingTooltipInfo(Document document, ElementId elementId) => new WorksharingTooltipInfo(document.Application.Username);
        public static void RelinquishOwnership(Document document, RelinquishOptions generalCategories, TransactWithCentralOptions options) { }
        /// <summary>Copies the central model to a new local file, which names its central model as its path.</summary>
        public static void CreateNewLocal(ModelPath sourcePath, ModelPath targetPath)
        {
            var x = System.Xml.Linq.XElement.Load(sourcePath.Path);
            x.SetAttributeValue("path", sourcePath.Path);
            x.Save(targetPath.Path);
        }
        public static CheckoutStatus GetCheckoutStatus(Document document, ElementId elementId) => document.IsWorkshared ? CheckoutStatus.OwnedByCurrentUser : CheckoutStatus.NotOwned;
        public static ICollection<ElementId> CheckoutElements(Document document, ICollection<ElementId> elementsToCheckout) => elementsToCheckout.ToList();
    }
}

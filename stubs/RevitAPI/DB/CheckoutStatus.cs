// Stand-in for the host API's CheckoutStatus.
namespace Autodesk.Revit.DB { public enum CheckoutStatus { OwnedByCurrentUser, OwnedByOtherUser, NotOwned } }

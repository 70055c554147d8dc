// Stand-in for Outlook's OlItemType: the kind of item CreateItem makes (only mail here).
namespace Microsoft.Office.Interop.Outlook
{
    public enum OlItemType { olMailItem = 0 }
}

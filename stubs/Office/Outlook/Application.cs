// Stand-in for Outlook's Application: what CreateObject("Outlook.Application") makes (by its ProgId); it makes mail items.
using System.Runtime.InteropServices;
namespace Microsoft.Office.Interop.Outlook
{
    [ProgId("Outlook.Application")]
    public class Application
    {
        public object CreateItem(OlItemType ItemType) => new MailItem();
    }
}

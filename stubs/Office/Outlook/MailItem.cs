// Stand-in for Outlook's MailItem: Send (or Display) writes the mail as an .eml file in the temp folder and prints where.
using System;
using System.IO;
using System.Linq;
namespace Microsoft.Office.Interop.Outlook
{
    public class MailItem
    {
        public string To { get; set; } = "";
        public string CC { get; set; } = "";
        public string Subject { get; set; } = "";
        public string Body { get; set; } = "";
        public Attachments Attachments { get; } = new Attachments();
        public void Send() => Write("sent");
        public void Display(object Modal = null) => Write("shown");
        void Write(string how)
        {
            var file = Path.Combine(Path.GetTempPath(), "mail-" + DateTime.Now.ToString("yyyyMMdd-HHmmss-fff") + ".eml");
            File.WriteAllText(file, "To: " + To + "\r\nCc: " + CC + "\r\nSubject: " + Subject + "\r\n"
                + string.Concat(Attachments.Files.Select(f => "X-Attachment: " + f + "\r\n")) + "\r\n" + Body + "\r\n");
            Console.WriteLine("Mail " + how + " (Outlook stand-in): " + file);
        }
    }
}

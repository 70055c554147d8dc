// Stand-in for Outlook's Attachments: the files added to a mail (written into the mail file as their paths).
using System.Collections.Generic;
namespace Microsoft.Office.Interop.Outlook
{
    public class Attachments
    {
        internal readonly List<string> Files = new List<string>();
        public int Count => Files.Count;
        public object Add(object Source, object Type = null, object Position = null, object DisplayName = null)
        {
            Files.Add(System.IO.Path.GetFullPath(Source.ToString()));
            return Source;
        }
    }
}

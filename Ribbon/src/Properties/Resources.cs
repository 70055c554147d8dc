// The project's resources, as the designer file of its Resources.resx gave them: the updater program (the DaltaZa
// build), embedded in this assembly as Ribbon.Properties._2027DaltaZa.
namespace Ribbon.Properties
{
    internal static class Resources
    {
        internal static byte[] _2027DaltaZa
        {
            get
            {
                using (var s = typeof(Resources).Assembly.GetManifestResourceStream("Ribbon.Properties._2027DaltaZa"))
                using (var m = new System.IO.MemoryStream()) { s.CopyTo(m); return m.ToArray(); }
            }
        }
    }
}

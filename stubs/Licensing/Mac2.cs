// Stand-in for the licence library's Mac2: the licence server is not on this machine, so every inquiry is refused
// with 2 (not licensed).
namespace Revit.GARRILOR
{
    public static class Mac2
    {
        static int status = 2;
        /// <param name="version">The host's version, as "27".</param>
        public static int get_status(string version, bool silent) => status;
    }
}

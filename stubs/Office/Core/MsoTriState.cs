// Stand-in for Microsoft.Office.Core (the shared Office library), which the files import; its tri-state value.
namespace Microsoft.Office.Core
{
    public enum MsoTriState { msoFalse = 0, msoTrue = -1 }
}

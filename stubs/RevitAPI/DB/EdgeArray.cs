// Stand-in for the host API's EdgeArray: the edges of a solid (a box has twelve).
namespace Autodesk.Revit.DB
{
    public class EdgeArray
    {
        internal EdgeArray(int size) { Size = size; }
        public int Size { get; }
        public bool IsEmpty => Size == 0;
    }
}

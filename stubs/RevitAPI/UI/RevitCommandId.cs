// Stand-in for the host API's RevitCommandId: the id of a host command.
namespace Autodesk.Revit.UI
{
    public class RevitCommandId
    {
        RevitCommandId(PostableCommand c) { Id = (int)c; Name = System.Enum.IsDefined(typeof(PostableCommand), c) ? "ID_" + c : "ID_" + (int)c; }
        public int Id { get; }
        public string Name { get; }
        public static RevitCommandId LookupPostableCommandId(PostableCommand postableCommand) => new RevitCommandId(postableCommand);
    }
}

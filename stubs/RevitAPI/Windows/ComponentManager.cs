// Stand-in for Autodesk.Windows (AdWindows) ComponentManager: the host's ribbon manager; the code only names its namespace.
namespace Autodesk.Windows { public static class ComponentManager { } }

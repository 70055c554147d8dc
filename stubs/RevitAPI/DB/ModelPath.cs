// Stand-in for the host API's ModelPath: the path of a (central) model.
namespace Autodesk.Revit.DB
{
    public class ModelPath
    {
        internal ModelPath(string path) { Path = path; }
        internal string Path { get; }
        /// <summary>A cloud address ("BIM 360://project/model.rvt"); its ids are derived from its two parts.</summary>
        public bool ServerPath => Path.Contains("://");
        static System.Guid Id(string text) => new System.Guid(System.Security.Cryptography.MD5.Create().ComputeHash(System.Text.Encoding.UTF8.GetBytes(text)));
        public System.Guid GetProjectGUID() => Id(System.IO.Path.GetDirectoryName(Path.Replace("://", "/")));
        public System.Guid GetModelGUID() => Id(Path);
        /// <summary>The server part of a server (cloud) path; empty for a file path.</summary>
        public string CentralServerPath => ServerPath ? Path.Substring(0, Path.IndexOf("://") + 3) : "";
        public string Region => "US";
    }
}

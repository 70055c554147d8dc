// Stand-in for the host API's Application: the session, its version and the models it has open.
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.Revit.DB;
namespace Autodesk.Revit.ApplicationServices
{
    public class Application
    {
        internal readonly List<Document> Open = new List<Document>();
        public Application() { UpdaterRegistry.Reset(); }
        public string VersionNumber => "2027";
        public string VersionName => "Autodesk Revit 2027";
        public string VersionBuild => "27.0.0.0";
        public string SubVersionNumber => "2027.0";
        public string Username { get; set; } = System.Environment.UserName;
        public LanguageType Language => LanguageType.English_USA;
        public string LoginUserId => Username;
        public string SharedParametersFilename { get; set; } = "";
        public DocumentSet Documents => new DocumentSet(Open);
        public AddInId ActiveAddInId { get; } = new AddInId(new System.Guid("9F2B0C6E-2027-4A55-8E77-6F0D2A1B2C3D"));
        public Creation.Application Create { get; } = new Creation.Application();
        /// <summary>The shared-parameter file SharedParametersFilename names; null when it isn't one.</summary>
        public DefinitionFile OpenSharedParameterFile() => DefinitionFile.Open(SharedParametersFilename);
        public event System.EventHandler<DB.Events.DocumentChangedEventArgs> DocumentChanged;
        public event System.EventHandler<DB.Events.FailuresProcessingEventArgs> FailuresProcessing;
        internal void RaiseDocumentChanged(Document doc, string transactionName) => DocumentChanged?.Invoke(this, new DB.Events.DocumentChangedEventArgs(doc, new List<string> { transactionName }));
        /// <summary>Opens a model file (always the stand-in's XML, whatever its extension).</summary>
        public Document OpenDocumentFile(string fileName)
        {
            var known = Open.FirstOrDefault(d => d.ModelFile == Path.GetFullPath(fileName));
            if (known != null) return known;
            var doc = Document.Load(this, fileName);
            Open.Add(doc);
            // Loaded links are open documents too, as in the host.
            foreach (var link in doc.Elements.Values.OfType<RevitLinkInstance>().ToList()) link.GetLinkDocument();
            return doc;
        }
    }
}

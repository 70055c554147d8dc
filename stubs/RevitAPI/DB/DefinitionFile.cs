// Stand-in for the host API's DefinitionFile: a shared-parameter text file (tab separated *META, *GROUP and *PARAM
// sections, UTF-16), read when opened and written back whenever a group or definition is added.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
namespace Autodesk.Revit.DB
{
    public class DefinitionFile
    {
        internal DefinitionFile(string path) { Filename = path; Groups = new DefinitionGroups(this); }
        public string Filename { get; }
        public DefinitionGroups Groups { get; }
        /// <summary>The file's DATATYPE text of a spec: the legacy name (TEXT, INTEGER, YESNO, LENGTH, AIRFLOW...).</summary>
        internal static string TypeName(ForgeTypeId spec)
        {
            var id = spec.TypeId; var dash = id.LastIndexOf('-'); if (dash > 0) id = id.Substring(0, dash);
            var n = id.Substring(id.LastIndexOfAny(new[] { ':', '.' }) + 1).ToUpperInvariant();
            return n == "STRING" ? "TEXT" : n == "INT64" ? "INTEGER" : n == "BOOL" ? "YESNO" : n;
        }
        internal static ForgeTypeId SpecOf(string name)
        {
            var n = name.Replace("_", "").ToUpperInvariant();
            var all = SpecUtils.GetAllSpecs();
            return all.FirstOrDefault(f => TypeName(f) == n) ?? all.FirstOrDefault(f => new[] { "ELECTRICAL", "HVAC", "PIPING", "STRUCTURAL" }.Any(p => n == p + TypeName(f)))
                ?? (name.Contains(":") ? new ForgeTypeId(name) : SpecTypeId.String.Text);
        }
        /// <summary>Opens the file; null when it isn't a shared-parameter file (an empty file is a valid one).</summary>
        internal static DefinitionFile Open(string path)
        {
            if (string.IsNullOrEmpty(path) || !File.Exists(path)) return null;
            var file = new DefinitionFile(path);
            var ids = new Dictionary<string, DefinitionGroup>();
            foreach (var line in File.ReadAllLines(path))
            {
                var f = line.Split('\t');
                if (f[0] == "GROUP" && f.Length > 2) ids[f[1]] = file.Groups.Add(f[2]);
                else if (f[0] == "PARAM" && f.Length > 5 && ids.TryGetValue(f[5], out var g))
                {
                    string F(int i) => f.Length > i ? f[i] : "";
                    g.Definitions.Add(new ExternalDefinition(F(2), SpecOf(F(3)), new Guid(F(1)), g) { Visible = F(6) != "0", Description = F(7), UserModifiable = F(8) != "0" });
                }
                else if (line.Trim().Length > 0 && !"#*M".Contains(line[0]) && f[0] != "GROUP" && f[0] != "PARAM") return null;
            }
            return file;
        }
        internal void Save()
        {
            var sb = new StringBuilder("# This is a Revit shared parameter file.\r\n# Do not edit manually.\r\n*META\tVERSION\tMINVERSION\r\nMETA\t2\t1\r\n*GROUP\tID\tNAME\r\n");
            var groups = Groups.ToList();
            for (int i = 0; i < groups.Count; i++) sb.Append("GROUP\t" + (i + 1) + "\t" + groups[i].Name + "\r\n");
            sb.Append("*PARAM\tGUID\tNAME\tDATATYPE\tDATACATEGORY\tGROUP\tVISIBLE\tDESCRIPTION\tUSERMODIFIABLE\tHIDEWHENNOVALUE\r\n");
            for (int i = 0; i < groups.Count; i++)
                foreach (ExternalDefinition d in groups[i].Definitions)
                    sb.Append(string.Join("\t", "PARAM", d.GUID, d.Name, TypeName(d.GetDataType()), "", i + 1, d.Visible ? 1 : 0, d.Description, d.UserModifiable ? 1 : 0, 0) + "\r\n");
            File.WriteAllText(Filename, sb.ToString(), Encoding.Unicode);
        }
    }
}

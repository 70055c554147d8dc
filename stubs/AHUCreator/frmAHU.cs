// Stand-in for frmAHU of 2013AHUCreator.dll, the air-handler wizard: a window that names the active model.
using System.Windows.Forms;
using Autodesk.Revit.UI;
namespace Revit.GARRILOR
{
    public class frmAHU : Form
    {
        public frmAHU(ExternalCommandData revit)
        {
            Text = "AHU Wizard";
            Controls.Add(new Label { Dock = DockStyle.Fill, Text = "Air handler wizard for " + revit.Application.ActiveUIDocument.Document.Title });
        }
    }
}

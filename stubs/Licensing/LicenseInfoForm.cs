// Stand-in for the licence library's LicenseInfoForm: a plain form that says the product is not licensed.
using System.Windows.Forms;
namespace Revit.GARRILOR
{
    public class LicenseInfoForm : Form
    {
        public LicenseInfoForm()
        {
            Text = "License Information";
            Controls.Add(new Label { Text = "This product is not licensed on this computer.", Dock = DockStyle.Fill });
        }
    }
}

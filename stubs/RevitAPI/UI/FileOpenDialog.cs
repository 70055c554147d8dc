// Stand-in for the host API's FileOpenDialog: the host's file picker, here a WinForms open-file dialog.
namespace Autodesk.Revit.UI
{
    public class FileOpenDialog
    {
        readonly System.Windows.Forms.OpenFileDialog dialog;
        public FileOpenDialog(string filter) { dialog = new System.Windows.Forms.OpenFileDialog { Filter = filter }; }
        public ItemSelectionDialogResult Show() => dialog.ShowDialog() == System.Windows.Forms.DialogResult.OK ? ItemSelectionDialogResult.Confirmed : ItemSelectionDialogResult.Canceled;
        public DB.ModelPath GetSelectedModelPath() => DB.ModelPathUtils.ConvertUserVisiblePathToModelPath(dialog.FileName);
    }
}

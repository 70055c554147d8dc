/*
 * Drives a two-stage progress window. The caller sets the export total and advances the export
 * bar, then sets the upload total and advances the upload bar, and ends each stage with its
 * Mark...Complete call. Every UI change goes through DispatcherSafe, so these methods can be
 * called from a worker thread, which then waits until the change is applied. The totals live in
 * fields that both the calling thread and the queued UI actions read. Cancel only raises
 * UserCancelled and closes the window; the window itself stops no work.
 */
using System;
using System.Windows;
using System.Windows.Threading;

namespace Ribbon
{
    public partial class DoubleProgressBarWindow : Window
    {
        /// <summary>
        /// Set only by the Cancel button and never reset, so it stays true after the window has
        /// closed.
        /// </summary>
        public bool UserCancelled { get; private set; } = false;

        private int _exportTotal = 0;
        private int _uploadTotal = 0;

        private bool _uploadStarted = false;

        public DoubleProgressBarWindow()
        {
            InitializeComponent();
            // Both bars start empty with a Maximum of 1 until the real totals arrive.
            SetExportTotals(0, "Exporting to Folder:");
            SetUploadWaiting(0);
        }

        // ----------------------
        // EXPORT SIDE
        // ----------------------
        public void SetExportTotals(int total, string FolderText)
        {
            _exportTotal = Math.Max(0, total);

            DispatcherSafe(() =>
            {
                ExportProgressBar.Minimum = 0;
                // A zero total gives a Maximum of 1 so the bar has a valid range, and UpdateExport
                // then ignores every call until a non-zero total is set.
                ExportProgressBar.Maximum = _exportTotal == 0 ? 1 : _exportTotal;
                ExportProgressBar.Value = 0;

                ExportLabel.Text = $"Exporting PDFs: File 1 of {_exportTotal}";
                FolderLabel.Text = FolderText;
            });
        }
        public void UpdateExport(int current)
        {
            if (_exportTotal == 0) return;

            // The value is clamped into 0..total, and the label names the next file, capped at the
            // total. With a total of 5, current 2 gives bar 2 and "File 3 of 5", and current 9
            // gives bar 5 and "File 5 of 5".
            int val = Math.Max(0, Math.Min(current, _exportTotal));

            DispatcherSafe(() =>
            {
                ExportProgressBar.Value = val;
                ExportLabel.Text = $"Exporting PDFs: File {Math.Min(val + 1, _exportTotal)} of {_exportTotal}";
            });
        }

        public void MarkExportComplete()
        {
            DispatcherSafe(() =>
            {
                // With no total, setting 1 fills the bar, because a zero total left the Maximum at
                // 1.
                ExportProgressBar.Value = _exportTotal == 0 ? 1 : _exportTotal;
                ExportLabel.Text = _exportTotal > 0
                    ? $"Exporting PDFs: Completed ({_exportTotal} files)"
                    : "Exporting PDFs: Completed";
            });
        }

        // ----------------------
        // UPLOAD SIDE
        // ----------------------

        public void SetUploadWaiting(int total) // -1 hides the upload progress completely
        {
            // The -1 branch changes visibility directly, without DispatcherSafe, so it has to be
            // called on the UI thread.
            if (total == -1)
            {
                UploadLabel.Visibility = Visibility.Collapsed;
                UploadProgressBar.Visibility = Visibility.Collapsed;
            }
            else
            {
                // Resets the upload bar for a new total; a total of 0 makes UpdateUpload ignore
                // all calls and makes MarkUploadComplete report Skipped.
                _uploadTotal = Math.Max(0, total);
                _uploadStarted = false;

                DispatcherSafe(() =>
                {
                    UploadProgressBar.Minimum = 0;
                    UploadProgressBar.Maximum = _uploadTotal == 0 ? 1 : _uploadTotal;
                    UploadProgressBar.Value = 0;

                    UploadLabel.Text = "Uploading to PCT: Waiting...";
                });
            }
        }

        public void UpdateUpload(int current)
        {
            if (_uploadTotal == 0) return;

            int val = Math.Max(0, Math.Min(current, _uploadTotal));

            DispatcherSafe(() =>
            {
                if (!_uploadStarted)
                {
                    _uploadStarted = true;
                }

                UploadProgressBar.Value = val;
                // Unlike the export label, this one shows the count itself: current 3 of 5 reads
                // "File 3 of 5".
                UploadLabel.Text = $"Uploading to PCT: File {val} of {_uploadTotal}";
            });
        }

        public void MarkUploadComplete()
        {
            DispatcherSafe(() =>
            {
                if (_uploadTotal > 0)
                {
                    UploadProgressBar.Value = _uploadTotal;
                    UploadLabel.Text = $"Uploading to PCT: Completed ({_uploadTotal} files)";
                }
                else
                {
                    UploadProgressBar.Value = 1;
                    UploadLabel.Text = "Uploading to PCT: Skipped";
                }
            });
        }

        public void SafeClose()
        {
            DispatcherSafe(() => Close());
        }

        private void DispatcherSafe(Action action)
        {
            // On the UI thread the action runs inline; from another thread, Invoke blocks the
            // caller until the action has run at Background priority.
            if (Dispatcher.CheckAccess()) action();
            else Dispatcher.Invoke(action, DispatcherPriority.Background);
        }

        private void CancelButton_Click(object sender, RoutedEventArgs e)
        {
            UserCancelled = true;
            SafeClose();
        }
    }
}

/*
 * Shows a fixed list of names with their count in a window: the constructor copies and binds the
 * names once, Copy All puts them on the clipboard one per line and briefly shows "Copied!" as the
 * title, and OK closes the window.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows;

namespace Ribbon
{
    public partial class ListPreview : Window
    {
        private readonly IReadOnlyList<string> _names;
        private string _titleBeforeCopy;

        public ListPreview(IEnumerable<string> names)
        {
            InitializeComponent();

            // A null sequence becomes an empty list, so the count reads "Items: 0"; the copy also
            // means later changes to the caller's sequence never show here.
            _names = (names ?? System.Array.Empty<string>()).ToList();
            NamesList.ItemsSource = _names;
            CountText.Text = $"Items: {_names.Count}";
        }

        private void Ok_Click(object sender, RoutedEventArgs e)
        {
            DialogResult = true;
            Close();
        }

        private void CopyAll_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // For the names "A" and "B" this sets "A" and "B" on separate lines.
                Clipboard.SetText(_names.Count == 0 ? string.Empty : string.Join(System.Environment.NewLine, _names));
                if (_titleBeforeCopy == null)
                {
                    _titleBeforeCopy = Title;
                }
                var originalTitle = _titleBeforeCopy;
                Title = "Copied!";
                var timer = new System.Windows.Threading.DispatcherTimer
                {
                    Interval = System.TimeSpan.FromSeconds(1)
                };
                // Stopping inside the first tick makes the title swap back exactly once, about a
                // second later.
                timer.Tick += (s, _) =>
                {
                    Title = originalTitle;
                    _titleBeforeCopy = null;
                    timer.Stop();
                };
                timer.Start();
            }
            catch (System.Exception ex)
            {
                // If SetText throws, the title has not been changed yet, so only this warning
                // appears.
                MessageBox.Show(this, "Unable to copy to clipboard.\n\n" + ex.Message,
                    "Copy Failed", MessageBoxButton.OK, MessageBoxImage.Warning);
            }
        }
    }
}

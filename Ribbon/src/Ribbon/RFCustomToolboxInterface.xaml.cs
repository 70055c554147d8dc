/*
 * Builds the toolbox page entirely in code. Folder paths come from an ini file, and each existing
 * folder is mirrored into a local cache. The cache's tab, panel and button folders, with their
 * settings.txt files, are parsed into definition objects and drawn as a TabControl inside
 * FormGrid. GlobalStandardTabs keeps the parsed tree, so search and the customize toggle can
 * redraw without rereading disk, while refresh and path edits reread it. A click either hands a
 * ButtonDefinition to the shared event handler and raises the ribbon's event, or opens an
 * EditToolbox dialog and then rebuilds. Each rebuild first removes earlier generated children by
 * name.
 */
using Autodesk.Revit.UI;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using Revit.GARRILOR;

namespace Ribbon
{
    /// <summary>
    /// Interaction logic for RFCustomToolbox.xaml
    /// </summary>
    public partial class RFCustomToolbox
    {
        /// <summary>
        /// Host application handle, assigned only by the four-argument constructor. Its
        /// Application.VersionNumber text is parsed for every minimum and maximum year filter and
        /// for the status check on click. It also prefixes the resource name used for the example
        /// toolbox, so anything that builds content needs it set first.
        /// </summary>
        public UIApplication GlobalUIApp;
        /// <summary>
        /// Fixed identifier for this page; a new Guid is parsed from the same literal on every
        /// read, so callers always get equal values.
        /// </summary>
        public Guid Guid
        {
            get { return new Guid("E95FBF55-E9F0-41DF-852F-95FBB8898C55"); }
        }

        /// <summary>
        /// Source root of the first tree as entered by the user, not the cache copy.
        /// CreateToolboxItems reloads it from the ini on every build, defaulting to the
        /// RFCustomToolbox folder under Documents. The renderers compare image paths against it to
        /// swap this prefix for GlobalCacheFolder1.
        /// </summary>
        private string ToolboxFolderPath1; //Folder that first-level folders are located
        /// <summary>
        /// Source root of the optional second tree. Unlike the first it gets no default, so when
        /// the ini gives no existing directory nothing is read from it. It is also matched against
        /// image paths to redirect them to GlobalCacheFolder2.
        /// </summary>
        private string ToolboxFolderPath2; //Folder that first-level folders are located
        /// <summary>
        /// Folder the first tree is actually parsed from. It is empty until
        /// GetAllTabsFromAllFolders runs, then holds the fixed cache path, or the source path
        /// itself when mirroring throws. While empty, image remapping for folder 1 is off and the
        /// toolbox-wide settings lookup finds no folder.
        /// </summary>
        private string GlobalCacheFolder1 = "";
        /// <summary>
        /// Counterpart of GlobalCacheFolder1 for the second tree, set and used the same way for
        /// parsing and for image remapping.
        /// </summary>
        private string GlobalCacheFolder2 = "";
        /// <summary>
        /// Ribbon whose GettingAnEventFromRFCustomToolbox is raised to hand a clicked button to the
        /// host. The definition must already be stored on GlobalRFCustomToolboxEventHandler when
        /// that Raise happens.
        /// </summary>
        private Revit.GARRILOR.GARRILORRibbon? GlobalReceivedRibbon;
        /// <summary>
        /// Shared handler object that carries the clicked ButtonDefinition in
        /// ReceivedRFCustomToolboxEventData; every click path writes that property immediately
        /// before raising the ribbon's event.
        /// </summary>
        private Revit.GARRILOR.RFCustomToolboxEventHandler? GlobalRFCustomToolboxEventHandler;
        /// <summary>
        /// Debounce timer for the search box, created only in the four-argument constructor; each
        /// keystroke restarts it and its tick runs one search.
        /// </summary>
        private System.Windows.Threading.DispatcherTimer? searchTimer;
        /// <summary>
        /// Parsed tab tree from the last folder read. Only CreateToolboxItems without
        /// SkipFolderRefresh replaces it. Search, clearing search and the customize toggle redraw
        /// from it as it stands, so a full build must have run before them.
        /// </summary>
        private List<Revit.GARRILOR.TabDefinition>? GlobalStandardTabs;
        /// <summary>
        /// Map from every source directory to its mirror directory for the tree being cached.
        /// CustomEnumerateDirectories fills it from parallel tasks, which is why it is a concurrent
        /// dictionary, and it is cleared before each tree. ParallelMirrorFolders both walks its
        /// pairs and uses its values to decide which cache subfolders may stay.
        /// </summary>
        private ConcurrentDictionary<string, string> SourceToDestinationFolderLookup = new ConcurrentDictionary<string, string>();
        /// <summary>
        /// Documents folder of the current user, resolved once when the type is first used; the ini
        /// file and the default first toolbox folder both live under its RFTools Files subfolder.
        /// </summary>
        private static string MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);
        /// <summary>
        /// Loads only the XAML controls; the host handles, search timer and toolbox content stay
        /// unset, so this form shows just the top strip.
        /// </summary>
        public RFCustomToolbox()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Handles are stored before CreateToolboxItems runs because the build parses the host
        /// version and may build the example toolbox from resources named after it. The XAML must
        /// load before the build, which reads CustomizeToggle and adds to FormGrid. The search
        /// timer is wired last with its 500 ms interval.
        /// </summary>
        public RFCustomToolbox(Revit.GARRILOR.GARRILORRibbon ReceivedRibbon, Autodesk.Revit.UI.UIApplication uiapp, string message, Revit.GARRILOR.RFCustomToolboxEventHandler MyRFCustomToolboxEventHandler)
        {
            GlobalUIApp = uiapp;
            GlobalReceivedRibbon = ReceivedRibbon;
            GlobalRFCustomToolboxEventHandler = MyRFCustomToolboxEventHandler;
            InitializeComponent();
            CreateToolboxItems();

            searchTimer = new System.Windows.Threading.DispatcherTimer();
            searchTimer.Interval = TimeSpan.FromMilliseconds(500);
            searchTimer.Tick += new EventHandler(SearchTimer_Tick);
        }

        /// <summary>
        /// Copies every embedded resource whose key starts with Resources/ExampleToolbox into the
        /// destination, keeping the relative layout, so a first run has a working sample tree. Each
        /// resource is copied inside its own try, and the messages of failing ones are joined and
        /// shown together after the loop. A failure before the loop, such as an unreadable resource
        /// set, shows its own message and ends the copy.
        /// </summary>
        private void BuildExampleToolboxFolder(string destinationFolderPath)
        {
            // Collects one line per failed resource so one bad entry does not stop the rest; an
            // empty string after the loop means every copy succeeded.
            string ErrorNotes = "";
            try
            {
                // Define the path within the embedded resources
                string resourceFolderPath = "Resources/ExampleToolbox";

                // Create the destination folder if it doesn't exist
                Directory.CreateDirectory(destinationFolderPath);

                System.Reflection.Assembly assembly = System.Reflection.Assembly.GetExecutingAssembly();
                // The compiled resource set's base name is the host version text followed by
                // Ribbon.g, so version 2026 gives 2026Ribbon.g; resources stored under another
                // base name are not found.
                string resourceBaseName = GlobalUIApp.Application.VersionNumber + "Ribbon.g";

                var resourceManager = new System.Resources.ResourceManager(resourceBaseName, assembly);
                // Asks for the set of the current UI culture, creating it if needed and falling
                // back to parent cultures, so resources stored only in the neutral set are still
                // returned.
                System.Resources.ResourceSet resourceSet = resourceManager.GetResourceSet(System.Globalization.CultureInfo.CurrentUICulture, true, true);

                foreach (System.Collections.DictionaryEntry resource in resourceSet)
                {
                    try
                    {
                        string resourceName = resource.Key.ToString();
                        // Both sides are lowercased, so the prefix matches whatever casing the
                        // resource keys were stored with.
                        if (resourceName.ToLower().StartsWith(resourceFolderPath.ToLower()))
                        {
                            // Extract the relative file path within the resource folder
                            string relativeFilePath = resourceName.Substring(resourceFolderPath.Length + 1);
                            // The relative part skips the prefix plus its separator, so
                            // resources/exampletoolbox/tab 1/settings.txt becomes tab
                            // 1/settings.txt. Its forward slashes stay in the combined path, which
                            // Windows file APIs accept alongside backslashes.
                            string fullFileName = Path.Combine(destinationFolderPath, relativeFilePath); //Dynamic path
                            // Keys ending in a slash mark folders and only get a directory. All
                            // other keys are files: percent-escapes such as %20 are first decoded
                            // back to spaces, then the stream is written out.
                            if (!resourceName.EndsWith("/"))
                            {
                                // Construct the full output file path
                                string outputPath = Uri.UnescapeDataString(fullFileName);

                                // Ensure the directory structure exists
                                string directoryPath = Path.GetDirectoryName(outputPath);
                                // Creates any missing intermediate folders for nested files;
                                // existing folders are left alone.
                                Directory.CreateDirectory(directoryPath);
                                // Values of file entries in this resource set are streams; both
                                // streams are disposed once the copy finishes.
                                using (Stream resourceStream = (Stream)resource.Value)
                                {
                                    // FileMode.Create replaces a file of the same name, so
                                    // rerunning the copy overwrites earlier sample files.
                                    using (FileStream fileStream = new FileStream(outputPath, FileMode.Create, FileAccess.Write))
                                    {
                                        resourceStream.CopyTo(fileStream);
                                    }
                                }
                            }
                            else
                            {
                                Directory.CreateDirectory(fullFileName);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorNotes = ErrorNotes + "\n" + ex.Message;
                    }
                }
            }
            catch (Exception ex)
            {
                // A failure outside the per-resource loop, for example when the resource set
                // cannot be opened, is shown at once and skips the remaining copies.
                System.Windows.MessageBox.Show(ex.Message);
            }
            // Per-resource failures are reported together in one box after all resources were
            // tried.
            if (ErrorNotes != "")
            {
                System.Windows.MessageBox.Show(ErrorNotes, "Errors in Creating Example Toolbox");
            }
        }

        /// <summary>
        /// Stopping first makes the timer fire once per pause rather than every 500 ms. The search
        /// then reads the box's current text, not the text that started the timer.
        /// </summary>
        private void SearchTimer_Tick(object sender, EventArgs e)
        {
            searchTimer.Stop();
            PerformSearch(SearchTextBox.Text);
        }

        /// <summary>
        /// Restarting the timer on every change delays the search until typing has paused for 500
        /// ms, so typing wall quickly runs one search instead of four rebuilds.
        /// </summary>
        private void SearchTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            searchTimer.Stop();
            searchTimer.Start();
        }

        /// <summary>
        /// A non-empty query replaces the current view with one Search tab. It lists, flat in a
        /// single wrap panel, every button and pulldown sub-button whose label contains the text,
        /// ignoring case, across all tabs and panels that pass the host-version filters. Matching
        /// reads SearchTextBox.Text, the same text the timer passes in. An empty query redraws the
        /// normal view from GlobalStandardTabs without touching the folders.
        /// </summary>
        private void PerformSearch(string query)
        {
            if (!string.IsNullOrEmpty(query))
            {
                //Find and remove any existing TabControl
                TabControl MyTabControl = FormGrid.Children.OfType<TabControl>().FirstOrDefault(tc => tc.Name == "MyTabControl");
                // The generated controls are found by the names CreateToolboxItems gives them.
                // Removing all of them leaves only the XAML top strip, so the customize path
                // editors and the edit link vanish while results are shown.
                if (MyTabControl != null)
                {
                    FormGrid.Children.Remove(MyTabControl);
                }

                //Find and remove any existing Image
                Image MyToolboxImage = FormGrid.Children.OfType<Image>().FirstOrDefault(tc => tc.Name == "MyToolboxImage");
                if (MyToolboxImage != null)
                {
                    FormGrid.Children.Remove(MyToolboxImage);
                }
                //Remove path textboxes

                StackPanel MyPath1Textbox = FormGrid.Children.OfType<StackPanel>().FirstOrDefault(tc => tc.Name == "MyPath1Textbox");
                if (MyPath1Textbox != null)
                {
                    FormGrid.Children.Remove(MyPath1Textbox);
                }
                StackPanel MyPath2Textbox = FormGrid.Children.OfType<StackPanel>().FirstOrDefault(tc => tc.Name == "MyPath2Textbox");
                if (MyPath2Textbox != null)
                {
                    FormGrid.Children.Remove(MyPath2Textbox);
                }

                //Find and remove any existing TextBlock
                TextBlock EditToolboxTextBlock = FormGrid.Children.OfType<TextBlock>().FirstOrDefault(tc => tc.Name == "EditToolboxTextBlock");
                if (EditToolboxTextBlock != null)
                {
                    FormGrid.Children.Remove(EditToolboxTextBlock);
                }
                // 29 matches the height of the XAML search strip, so the results tab control
                // starts just below it. No header image is drawn during search, so nothing is
                // reserved at the bottom.
                var TopMargin = 29;
                var BottomMargin = 0;
                // Reusing the name MyTabControl lets the next search or a normal rebuild find and
                // remove this results view.
                var MyTabControl2 = new TabControl();
                MyTabControl2.Name = "MyTabControl";
                var MyTabItem2 = new TabItem();
                MyTabItem2.Header = "Search";
                var MyGridBackgroundString = "#F0F0F0";
                // Light grey is used for both the Search tab header and its content grid.
                Brush MyGridBackground = GetBrushFromColorText(MyGridBackgroundString);
                MyTabItem2.Background = MyGridBackground;
                var MyGrid2 = new Grid();
                MyGridBackgroundString = "#F0F0F0";
                MyGridBackground = GetBrushFromColorText(MyGridBackgroundString);
                MyGrid2.Background = MyGridBackground;
                var MyWrapPanel = new WrapPanel();
                MyWrapPanel.Name = "MainWrapPanel";
                MyWrapPanel.Margin = new Thickness(10);
                // Vertical stack that places the Search Results heading above the card holding the
                // matches.
                var MyStackPanel1 = new StackPanel();
                MyStackPanel1.Orientation = Orientation.Vertical;
                MyStackPanel1.Background = System.Windows.Media.Brushes.Transparent;
                MyStackPanel1.Margin = new Thickness(5);
                var MyTextBlock = new TextBlock();
                MyTextBlock.Text = "Search Results:";
                MyTextBlock.FontWeight = FontWeights.Bold;
                MyTextBlock.Margin = new Thickness(0, 5, 0, 5);
                MyStackPanel1.Children.Add(MyTextBlock);
                // White fill and border of the single card that holds all matches.
                var MyStackBackgroundColor = "White";
                Brush MyStackBackground = GetBrushFromColorText(MyStackBackgroundColor);


                // Receives every matching button in tree order: tab, then panel, then button, then
                // sub-button.
                var MyWrapPanel2 = new WrapPanel();
                // Reads the cached tree filled by an earlier full build; no folders are read
                // during search.
                foreach (TabDefinition TabDefinition in GlobalStandardTabs)
                {
                    // A tab is skipped only when both the host version and MinRevitYear parse as
                    // integers and the host is lower. With host 2024 and MinRevitYear 2025 the tab
                    // is skipped; with host 2025 it is kept. A non-numeric value disables the
                    // check, and the local named MinRevitYear holds the host version.
                    if (!string.IsNullOrEmpty(TabDefinition.MinRevitYear))
                    {
                        int MinRevitYear = 0;
                        if (int.TryParse(GlobalUIApp.Application.VersionNumber, out MinRevitYear))
                        {
                            int TestValue = 0;
                            if (int.TryParse(TabDefinition.MinRevitYear, out TestValue))
                            {
                                if (MinRevitYear < TestValue)
                                {
                                    continue;
                                }
                            }
                        }
                    }
                    // The upper bound works the same way and is inclusive: host 2026 with
                    // MaxRevitYear 2025 is skipped, host 2025 is kept.
                    if (!string.IsNullOrEmpty(TabDefinition.MaxRevitYear))
                    {
                        int MaxRevitYear = 0;
                        if (int.TryParse(GlobalUIApp.Application.VersionNumber, out MaxRevitYear))
                        {
                            int TestValue = 0;
                            if (int.TryParse(TabDefinition.MaxRevitYear, out TestValue))
                            {
                                if (MaxRevitYear > TestValue)
                                {
                                    continue;
                                }
                            }
                        }
                    }
                    // Panels use the same inclusive year range; continue here drops only this
                    // panel and its buttons.
                    foreach (Revit.GARRILOR.PanelDefinition PanelDefinition in TabDefinition.Panels)
                    {
                        if (!string.IsNullOrEmpty(PanelDefinition.MinRevitYear))
                        {
                            int MinRevitYear = 0;
                            if (int.TryParse(GlobalUIApp.Application.VersionNumber, out MinRevitYear))
                            {
                                int TestValue = 0;
                                if (int.TryParse(PanelDefinition.MinRevitYear, out TestValue))
                                {
                                    if (MinRevitYear < TestValue)
                                    {
                                        continue;
                                    }
                                }
                            }
                        }
                        if (!string.IsNullOrEmpty(PanelDefinition.MaxRevitYear))
                        {
                            int MaxRevitYear = 0;
                            if (int.TryParse(GlobalUIApp.Application.VersionNumber, out MaxRevitYear))
                            {
                                int TestValue = 0;
                                if (int.TryParse(PanelDefinition.MaxRevitYear, out TestValue))
                                {
                                    if (MaxRevitYear > TestValue)
                                    {
                                        continue;
                                    }
                                }
                            }
                        }
                        foreach (Revit.GARRILOR.ButtonDefinition ButtonDefinition in PanelDefinition.Buttons)
                        {
                            // MoveLabelToSide lays icon and label side by side with centred
                            // alignment; otherwise the label sits below the icon and everything
                            // aligns to the top.
                            Orientation MyButtonOrientation = Orientation.Vertical;
                            VerticalAlignment MyVerticalAlignment = VerticalAlignment.Top;
                            if (ButtonDefinition.MoveLabelToSide == true)
                            {
                                MyButtonOrientation = Orientation.Horizontal;
                                MyVerticalAlignment = VerticalAlignment.Center;
                            }
                            //Set background color
                            var MyButtonBackgroundColor = ButtonDefinition.ButtonBackgroundColor;
                            // Empty or unparsable colours give a transparent brush, so the button
                            // shows the card's white behind it.
                            Brush MyButtonBackground = GetBrushFromColorText(MyButtonBackgroundColor);
                            //Test for Revit Min/Max
                            if (!string.IsNullOrEmpty(ButtonDefinition.MinRevitYear))
                            {
                                // Buttons outside the host year range are dropped before any image
                                // is loaded, by the same inclusive rule as tabs and panels.
                                int MinRevitYear = 0;
                                if (int.TryParse(GlobalUIApp.Application.VersionNumber, out MinRevitYear))
                                {
                                    int TestValue = 0;
                                    if (int.TryParse(ButtonDefinition.MinRevitYear, out TestValue))
                                    {
                                        if (MinRevitYear < TestValue)
                                        {
                                            continue; //Skip this button
                                        }
                                    }
                                }
                            }
                            if (!string.IsNullOrEmpty(ButtonDefinition.MaxRevitYear))
                            {
                                int MaxRevitYear = 0;
                                if (int.TryParse(GlobalUIApp.Application.VersionNumber, out MaxRevitYear))
                                {
                                    int TestValue = 0;
                                    if (int.TryParse(ButtonDefinition.MaxRevitYear, out TestValue))
                                    {
                                        if (MaxRevitYear > TestValue)
                                        {
                                            continue; //Skip this button
                                        }
                                    }
                                }
                            }
                            //Set image height
                            var ImageHeight = 32;
                            var ImageWidth = 32;
                            // TryParse sets the out value to 0 on failure, so the else branch
                            // restores the 32 pixel default. Text 48 gives 48, while empty or
                            // non-numeric text gives 32; a literal 0 parses and yields an image of
                            // no size.
                            if (int.TryParse(ButtonDefinition.ImageHeight, out ImageHeight))
                            {
                            }
                            else
                            {
                                ImageHeight = 32;
                            }
                            if (int.TryParse(ButtonDefinition.ImageWidth, out ImageWidth))
                            {
                            }
                            else
                            {
                                ImageWidth = 32;
                            }
                            // Starts as an empty BitmapImage, which is what the button shows when
                            // the file is missing or cannot be decoded.
                            System.Windows.Media.Imaging.BitmapImage MyBitmapImage = new System.Windows.Media.Imaging.BitmapImage();
                            var ButtonPath = ButtonDefinition.ImagePath;
                            // Definitions hold image paths under the source folders; the matching
                            // prefix is swapped for the cache folder so the image loads from the
                            // local mirror. Folder 1 is tried first and only one swap happens. The
                            // rest of the path is lowercased, which Windows paths tolerate:
                            // S:\Tools\Tab\Icon.png with folder 1 S:\Tools becomes the cache root
                            // plus \tab\icon.png.
                            if (ButtonPath.ToLower().Contains(ToolboxFolderPath1.ToLower()) == true && !string.IsNullOrEmpty(ToolboxFolderPath1) && !string.IsNullOrEmpty(GlobalCacheFolder1))
                            {
                                ButtonPath = ButtonPath.ToLower().Replace(ToolboxFolderPath1.ToLower(), GlobalCacheFolder1);
                            }
                            else if (ButtonPath.ToLower().Contains(ToolboxFolderPath2.ToLower()) == true && !string.IsNullOrEmpty(ToolboxFolderPath2) && !string.IsNullOrEmpty(GlobalCacheFolder2))
                            {
                                ButtonPath = ButtonPath.ToLower().Replace(ToolboxFolderPath2.ToLower(), GlobalCacheFolder2);
                            }
                            // A missing file, checked after the swap, leaves the empty placeholder
                            // image.
                            if (File.Exists(ButtonPath))
                            {
                                try
                                {
                                    // Icon files are read with System.Drawing.Icon, turned into a
                                    // bitmap and converted by ConvertBitmapToBitmapImage; every
                                    // other format goes straight to the WPF decoder.
                                    if (ButtonPath.EndsWith(".ico", StringComparison.OrdinalIgnoreCase))
                                    {
                                        using (System.Drawing.Icon MyIcon = new System.Drawing.Icon(ButtonPath))
                                        using (System.Drawing.Bitmap bitmap = MyIcon.ToBitmap())
                                        {
                                            MyBitmapImage = ConvertBitmapToBitmapImage(bitmap);
                                        }
                                    }
                                    else
                                    {
                                        using (var fileStream = new FileStream(ButtonPath, FileMode.Open, FileAccess.Read))
                                        {
                                            // OnLoad makes EndInit decode the whole image into
                                            // memory, so the stream can be closed right away. The
                                            // cache file is then not held open, leaving the next
                                            // mirror free to overwrite it.
                                            MyBitmapImage.BeginInit();
                                            MyBitmapImage.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad;
                                            MyBitmapImage.StreamSource = fileStream;
                                            MyBitmapImage.EndInit();
                                            fileStream.Close();
                                        }
                                    }
                                }
                                catch
                                {
                                    // Any decode error falls back to an empty image so one bad
                                    // file does not stop the rest of the results.
                                    MyBitmapImage = new System.Windows.Media.Imaging.BitmapImage();
                                }
                            }
                            // A non-null SubButtons list marks a pulldown; GetTabsFromFolder
                            // assigns it only for pulldownbutton folders. The pulldown itself is
                            // listed when its label matches. Each matching sub-button is listed on
                            // its own as a plain clickable entry, whether or not the parent
                            // matched.
                            if (ButtonDefinition.SubButtons != null)
                            {
                                // Case-insensitive substring test, so the query wall matches a
                                // label Curtain Wall Tag.
                                if (ButtonDefinition.Label.ToLower().Contains(SearchTextBox.Text.ToLower()) == true)
                                {
                                    var MyStackPanel3 = new StackPanel();
                                    MyStackPanel3.Orientation = MyButtonOrientation;
                                    MyStackPanel3.VerticalAlignment = MyVerticalAlignment;
                                    MyStackPanel3.Background = System.Windows.Media.Brushes.Transparent;
                                    MyStackPanel3.Margin = new Thickness(10); //5 margin for dropshadow 5 for buttons
                                                                              //Stack button over image
                                    var MyGrid = new Grid();
                                    var MyComboBoxImage = new Image();
                                    MyComboBoxImage.Source = MyBitmapImage;
                                    MyComboBoxImage.Width = ImageWidth;
                                    MyComboBoxImage.Height = ImageHeight;
                                    MyComboBoxImage.Cursor = System.Windows.Input.Cursors.Hand;
                                    //Combobox to look like buttons
                                    var MyComboBox = new ComboBox();
                                    MyComboBox.Width = ImageWidth;
                                    MyComboBox.Height = ImageHeight;
                                    MyComboBox.Margin = new Thickness(5);
                                    // The combo box is sized like the icon and made fully
                                    // transparent, so only its drop-down list is ever seen,
                                    // opening at the button's position.
                                    MyComboBox.Opacity = 0;
                                    //Set button items
                                    foreach (Revit.GARRILOR.ButtonDefinition CurrentButton in ButtonDefinition.SubButtons)
                                    {
                                        // Each sub-button becomes a list row through
                                        // CreateComboBoxItem, which returns null for sub-buttons
                                        // outside the host year range.
                                        MyComboBox.Items.Add(CreateComboBoxItem(CurrentButton));
                                    }
                                    var DropDownArrow = new System.Windows.Shapes.Path();
                                    // Path markup for a closed triangle through (0,0), (10,0) and
                                    // (5,10): a 10 by 10 arrow pointing down, drawn half
                                    // transparent.
                                    DropDownArrow.Data = System.Windows.Media.Geometry.Parse("M 0 0 L 10 0 L 5 10 Z");
                                    DropDownArrow.Fill = System.Windows.Media.Brushes.Black;
                                    DropDownArrow.Width = 10;
                                    DropDownArrow.Height = 10;
                                    DropDownArrow.HorizontalAlignment = HorizontalAlignment.Right;
                                    DropDownArrow.VerticalAlignment = VerticalAlignment.Bottom;
                                    DropDownArrow.Opacity = 0.5;
                                    DropDownArrow.Margin = new Thickness(0, 0, 0, 0);

                                    // The grid layers its children in the order they are added:
                                    // the combo box at the bottom, the icon over it, and the arrow
                                    // on top in the lower right corner.
                                    MyGrid.Children.Add(MyComboBox);
                                    MyGrid.Children.Add(MyComboBoxImage);
                                    MyGrid.Children.Add(DropDownArrow);

                                    //Add button label over image, put into grid so it doesn't move when second label exists
                                    var ButtonLabel = new TextBlock();
                                    ButtonLabel.Text = ButtonDefinition.Label;
                                    ButtonLabel.TextAlignment = TextAlignment.Center;

                                    // The label sits in its own stack so its vertical alignment
                                    // follows the button layout; the second variable refers to the
                                    // same panel.
                                    StackPanel MyVerticalAlignStackPanel = new StackPanel();
                                    MyVerticalAlignStackPanel.VerticalAlignment = MyVerticalAlignment;
                                    StackPanel MyButtonVerticalAlignStackPanel = MyVerticalAlignStackPanel;

                                    MyVerticalAlignStackPanel.Children.Add(ButtonLabel);
                                    if (ButtonDefinition.MoveLabelToSide == true)
                                    {
                                        MyVerticalAlignStackPanel.Margin = new Thickness(10, 0, 0, 0);
                                    }
                                    MyStackPanel3.Children.Add(MyGrid);
                                    MyStackPanel3.Children.Add(MyButtonVerticalAlignStackPanel);
                                    //Open combobox next to button when clicked
                                    MyStackPanel3.MouseLeftButtonUp += new System.Windows.Input.MouseButtonEventHandler((s, e) =>
                                    {
                                        MyComboBox.Visibility = Visibility.Visible;
                                        MyComboBox.IsDropDownOpen = true;
                                    });

                                    //Add label underneath image
                                    var MyCornerRadius = 10;
                                    // Same parse-or-default rule as the image size: 6 gives 6,
                                    // empty or non-numeric text gives 10.
                                    if (int.TryParse(ButtonDefinition.ButtonCornerRadius, out MyCornerRadius))
                                    {
                                    }
                                    else
                                    {
                                        MyCornerRadius = 10; //Default to 10 if not a valid number
                                    }
                                    // The Border supplies the button's fill, rounding and hover
                                    // outline; its border starts transparent and the mouse
                                    // handlers swap in grey.
                                    var rect = new Border
                                    {
                                        Child = MyStackPanel3,
                                        BorderBrush = System.Windows.Media.Brushes.Transparent,
                                        Background = MyButtonBackground,
                                        BorderThickness = new Thickness(1),
                                        CornerRadius = new CornerRadius(MyCornerRadius),
                                        Cursor = System.Windows.Input.Cursors.Hand
                                    };
                                    // Only a non-empty description becomes a tooltip, so buttons
                                    // without one show none.
                                    if (!string.IsNullOrEmpty(ButtonDefinition.Description))
                                    {
                                        rect.ToolTip = ButtonDefinition.Description;
                                    }
                                    // Hover handlers change only this Border's outline, so each
                                    // result highlights on its own.
                                    rect.MouseEnter += ButtonIcon_MouseEnter;
                                    rect.MouseLeave += ButtonIcon_MouseLeave;
                                    MyWrapPanel2.Children.Add(rect);

                                }
                                // Sub-buttons are searched independently of the pulldown label, so
                                // a match inside a pulldown is listed even when the pulldown
                                // itself is not.
                                foreach (Revit.GARRILOR.ButtonDefinition SubButtonDefinition in ButtonDefinition.SubButtons)
                                {
                                    if (SubButtonDefinition.Label.ToLower().Contains(SearchTextBox.Text.ToLower()) == true)
                                    {
                                        // Sub-button images follow the same cache swap and loading
                                        // rules as the parent image, keyed on the sub-button's own
                                        // ImagePath. The image size used below is the parent's.
                                        System.Windows.Media.Imaging.BitmapImage MyBitmapImage2 = new System.Windows.Media.Imaging.BitmapImage();
                                        var ButtonPath2 = SubButtonDefinition.ImagePath;
                                        if (ButtonPath2.ToLower().Contains(ToolboxFolderPath1.ToLower()) == true && !string.IsNullOrEmpty(ToolboxFolderPath1) && !string.IsNullOrEmpty(GlobalCacheFolder1))
                                        {
                                            ButtonPath2 = ButtonPath2.ToLower().Replace(ToolboxFolderPath1.ToLower(), GlobalCacheFolder1);
                                        }
                                        else if (ButtonPath2.ToLower().Contains(ToolboxFolderPath2.ToLower()) == true && !string.IsNullOrEmpty(ToolboxFolderPath2) && !string.IsNullOrEmpty(GlobalCacheFolder2))
                                        {
                                            ButtonPath2 = ButtonPath2.ToLower().Replace(ToolboxFolderPath2.ToLower(), GlobalCacheFolder2);
                                        }
                                        if (File.Exists(ButtonPath2))
                                        {
                                            try
                                            {
                                                if (ButtonPath2.EndsWith(".ico", StringComparison.OrdinalIgnoreCase))
                                                {
                                                    using (System.Drawing.Icon MyIcon = new System.Drawing.Icon(ButtonPath2))
                                                    using (System.Drawing.Bitmap bitmap = MyIcon.ToBitmap())
                                                    {
                                                        MyBitmapImage2 = ConvertBitmapToBitmapImage(bitmap);
                                                    }
                                                }
                                                else
                                                {
                                                    using (var fileStream = new FileStream(ButtonPath2, FileMode.Open, FileAccess.Read))
                                                    {
                                                        MyBitmapImage2.BeginInit();
                                                        MyBitmapImage2.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad;
                                                        MyBitmapImage2.StreamSource = fileStream;
                                                        MyBitmapImage2.EndInit();
                                                        fileStream.Close();
                                                    }
                                                }
                                            }
                                            catch
                                            {
                                                MyBitmapImage2 = new System.Windows.Media.Imaging.BitmapImage();
                                            }
                                        }
                                        MyBitmapImage2 = new System.Windows.Media.Imaging.BitmapImage();
                                        ButtonPath2 = SubButtonDefinition.ImagePath;
                                        if (ButtonPath2.ToLower().Contains(ToolboxFolderPath1.ToLower()) == true && !string.IsNullOrEmpty(ToolboxFolderPath1) && !string.IsNullOrEmpty(GlobalCacheFolder1))
                                        {
                                            ButtonPath2 = ButtonPath2.ToLower().Replace(ToolboxFolderPath1.ToLower(), GlobalCacheFolder1);
                                        }
                                        else if (ButtonPath2.ToLower().Contains(ToolboxFolderPath2.ToLower()) == true && !string.IsNullOrEmpty(ToolboxFolderPath2) && !string.IsNullOrEmpty(GlobalCacheFolder2))
                                        {
                                            ButtonPath2 = ButtonPath2.ToLower().Replace(ToolboxFolderPath2.ToLower(), GlobalCacheFolder2);
                                        }
                                        if (File.Exists(ButtonPath2))
                                        {
                                            try
                                            {
                                                if (ButtonPath2.EndsWith(".ico", StringComparison.OrdinalIgnoreCase))
                                                {
                                                    using (System.Drawing.Icon MyIcon = new System.Drawing.Icon(ButtonPath2))
                                                    using (System.Drawing.Bitmap bitmap = MyIcon.ToBitmap())
                                                    {
                                                        MyBitmapImage2 = ConvertBitmapToBitmapImage(bitmap);
                                                    }
                                                }
                                                else
                                                {
                                                    using (var fileStream = new FileStream(ButtonPath2, FileMode.Open, FileAccess.Read))
                                                    {
                                                        MyBitmapImage2.BeginInit();
                                                        MyBitmapImage2.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad;
                                                        MyBitmapImage2.StreamSource = fileStream;
                                                        MyBitmapImage2.EndInit();
                                                        fileStream.Close();
                                                    }
                                                }
                                            }
                                            catch
                                            {
                                                MyBitmapImage2 = new System.Windows.Media.Imaging.BitmapImage();
                                            }
                                        }
                                        // Sub-button results use the same two-stack layout as
                                        // plain buttons: the outer stack spaces the content inside
                                        // the border, the inner stack handles the click.
                                        var MyStackPanel4 = new StackPanel();
                                        MyStackPanel4.Orientation = MyButtonOrientation;
                                        MyStackPanel4.VerticalAlignment = MyVerticalAlignment;
                                        MyStackPanel4.Background = System.Windows.Media.Brushes.Transparent;
                                        MyStackPanel4.Margin = new Thickness(5);
                                        var MyStackPanel5 = new StackPanel();
                                        MyStackPanel5.Orientation = MyButtonOrientation;
                                        MyStackPanel5.VerticalAlignment = MyVerticalAlignment;
                                        MyStackPanel5.Margin = new Thickness(5);
                                        MyStackPanel5.Background = System.Windows.Media.Brushes.Transparent;
                                        // Tag keeps only the file name of the source image path,
                                        // for example icon.png.
                                        MyStackPanel5.Tag = Path.GetFileName(SubButtonDefinition.ImagePath);

                                        var MyImage = new Image();
                                        MyImage.Source = MyBitmapImage2;
                                        MyImage.Width = ImageWidth;
                                        MyImage.Height = ImageHeight;

                                        var MyButtonLabel = new TextBlock();
                                        MyButtonLabel.Text = SubButtonDefinition.Label;
                                        MyButtonLabel.TextAlignment = TextAlignment.Center;

                                        // Orientation comes from the parent pulldown, while the 10
                                        // pixel side gap for the label follows the sub-button's
                                        // own MoveLabelToSide.
                                        StackPanel MyVerticalAlignStackPanel2 = new StackPanel();
                                        MyVerticalAlignStackPanel2.VerticalAlignment = MyVerticalAlignment;
                                        StackPanel MyButtonVerticalAlignStackPanel2 = MyVerticalAlignStackPanel2;

                                        MyVerticalAlignStackPanel2.Children.Add(MyButtonLabel);
                                        if (SubButtonDefinition.MoveLabelToSide == true)
                                        {
                                            MyVerticalAlignStackPanel2.Margin = new Thickness(10, 0, 0, 0);
                                        }
                                        MyStackPanel5.Children.Add(MyImage);
                                        MyStackPanel5.Children.Add(MyButtonVerticalAlignStackPanel2);
                                        // ButtonIcon_MouseLeftButtonUp reads the clicked panel's
                                        // DataContext to know which definition to run, so the
                                        // handler and the DataContext must be set on the same
                                        // panel.
                                        MyStackPanel5.MouseLeftButtonUp += ButtonIcon_MouseLeftButtonUp;
                                        MyStackPanel5.DataContext = SubButtonDefinition;
                                        MyStackPanel4.Children.Add(MyStackPanel5);
                                        //Add label underneath image
                                        var MyCornerRadius = 10;
                                        if (int.TryParse(SubButtonDefinition.ButtonCornerRadius, out MyCornerRadius))
                                        {
                                        }
                                        else
                                        {
                                            MyCornerRadius = 10; //Default to 10 if not a valid number
                                        }
                                        // Each matching sub-button gets its own rounded card with
                                        // the hover outline, just like a top-level button.
                                        var rect = new Border
                                        {
                                            Child = MyStackPanel4,
                                            BorderBrush = System.Windows.Media.Brushes.Transparent,
                                            Background = MyButtonBackground,
                                            BorderThickness = new Thickness(1),
                                            CornerRadius = new CornerRadius(MyCornerRadius),
                                            Cursor = System.Windows.Input.Cursors.Hand
                                        };
                                        if (!string.IsNullOrEmpty(SubButtonDefinition.Description))
                                        {
                                            rect.ToolTip = SubButtonDefinition.Description;
                                        }
                                        rect.MouseEnter += ButtonIcon_MouseEnter;
                                        rect.MouseLeave += ButtonIcon_MouseLeave;
                                        MyWrapPanel2.Children.Add(rect);
                                    }
                                }
                            }
                            else
                            {
                                //Create button - no subbutton
                                if (ButtonDefinition.Label.ToLower().Contains(SearchTextBox.Text.ToLower()) == true)
                                {
                                    // Plain buttons get two nested stacks. The outer one only
                                    // spaces the content inside the border; the inner one carries
                                    // the click handler, the definition and the file-name Tag.
                                    var MyStackPanel3 = new StackPanel();
                                    MyStackPanel3.Orientation = MyButtonOrientation;
                                    MyStackPanel3.VerticalAlignment = MyVerticalAlignment;
                                    MyStackPanel3.Background = System.Windows.Media.Brushes.Transparent;
                                    MyStackPanel3.Margin = new Thickness(5);
                                    var MyStackPanel4 = new StackPanel();
                                    MyStackPanel4.Orientation = MyButtonOrientation;
                                    MyStackPanel4.VerticalAlignment = MyVerticalAlignment;
                                    MyStackPanel4.Margin = new Thickness(5);
                                    MyStackPanel4.Background = System.Windows.Media.Brushes.Transparent;
                                    // Tag gets the file name of the path after the cache swap, so
                                    // it may be lowercased.
                                    MyStackPanel4.Tag = Path.GetFileName(ButtonPath);
                                    var MyImage = new Image();
                                    MyImage.Source = MyBitmapImage;
                                    MyImage.Width = ImageWidth;
                                    MyImage.Height = ImageHeight;
                                    var MyButtonLabel = new TextBlock();
                                    MyButtonLabel.Text = ButtonDefinition.Label;
                                    MyButtonLabel.TextAlignment = TextAlignment.Center;
                                    StackPanel MyVerticalAlignStackPanel = new StackPanel();
                                    MyVerticalAlignStackPanel.VerticalAlignment = MyVerticalAlignment;
                                    StackPanel MyButtonVerticalAlignStackPanel = MyVerticalAlignStackPanel;

                                    MyVerticalAlignStackPanel.Children.Add(MyButtonLabel);
                                    if (ButtonDefinition.MoveLabelToSide == true)
                                    {
                                        MyVerticalAlignStackPanel.Margin = new Thickness(10, 0, 0, 0);
                                    }
                                    MyStackPanel4.Children.Add(MyImage);
                                    MyStackPanel4.Children.Add(MyButtonVerticalAlignStackPanel);
                                    MyStackPanel4.MouseLeftButtonUp += ButtonIcon_MouseLeftButtonUp;
                                    MyStackPanel4.DataContext = ButtonDefinition;
                                    MyStackPanel3.Children.Add(MyStackPanel4);
                                    //Add label underneath image
                                    var MyCornerRadius = 10;
                                    if (int.TryParse(ButtonDefinition.ButtonCornerRadius, out MyCornerRadius))
                                    {
                                    }
                                    else
                                    {
                                        MyCornerRadius = 10; //Default to 10 if not a valid number
                                    }
                                    var rect = new Border
                                    {
                                        Child = MyStackPanel3,
                                        BorderBrush = System.Windows.Media.Brushes.Transparent,
                                        Background = MyButtonBackground,
                                        BorderThickness = new Thickness(1),
                                        CornerRadius = new CornerRadius(MyCornerRadius),
                                        Cursor = System.Windows.Input.Cursors.Hand
                                    };
                                    if (!string.IsNullOrEmpty(ButtonDefinition.Description))
                                    {
                                        rect.ToolTip = ButtonDefinition.Description;
                                    }
                                    rect.MouseEnter += ButtonIcon_MouseEnter;
                                    rect.MouseLeave += ButtonIcon_MouseLeave;
                                    MyWrapPanel2.Children.Add(rect);
                                }
                            }
                        }
                    }
                }
                // All matches share one white card with a 10 pixel corner radius and the same drop
                // shadow as panels in the normal view.
                var MyCornerRadiusPanel = 10;
                var MainPanelBorder = new Border
                {
                    Child = MyWrapPanel2,
                    BorderBrush = MyStackBackground,
                    BorderThickness = new Thickness(1),
                    CornerRadius = new CornerRadius(MyCornerRadiusPanel),
                    Background = MyStackBackground,
                    Margin = new Thickness(0, 0, 0, 5)
                };
                MainPanelBorder.Effect = new System.Windows.Media.Effects.DropShadowEffect
                {
                    Color = System.Windows.Media.Colors.Black,
                    BlurRadius = 10,
                    ShadowDepth = 5,
                    Opacity = 0.5
                };
                // Assembly order: the card goes into the heading stack, the stack into the wrap
                // panel, the wrap panel into the grid, the grid into the Search tab, and that
                // tab's control into FormGrid below the top strip.
                MyStackPanel1.Children.Add(MainPanelBorder);
                MyWrapPanel.Children.Add(MyStackPanel1);
                MyGrid2.Children.Add(MyWrapPanel);
                MyTabItem2.Content = MyGrid2;
                MyTabControl2.Items.Add(MyTabItem2);
                MyTabControl2.Margin = new Thickness(0, TopMargin, 0, BottomMargin);
                FormGrid.Children.Add(MyTabControl2);

            }
            else
            {
                // Handle empty search query
                CreateToolboxItems(true);
            }
        }

        /// <summary>
        /// Hands the host a bare ButtonDefinition whose EventType is ButtonAction. The definition
        /// is stored on the shared handler first and the ribbon's event is raised second, so
        /// whatever runs on that event finds it there.
        /// </summary>
        public void FamilyLoad(string path, string famName, string symbName)
        {
            Revit.GARRILOR.ButtonDefinition ButtonDefinition = new Revit.GARRILOR.ButtonDefinition();
            ButtonDefinition.EventType = "ButtonAction";
            GlobalRFCustomToolboxEventHandler.ReceivedRFCustomToolboxEventData = ButtonDefinition;
            GlobalReceivedRibbon.GettingAnEventFromRFCustomToolbox.Raise();
        }

        /// <summary>
        /// Raises the same bare action through FamilyLoad with empty arguments.
        /// </summary>
        private void LoadFamButton_Click(object sender, RoutedEventArgs e)
        {
            FamilyLoad("", "", "");
        }

        /// <summary>
        /// Rebuilds the whole page. It rereads both folder paths, builds the example toolbox when
        /// the default folder is missing and removes every previously generated control by name. It
        /// adds the folder editors in customize mode and rereads and mirrors the folders unless
        /// SkipFolderRefresh is true. It then draws one tab per tree tab plus, in customize mode,
        /// edit links and add tiles. Page background and header image come from folder 1's toolbox
        /// settings, and the tab selected before the rebuild is selected again.
        /// </summary>
        private void CreateToolboxItems(bool SkipFolderRefresh = false)
        {
            // Index of the tab to reselect after rebuilding; 0 selects the first tab when no tab
            // control existed yet.
            int MyPreviousTab = 0;
            // Settings ini in the user's Documents; the two path keys read here are written back
            // by the path editors and by Customize_AddItem.
            string MyConfigFilePath = MyDocsPath + "\\RFTools Files\\RFSettings.ini";
            // Both keys are read fresh on every build and then expanded from the placeholder form
            // written by ConvertPathToSystemVariables, so edits made elsewhere show up on the next
            // rebuild.
            ToolboxFolderPath1 = FileRoutines.GetValueFromUpdateIni("RFCustomToolboxPath1", MyConfigFilePath);
            ToolboxFolderPath2 = FileRoutines.GetValueFromUpdateIni("RFCustomToolboxPath2", MyConfigFilePath);
            //Change to a system variable, if it is an actual path
            ToolboxFolderPath1 = FileRoutines.ConvertPathFromSystemVariables(ToolboxFolderPath1);
            ToolboxFolderPath2 = FileRoutines.ConvertPathFromSystemVariables(ToolboxFolderPath2);
            // Folder 1 always ends up with a value: an empty entry falls back to Documents\RFTools
            // Files\RFCustomToolbox.
            if (string.IsNullOrEmpty(ToolboxFolderPath1))
            {
                ToolboxFolderPath1 = MyDocsPath + "\\RFTools Files\\RFCustomToolbox";
            }

            // The sample tree is written only when folder 1 is the default location, compared
            // ignoring case, and that folder does not exist yet. A folder the user chose is never
            // filled with samples, and deleting the default folder brings the samples back on the
            // next build.
            if (ToolboxFolderPath1.ToLower() == (MyDocsPath + "\\RFTools Files\\RFCustomToolbox").ToLower())
            {
                //Create an example toolbox
                if (!Directory.Exists(ToolboxFolderPath1))
                {
                    BuildExampleToolboxFolder(ToolboxFolderPath1);
                }
            }
            // The selected index is captured before the old control is removed, so the user stays
            // on the same tab across rebuilds.
            TabControl MyTabControl = FormGrid.Children.OfType<TabControl>().FirstOrDefault(tc => tc.Name == "MyTabControl");
            if (MyTabControl != null)
            {
                //Grab current tab to reset back to it
                try
                {
                    MyPreviousTab = MyTabControl.SelectedIndex;
                }
                catch
                {
                }
                FormGrid.Children.Remove(MyTabControl);
            }
            //Find and remove any existing Image
            Image MyToolboxImage = FormGrid.Children.OfType<Image>().FirstOrDefault(tc => tc.Name == "MyToolboxImage");
            if (MyToolboxImage != null)
            {
                FormGrid.Children.Remove(MyToolboxImage);
            }
            //Remove path textboxes

            StackPanel MyPath1Textbox = FormGrid.Children.OfType<StackPanel>().FirstOrDefault(tc => tc.Name == "MyPath1Textbox");
            if (MyPath1Textbox != null)
            {
                FormGrid.Children.Remove(MyPath1Textbox);
            }
            StackPanel MyPath2Textbox = FormGrid.Children.OfType<StackPanel>().FirstOrDefault(tc => tc.Name == "MyPath2Textbox");
            if (MyPath2Textbox != null)
            {
                FormGrid.Children.Remove(MyPath2Textbox);
            }

            //Find and remove any existing TextBlock
            TextBlock EditToolboxTextBlock = FormGrid.Children.OfType<TextBlock>().FirstOrDefault(tc => tc.Name == "EditToolboxTextBlock");
            if (EditToolboxTextBlock != null)
            {
                FormGrid.Children.Remove(EditToolboxTextBlock);
            }

            // 29 is the height of the XAML top strip. BottomMargin grows later if a header image
            // or the edit link is added.
            var TopMargin = 29;
            var BottomMargin = 0;

            //Customize mode adds in textboxes to edit paths
            if (CustomizeToggle.IsChecked == true)
            {
                // Customize mode raises the top to 80 to fit the two path rows placed at 29 and
                // 54, each 20 high.
                TopMargin = 80;
                // First path row: label, text box named MyPath1 and a browse button. The save
                // handlers find the row and box again by these names, so they must match.
                var stackPanel = new StackPanel();
                stackPanel.Name = "MyPath1Textbox";
                stackPanel.Orientation = Orientation.Horizontal;
                stackPanel.Background = System.Windows.Media.Brushes.Transparent;
                stackPanel.VerticalAlignment = VerticalAlignment.Top;
                stackPanel.HorizontalAlignment = HorizontalAlignment.Left;
                stackPanel.Margin = new Thickness(5, 29, 0, 0);
                var textBlock = new TextBlock();
                textBlock.Text = "Folder 1: ";
                textBlock.ToolTip = "Main location for storing toolbox settings.  Can be used for shared toolboxes.";
                stackPanel.Children.Add(textBlock);
                var textBox = new TextBox();
                textBox.VerticalAlignment = VerticalAlignment.Top;
                textBox.HorizontalAlignment = HorizontalAlignment.Left;
                textBox.Name = "MyPath1";
                textBox.Height = 20;
                textBox.Width = 250;
                textBox.Margin = new Thickness(5, 0, 0, 0);
                textBox.Text = ToolboxFolderPath1;
                // The path is saved when focus leaves the box, not on every keystroke, so one edit
                // triggers one write and one rebuild.
                textBox.LostFocus += SaveTextbox1PathToIni;
                stackPanel.Children.Add(textBox);

                var Button = new Button();
                Button.Width = 20;
                Button.VerticalAlignment = VerticalAlignment.Top;
                Button.HorizontalAlignment = HorizontalAlignment.Left;
                Button.Margin = new Thickness(5, 0, 0, 0);
                Button.Content = "...";
                Button.ToolTip = "Select folder for storing toolbox settings.";
                Button.Click += Path1Button_Click;
                stackPanel.Children.Add(Button);


                // Added straight to FormGrid with a top margin rather than inside the tab control,
                // so it sits between the search strip and the tabs.
                FormGrid.Children.Add(stackPanel);

                // The second row mirrors the first for folder 2, 25 pixels lower, with its box
                // named MyPath2.
                var stackPanel2 = new StackPanel();
                stackPanel2.Name = "MyPath2Textbox";
                stackPanel2.Orientation = Orientation.Horizontal;
                stackPanel2.Background = System.Windows.Media.Brushes.Transparent;
                stackPanel2.VerticalAlignment = VerticalAlignment.Top;
                stackPanel2.HorizontalAlignment = HorizontalAlignment.Left;
                stackPanel2.Margin = new Thickness(5, 54, 0, 0);
                var textBlock2 = new TextBlock();
                textBlock2.Text = "Folder 2: ";
                textBlock2.ToolTip = "Additional location for storing toolbox settings.  Can be used for personal toolboxes.";
                stackPanel2.Children.Add(textBlock2);
                var textBox2 = new TextBox();
                textBox2.VerticalAlignment = VerticalAlignment.Top;
                textBox2.HorizontalAlignment = HorizontalAlignment.Left;
                textBox2.Name = "MyPath2";
                textBox2.Height = 20;
                textBox2.Width = 250;
                textBox2.Margin = new Thickness(5, 0, 0, 0);
                textBox2.Text = ToolboxFolderPath2;
                textBox2.LostFocus += SaveTextbox2PathToIni;
                stackPanel2.Children.Add(textBox2);

                var Button2 = new Button();
                Button2.Width = 20;
                Button2.VerticalAlignment = VerticalAlignment.Top;
                Button2.HorizontalAlignment = HorizontalAlignment.Left;
                Button2.Margin = new Thickness(5, 0, 0, 0);
                Button2.Content = "...";
                Button2.ToolTip = "Select folder for storing toolbox settings.";
                Button2.Click += Path2Button_Click;
                stackPanel2.Children.Add(Button2);


                FormGrid.Children.Add(stackPanel2);
            }
            else
            {
                TopMargin = 29;
            }


            // SkipFolderRefresh is true when only the view changes, such as clearing search or
            // toggling customize, so the cached tree is reused without mirroring. The constructor,
            // the refresh icon, path edits and edit dialogs pass false and reread every folder.
            if (SkipFolderRefresh == false)
            {
                //Use cached folders to read
                GlobalStandardTabs = GetAllTabsFromAllFolders();
            }

            // Named MyTabControl so the next rebuild or search can find and remove it.
            var GlobalMyTabControl = new TabControl();
            GlobalMyTabControl.Name = "MyTabControl";
            // Tabs appear in the order GetAllTabsFromAllFolders returned them, folder 1 first;
            // year filtering follows the same inclusive rule as in search.
            foreach (TabDefinition MyTabDefinition in GlobalStandardTabs)
            {
                //Filter out unallowed Revit years
                if (!string.IsNullOrEmpty(MyTabDefinition.MinRevitYear))
                {
                    int MinRevitYear = 0;
                    if (int.TryParse(GlobalUIApp.Application.VersionNumber, out MinRevitYear))
                    {
                        int TestValue = 0;
                        if (int.TryParse(MyTabDefinition.MinRevitYear, out TestValue))
                        {
                            if (MinRevitYear < TestValue)
                            {
                                continue;
                            }
                        }
                    }
                }
                if (!string.IsNullOrEmpty(MyTabDefinition.MaxRevitYear))
                {
                    int MaxRevitYear = 0;
                    if (int.TryParse(GlobalUIApp.Application.VersionNumber, out MaxRevitYear))
                    {
                        int TestValue = 0;
                        if (int.TryParse(MyTabDefinition.MaxRevitYear, out TestValue))
                        {
                            if (MaxRevitYear > TestValue)
                            {
                                continue;
                            }
                        }
                    }
                }
                //Create tab item from definition
                var MyTabItem = new TabItem();
                MyTabItem.Header = MyTabDefinition.Label;
                // Tab header and tab body share the tab's background brush, which is transparent
                // when no valid colour is set.
                Brush MyTabBackground = GetBrushFromColorText(MyTabDefinition.BackgroundColor);
                MyTabItem.Background = MyTabBackground;

                //Add panels
                var MyGrid = new Grid();
                MyGrid.Background = MyTabBackground;

                // Panels flow left to right in this wrap panel and wrap to new rows when the tab
                // is narrower than their total width.
                var MyWrapPanel = new WrapPanel();
                MyWrapPanel.Name = "MainWrapPanel";
                MyWrapPanel.Margin = new Thickness(10);


                //Add edit tab
                if (CustomizeToggle.IsChecked == true)
                {
                    var EditTabButtonColor = "#4184EC";
                    var EditTab = new TextBlock { Text = "Edit Tab Settings", Foreground = GetBrushFromColorText(EditTabButtonColor), TextAlignment = TextAlignment.Left, FontWeight = FontWeights.Bold, Margin = new Thickness(0, 0, 15, 10), Cursor = System.Windows.Input.Cursors.Hand };
                    // The Edit Tab Settings link carries the TabDefinition as DataContext;
                    // Customize_AddItem recognises a TextBlock with a TabDefinition and opens that
                    // tab's settings.
                    EditTab.DataContext = MyTabDefinition;
                    EditTab.MouseLeftButtonUp += Customize_AddItem;
                    MyWrapPanel.Children.Add(EditTab);
                }

                // Panels are filtered by year before anything is drawn for them, so a skipped
                // panel leaves no header, edit link or add tile behind.
                foreach (Revit.GARRILOR.PanelDefinition MyPanelDefinition in MyTabDefinition.Panels)
                {
                    //Filter out unallowed Revit years
                    if (!string.IsNullOrEmpty(MyPanelDefinition.MinRevitYear))
                    {
                        int MinRevitYear = 0;
                        if (int.TryParse(GlobalUIApp.Application.VersionNumber, out MinRevitYear))
                        {
                            int TestValue = 0;
                            if (int.TryParse(MyPanelDefinition.MinRevitYear, out TestValue))
                            {
                                if (MinRevitYear < TestValue)
                                {
                                    continue;
                                }
                            }
                        }
                    }
                    if (!string.IsNullOrEmpty(MyPanelDefinition.MaxRevitYear))
                    {
                        int MaxRevitYear = 0;
                        if (int.TryParse(GlobalUIApp.Application.VersionNumber, out MaxRevitYear))
                        {
                            int TestValue = 0;
                            if (int.TryParse(MyPanelDefinition.MaxRevitYear, out TestValue))
                            {
                                if (MaxRevitYear > TestValue)
                                {
                                    continue;
                                }
                            }
                        }
                    }
                    // Each panel is a vertical stack: a header row with its label and, in
                    // customize mode, an Edit link, above a bordered body that holds the buttons.
                    var MyPanel = new StackPanel();
                    MyPanel.Orientation = Orientation.Vertical;
                    MyPanel.Background = System.Windows.Media.Brushes.Transparent;
                    MyPanel.Margin = new Thickness(5);
                    var MyPanel2 = new StackPanel();
                    MyPanel2.Orientation = Orientation.Horizontal;
                    MyPanel2.Background = System.Windows.Media.Brushes.Transparent;
                    MyPanel2.Margin = new Thickness(0);
                    var MyText = new TextBlock()
                    {
                        Text = MyPanelDefinition.Label,
                        FontWeight = FontWeights.Bold,
                        Margin = new Thickness(0, 5, 0, 5)
                    };
                    MyPanel2.Children.Add(MyText);

                    //Add edit tab
                    if (CustomizeToggle.IsChecked == true)
                    {
                        var EditTabButtonColor = "#4184EC";
                        var EditTab = new TextBlock { Text = "Edit", Foreground = GetBrushFromColorText(EditTabButtonColor), Margin = new Thickness(10, 5, 0, 5), Cursor = System.Windows.Input.Cursors.Hand };
                        EditTab.DataContext = MyPanelDefinition;
                        EditTab.MouseLeftButtonUp += Customize_AddItem;
                        MyPanel2.Children.Add(EditTab);
                    }



                    MyPanel.Children.Add(MyPanel2);
                    //Background color
                    var MyPanelBackgroundColor = MyPanelDefinition.BackgroundColor;
                    Brush MyPanelBackground = GetBrushFromColorText(MyPanelBackgroundColor);
                    var MyStackPanel3 = new WrapPanel();
                    // StackVertical makes the buttons run top to bottom and wrap into new columns;
                    // otherwise they run left to right and wrap into rows.
                    if (MyPanelDefinition.StackVertical == true)
                    {
                        MyStackPanel3.Orientation = Orientation.Vertical;
                    }
                    else
                    {
                        MyStackPanel3.Orientation = Orientation.Horizontal;
                    }
                    foreach (Revit.GARRILOR.ButtonDefinition MyButtonDefinition in MyPanelDefinition.Buttons)
                    {
                        Orientation MyButtonOrientation = Orientation.Vertical;
                        VerticalAlignment MyVerticalAlignment = VerticalAlignment.Top;
                        // Same label placement rule as in search: MoveLabelToSide puts the label
                        // beside the icon and centres it vertically.
                        if (MyButtonDefinition.MoveLabelToSide == true)
                        {
                            MyButtonOrientation = Orientation.Horizontal;
                            MyVerticalAlignment = VerticalAlignment.Center;
                        }

                        // Holds the button and, in customize mode, its Edit link underneath; this
                        // whole stack goes inside the rounded Border.
                        var MyStackPanel4 = new StackPanel();
                        MyStackPanel4.Orientation = MyButtonOrientation;
                        MyStackPanel4.VerticalAlignment = MyVerticalAlignment;
                        MyStackPanel4.Background = System.Windows.Media.Brushes.Transparent;
                        MyStackPanel4.Margin = new Thickness(5);
                        //Set background color
                        var MyButtonBackgroundColor = MyButtonDefinition.ButtonBackgroundColor;
                        Brush MyButtonBackground = GetBrushFromColorText(MyButtonBackgroundColor);
                        //Test for Revit Min/Max
                        if (!string.IsNullOrEmpty(MyButtonDefinition.MinRevitYear))
                        {
                            // Buttons outside the host year range are skipped before any image is
                            // loaded.
                            int MinRevitYear = 0;
                            if (int.TryParse(GlobalUIApp.Application.VersionNumber, out MinRevitYear))
                            {
                                int TestValue = 0;
                                if (int.TryParse(MyButtonDefinition.MinRevitYear, out TestValue))
                                {
                                    if (MinRevitYear < TestValue)
                                    {
                                        continue; //Skip this button
                                    }
                                }
                            }
                        }
                        if (!string.IsNullOrEmpty(MyButtonDefinition.MaxRevitYear))
                        {
                            int MaxRevitYear = 0;
                            if (int.TryParse(GlobalUIApp.Application.VersionNumber, out MaxRevitYear))
                            {
                                int TestValue = 0;
                                if (int.TryParse(MyButtonDefinition.MaxRevitYear, out TestValue))
                                {
                                    if (MaxRevitYear > TestValue)
                                    {
                                        continue; //Skip this button
                                    }
                                }
                            }
                        }
                        //Set image height
                        var ImageHeight = 32;
                        var ImageWidth = 32;
                        // Parse-or-default: unparsable sizes become 32 because TryParse leaves 0
                        // in the out value on failure.
                        if (int.TryParse(MyButtonDefinition.ImageHeight, out ImageHeight))
                        {
                        }
                        else
                        {
                            ImageHeight = 32;
                        }
                        if (int.TryParse(MyButtonDefinition.ImageWidth, out ImageWidth))
                        {
                        }
                        else
                        {
                            ImageWidth = 32;
                        }
                        System.Windows.Media.Imaging.BitmapImage MyBitmapImage = new System.Windows.Media.Imaging.BitmapImage();
                        var ButtonPath = MyButtonDefinition.ImagePath;
                        // Same swap from source prefix to cache prefix as in search, so images are
                        // read from the local mirror when one exists.
                        if (ButtonPath.ToLower().Contains(ToolboxFolderPath1.ToLower()) == true && !string.IsNullOrEmpty(ToolboxFolderPath1) && !string.IsNullOrEmpty(GlobalCacheFolder1))
                        {
                            ButtonPath = ButtonPath.ToLower().Replace(ToolboxFolderPath1.ToLower(), GlobalCacheFolder1);
                        }
                        else if (ButtonPath.ToLower().Contains(ToolboxFolderPath2.ToLower()) == true && !string.IsNullOrEmpty(ToolboxFolderPath2) && !string.IsNullOrEmpty(GlobalCacheFolder2))
                        {
                            ButtonPath = ButtonPath.ToLower().Replace(ToolboxFolderPath2.ToLower(), GlobalCacheFolder2);
                        }
                        if (File.Exists(ButtonPath))
                        {
                            try
                            {
                                if (ButtonPath.EndsWith(".ico", StringComparison.OrdinalIgnoreCase))
                                {
                                    using (System.Drawing.Icon MyIcon = new System.Drawing.Icon(ButtonPath))
                                    using (System.Drawing.Bitmap bitmap = MyIcon.ToBitmap())
                                    {
                                        MyBitmapImage = ConvertBitmapToBitmapImage(bitmap);
                                    }
                                }
                                else
                                {
                                    using (var fileStream = new FileStream(ButtonPath, FileMode.Open, FileAccess.Read))
                                    {
                                        MyBitmapImage.BeginInit();
                                        MyBitmapImage.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad;
                                        MyBitmapImage.StreamSource = fileStream;
                                        MyBitmapImage.EndInit();
                                        fileStream.Close();
                                    }
                                }
                            }
                            catch
                            {
                                MyBitmapImage = new System.Windows.Media.Imaging.BitmapImage();
                            }
                        }
                        // Pulldowns draw a transparent combo box under their icon; plain buttons
                        // get a clickable stack whose DataContext names the definition to run.
                        if (MyButtonDefinition.SubButtons != null)
                        {
                            // Outer stack of the pulldown, holding the layered icon grid and the
                            // label.
                            var MyStackPanel5 = new StackPanel();
                            MyStackPanel5.Orientation = MyButtonOrientation;
                            MyStackPanel5.VerticalAlignment = MyVerticalAlignment;
                            MyStackPanel5.Background = System.Windows.Media.Brushes.Transparent;
                            MyStackPanel5.Margin = new Thickness(5);
                            //Stack button over image
                            var MyGrid2 = new Grid();
                            var MyComboBoxImage = new Image();
                            MyComboBoxImage.Source = MyBitmapImage;
                            MyComboBoxImage.Width = ImageWidth;
                            MyComboBoxImage.Height = ImageHeight;
                            MyComboBoxImage.Cursor = System.Windows.Input.Cursors.Hand;
                            //Combobox to look like buttons
                            var MyComboBox = new ComboBox();
                            MyComboBox.Width = ImageWidth;
                            MyComboBox.Height = ImageHeight;
                            MyComboBox.Margin = new Thickness(5);
                            // Zero opacity hides the combo box itself; only its popup list is seen
                            // once it is opened.
                            MyComboBox.Opacity = 0;
                            //Set button items
                            foreach (Revit.GARRILOR.ButtonDefinition CurrentButton in MyButtonDefinition.SubButtons)
                            {
                                MyComboBox.Items.Add(CreateComboBoxItem(CurrentButton));
                            }

                            //Add edit tab
                            if (CustomizeToggle.IsChecked == true)
                            {
                                // In customize mode an extra list entry is added: a throwaway
                                // definition whose Description holds the marker text
                                // CustomizeNewSubButton and whose FolderPath is the pulldown's
                                // folder. CreateComboBoxItem turns that marker into an Add Button
                                // link. A real sub-button whose description is exactly that text
                                // is drawn the same way.
                                Revit.GARRILOR.ButtonDefinition SubButtonDefinition = new Revit.GARRILOR.ButtonDefinition();
                                SubButtonDefinition.Description = "CustomizeNewSubButton";
                                SubButtonDefinition.FolderPath = MyButtonDefinition.FolderPath;
                                MyComboBox.Items.Add(CreateComboBoxItem(SubButtonDefinition));
                            }

                            // The arrow only signals that the button opens a list; the click
                            // itself is handled by the stack around the grid.
                            var DropDownArrow = new System.Windows.Shapes.Path();
                            DropDownArrow.Data = System.Windows.Media.Geometry.Parse("M 0 0 L 10 0 L 5 10 Z");
                            DropDownArrow.Fill = System.Windows.Media.Brushes.Black;
                            DropDownArrow.Width = 10;
                            DropDownArrow.Height = 10;
                            DropDownArrow.HorizontalAlignment = HorizontalAlignment.Right;
                            DropDownArrow.VerticalAlignment = VerticalAlignment.Bottom;
                            DropDownArrow.Opacity = 0.5;
                            DropDownArrow.Margin = new Thickness(0, 0, 0, 0);

                            MyGrid2.Children.Add(MyComboBox);
                            MyGrid2.Children.Add(MyComboBoxImage);
                            MyGrid2.Children.Add(DropDownArrow);

                            //Add button label over image, put into grid so it doesn't move when second label exists
                            var MyButtonLabel = new TextBlock();
                            MyButtonLabel.Text = MyButtonDefinition.Label;
                            MyButtonLabel.TextAlignment = TextAlignment.Center;

                            StackPanel MyVerticalAlignStackPanel = new StackPanel();
                            MyVerticalAlignStackPanel.VerticalAlignment = MyVerticalAlignment;
                            StackPanel MyButtonVerticalAlignStackPanel = MyVerticalAlignStackPanel;

                            MyVerticalAlignStackPanel.Children.Add(MyButtonLabel);
                            // A side label gets a 10 pixel left gap from the icon.
                            if (MyButtonDefinition.MoveLabelToSide == true)
                            {
                                MyVerticalAlignStackPanel.Margin = new Thickness(10, 0, 0, 0);
                            }
                            MyStackPanel5.Children.Add(MyGrid2);
                            MyStackPanel5.Children.Add(MyButtonVerticalAlignStackPanel);
                            //Open combobox next to button when clicked
                            MyStackPanel5.MouseLeftButtonUp += new System.Windows.Input.MouseButtonEventHandler((sender, e) =>
                            {
                                MyComboBox.Visibility = Visibility.Visible;
                                MyComboBox.IsDropDownOpen = true;
                            });
                            MyStackPanel4.Children.Add(MyStackPanel5);

                            //Add edit tab
                            if (CustomizeToggle.IsChecked == true)
                            {
                                // The pulldown's Edit link sits under the icon and label. It
                                // passes the pulldown definition, whose ItemType is set, so the
                                // dialog edits the pulldown rather than creating a sub-button.
                                var EditTabButtonColor = "#4184EC";
                                var EditTab = new TextBlock { Text = "Edit", Foreground = GetBrushFromColorText(EditTabButtonColor), TextAlignment = TextAlignment.Center, Cursor = System.Windows.Input.Cursors.Hand };
                                EditTab.DataContext = MyButtonDefinition;
                                EditTab.MouseLeftButtonUp += Customize_AddItem;
                                MyStackPanel4.Children.Add(EditTab);
                            }
                        }
                        else
                        {
                            //Create button - no subbutton
                            var MyStackPanel5 = new StackPanel();
                            MyStackPanel5.Orientation = MyButtonOrientation;
                            MyStackPanel5.VerticalAlignment = MyVerticalAlignment;
                            MyStackPanel5.Margin = new Thickness(5);
                            MyStackPanel5.Background = System.Windows.Media.Brushes.Transparent;
                            // Tag holds the file name of the cache-swapped image path.
                            MyStackPanel5.Tag = Path.GetFileName(ButtonPath);
                            var MyImage = new Image();
                            MyImage.Source = MyBitmapImage;
                            MyImage.Width = ImageWidth;
                            MyImage.Height = ImageHeight;

                            var MyButtonLabel = new TextBlock();
                            MyButtonLabel.Text = MyButtonDefinition.Label;
                            MyButtonLabel.TextAlignment = TextAlignment.Center;

                            StackPanel MyVerticalAlignStackPanel = new StackPanel();
                            MyVerticalAlignStackPanel.VerticalAlignment = MyVerticalAlignment;
                            StackPanel MyButtonVerticalAlignStackPanel = MyVerticalAlignStackPanel;

                            MyVerticalAlignStackPanel.Children.Add(MyButtonLabel);
                            if (MyButtonDefinition.MoveLabelToSide == true)
                            {
                                MyVerticalAlignStackPanel.Margin = new Thickness(10, 0, 0, 0);
                            }
                            MyStackPanel5.Children.Add(MyImage);
                            MyStackPanel5.Children.Add(MyButtonVerticalAlignStackPanel);
                            // Click handler and DataContext are set on the same stack; the handler
                            // reads the definition back from its sender.
                            MyStackPanel5.MouseLeftButtonUp += ButtonIcon_MouseLeftButtonUp;
                            MyStackPanel5.DataContext = MyButtonDefinition;
                            MyStackPanel4.Children.Add(MyStackPanel5);

                            //Add edit tab
                            if (CustomizeToggle.IsChecked == true)
                            {
                                // Edit link under a plain button, passing the loaded definition
                                // for editing.
                                var EditTabButtonColor = "#4184EC";
                                var EditTab = new TextBlock { Text = "Edit", Foreground = GetBrushFromColorText(EditTabButtonColor), TextAlignment = TextAlignment.Center, Cursor = System.Windows.Input.Cursors.Hand };
                                EditTab.DataContext = MyButtonDefinition;
                                EditTab.MouseLeftButtonUp += Customize_AddItem;
                                MyStackPanel4.Children.Add(EditTab);
                            }
                        }


                        //Add label underneath image
                        var MyCornerRadius = 10;
                        // Corner radius follows the parse-or-default rule: 4 gives 4, empty or
                        // non-numeric text gives 10.
                        if (int.TryParse(MyButtonDefinition.ButtonCornerRadius, out MyCornerRadius))
                        {
                        }
                        else
                        {
                            MyCornerRadius = 10; //Default to 10 if not a valid number
                        }
                        var rect = new Border
                        {
                            Child = MyStackPanel4,
                            BorderBrush = System.Windows.Media.Brushes.Transparent,
                            Background = MyButtonBackground,
                            BorderThickness = new Thickness(1),
                            CornerRadius = new CornerRadius(MyCornerRadius),
                            Cursor = System.Windows.Input.Cursors.Hand
                        };
                        if (!string.IsNullOrEmpty(MyButtonDefinition.Description))
                        {
                            rect.ToolTip = MyButtonDefinition.Description;
                        }
                        // Hover shows a grey outline on the button border and removes it on leave.
                        rect.MouseEnter += ButtonIcon_MouseEnter;
                        rect.MouseLeave += ButtonIcon_MouseLeave;
                        MyStackPanel3.Children.Add(rect);
                    }


                    //Add edit tab
                    if (CustomizeToggle.IsChecked == true)
                    {
                        // The plus tile at the end of each panel carries a new ButtonDefinition
                        // with only FolderPath set to the panel's folder. A StackPanel handles the
                        // click, so Customize_AddItem treats it as a request for a new button in
                        // that folder.
                        Brush Tab6Background = GetBrushFromColorText("White");
                        var MyStackPanel6 = new StackPanel();
                        MyStackPanel6.Orientation = Orientation.Vertical;
                        MyStackPanel6.VerticalAlignment = VerticalAlignment.Center;
                        MyStackPanel6.Margin = new Thickness(15);
                        MyStackPanel6.Background = System.Windows.Media.Brushes.Transparent;

                        var ButtonColor = "#4184EC";
                        var MyButtonText = new TextBlock
                        {
                            Text = "+",
                            FontSize = 48,
                            Margin = new Thickness(0, -10, 0, 0),
                            Foreground = GetBrushFromColorText(ButtonColor),
                            TextAlignment = TextAlignment.Center
                        };
                        var MyButtonVerticalAlignStackPanel2 = new StackPanel();
                        MyButtonVerticalAlignStackPanel2.VerticalAlignment = VerticalAlignment.Center;
                        StackPanel MyButtonVerticalAlignStackPanel = MyButtonVerticalAlignStackPanel2;

                        MyButtonVerticalAlignStackPanel.Children.Add(MyButtonText);
                        MyStackPanel6.Children.Add(MyButtonVerticalAlignStackPanel);
                        MyStackPanel6.Cursor = System.Windows.Input.Cursors.Hand;
                        Revit.GARRILOR.ButtonDefinition SubButtonDefinition = new Revit.GARRILOR.ButtonDefinition();
                        SubButtonDefinition.FolderPath = MyPanelDefinition.FolderPath;
                        MyStackPanel6.DataContext = SubButtonDefinition;
                        MyStackPanel6.MouseLeftButtonUp += Customize_AddItem;

                        // 20 rounds the tile more strongly than the 10 pixel default of real
                        // buttons.
                        var CornerRadius = 20;
                        var MyAddPanel = new Border
                        {
                            Child = MyStackPanel6,
                            BorderBrush = System.Windows.Media.Brushes.Transparent,
                            Background = Tab6Background,
                            Margin = new Thickness(10, 5, 5, 5),
                            BorderThickness = new Thickness(1),
                            CornerRadius = new CornerRadius(CornerRadius),
                            Cursor = System.Windows.Input.Cursors.Hand
                        };
                        // The shadow colour has the same red, green and blue values as the #7DACF0
                        // border set just after, giving a light blue glow.
                        MyAddPanel.Effect = new System.Windows.Media.Effects.DropShadowEffect
                        {
                            Color = System.Windows.Media.Color.FromArgb(255, 125, 172, 240),
                            BlurRadius = 10,
                            ShadowDepth = 5,
                            Opacity = 0.5
                        };
                        ButtonColor = "#7DACF0";
                        MyAddPanel.BorderBrush = GetBrushFromColorText(ButtonColor);

                        // Hover darkens the tile border and widens the glow; leaving restores the
                        // starting look.
                        MyAddPanel.MouseEnter += ButtonAdd_MouseEnter;
                        MyAddPanel.MouseLeave += ButtonAdd_MouseLeave;

                        MyStackPanel3.Children.Add(MyAddPanel);
                    }

                    //Add label underneath image
                    var MyPanelCornerRadius = 10;
                    if (int.TryParse(MyPanelDefinition.PanelCornerRadius, out MyPanelCornerRadius))
                    {
                    }
                    else
                    {
                        MyPanelCornerRadius = 10; //Default to 10 if not a valid number
                    }
                    // A panel with no buttons would shrink to its border, so a 75 by 75 minimum
                    // keeps it visible. The count is taken on the unfiltered list, before year
                    // filtering.
                    if (MyPanelDefinition.Buttons.Count == 0)
                    {
                        //Set minimum size if no buttons are present
                        MyStackPanel3.MinWidth = 75;
                        MyStackPanel3.MinHeight = 75;
                    }
                    // Border brush and fill both use the panel colour, so the outline blends into
                    // the panel and the drop shadow gives the card its edge.
                    var MainPanelBorder = new Border
                    {
                        Child = MyStackPanel3,
                        BorderBrush = MyPanelBackground,
                        BorderThickness = new Thickness(1),
                        CornerRadius = new CornerRadius(MyPanelCornerRadius),
                        Background = MyPanelBackground,
                        Margin = new Thickness(0, 0, 0, 5)
                    };
                    MainPanelBorder.Effect = new System.Windows.Media.Effects.DropShadowEffect
                    {
                        Color = System.Windows.Media.Colors.Black,
                        BlurRadius = 10,
                        ShadowDepth = 5,
                        Opacity = 0.5
                    };

                    MyPanel.Children.Add(MainPanelBorder);
                    MyWrapPanel.Children.Add(MyPanel);
                }


                //Add edit tab
                if (CustomizeToggle.IsChecked == true)
                {
                    //Button to add new panel
                    var ButtonColor = "#4184EC";
                    // The Add Panel entry is one StackPanel holding both the caption and the plus
                    // card, with a new PanelDefinition whose FolderPath is the tab's folder. A
                    // click anywhere on it reaches Customize_AddItem as a StackPanel with a
                    // PanelDefinition, which means a new panel.
                    var MyPanel = new StackPanel();
                    MyPanel.Orientation = Orientation.Vertical;
                    MyPanel.Background = System.Windows.Media.Brushes.Transparent;
                    MyPanel.Margin = new Thickness(5);
                    var MyText = new TextBlock()
                    {
                        Text = "Add Panel",
                        Foreground = GetBrushFromColorText(ButtonColor),
                        FontWeight = FontWeights.Bold,
                        Margin = new Thickness(0, 5, 0, 5)
                    };
                    MyPanel.Children.Add(MyText);
                    MyPanel.Cursor = System.Windows.Input.Cursors.Hand;
                    Revit.GARRILOR.PanelDefinition PanelDefinition = new Revit.GARRILOR.PanelDefinition();
                    PanelDefinition.FolderPath = MyTabDefinition.FolderPath;
                    MyPanel.DataContext = PanelDefinition;
                    MyPanel.MouseLeftButtonUp += Customize_AddItem;

                    var MyStackPanel6 = new StackPanel();
                    MyStackPanel6.Orientation = Orientation.Vertical;
                    MyStackPanel6.VerticalAlignment = VerticalAlignment.Center;
                    // A wider 25 pixel margin makes the add card about the size of a small panel.
                    MyStackPanel6.Margin = new Thickness(25);
                    var MyButtonText = new TextBlock
                    {
                        Text = "+",
                        FontSize = 48,
                        Margin = new Thickness(0, -10, 0, 0),
                        Foreground = GetBrushFromColorText(ButtonColor),
                        TextAlignment = TextAlignment.Center
                    };
                    MyStackPanel6.Children.Add(MyButtonText);

                    //Add label underneath image
                    ButtonColor = "#7DACF0";
                    var MyAddPanel = new Border
                    {
                        Child = MyStackPanel6,
                        BorderBrush = GetBrushFromColorText(ButtonColor),
                        BorderThickness = new Thickness(1),
                        CornerRadius = new CornerRadius(10),
                        Background = GetBrushFromColorText("White"),
                        Margin = new Thickness(0, 0, 0, 5)
                    };
                    MyAddPanel.Effect = new System.Windows.Media.Effects.DropShadowEffect
                    {
                        Color = System.Windows.Media.Color.FromArgb(255, 125, 172, 240),
                        BlurRadius = 10,
                        ShadowDepth = 5,
                        Opacity = 0.5
                    };
                    MyAddPanel.MouseEnter += ButtonAdd_MouseEnter;
                    MyAddPanel.MouseLeave += ButtonAdd_MouseLeave;

                    MyPanel.Children.Add(MyAddPanel);
                    MyWrapPanel.Children.Add(MyPanel);
                }

                // Panels, then the add entry, then the wrap panel go into the grid that becomes
                // the tab's content.
                MyGrid.Children.Add(MyWrapPanel);
                MyTabItem.Content = MyGrid;


                GlobalMyTabControl.Items.Add(MyTabItem);
            }

            //Add edit tab
            if (CustomizeToggle.IsChecked == true)
            {
                // The + Add Tab tab carries an empty TabDefinition. It uses PreviewMouseDown, so
                // the handler runs as soon as the tab is pressed; Customize_AddItem treats a
                // TabItem sender as a new-tab request.
                var ButtonColor = "#4184EC";
                var MyTabItem5 = new TabItem();
                MyTabItem5.Header = "+ Add Tab";
                MyTabItem5.Foreground = GetBrushFromColorText(ButtonColor);
                MyTabItem5.BorderBrush = GetBrushFromColorText(ButtonColor);
                MyTabItem5.FontWeight = FontWeights.Bold;
                // A white background sets the add tab apart from tabs with their own colours.
                Brush Tab6Background = GetBrushFromColorText("White");
                MyTabItem5.Background = Tab6Background;
                MyTabItem5.DataContext = new Revit.GARRILOR.TabDefinition();
                MyTabItem5.PreviewMouseDown += Customize_AddItem;
                var MyGrid2 = new Grid();
                MyTabItem5.Content = MyGrid2;

                GlobalMyTabControl.Items.Add(MyTabItem5);
            }



            //Set background
            var ToolboxDefinition = GetToolboxDefinitionFromFolder(GlobalCacheFolder1);
            // Toolbox-wide settings come only from folder 1's cache, or from its source when
            // mirroring failed; folder 2 never supplies them. A missing folder or missing toolbox
            // settings give the defaults. A set colour is used even when it cannot be parsed,
            // which gives a transparent page; no colour gives white.
            if (ToolboxDefinition.BackgroundColor != "" && ToolboxDefinition.BackgroundColor != null)
            {
                var SpecificBackground = GetBrushFromColorText(ToolboxDefinition.BackgroundColor);
                if (SpecificBackground != null)
                {
                    MainToolboxPage.Background = SpecificBackground;
                }
            }
            else
            {
                MainToolboxPage.Background = GetBrushFromColorText("White");
            }
            //Add header image
            var MyImageHeight = 32;
            var MyImageWidth = 32;
            // Header image size uses the same parse-or-default rule, defaulting to 32 by 32.
            if (int.TryParse(ToolboxDefinition.ImageHeight, out MyImageHeight))
            {
            }
            else
            {
                MyImageHeight = 32;
            }
            if (int.TryParse(ToolboxDefinition.ImageWidth, out MyImageWidth))
            {
            }
            else
            {
                MyImageWidth = 32;
            }
            System.Windows.Media.Imaging.BitmapImage MyBitmapImage2 = new System.Windows.Media.Imaging.BitmapImage();
            // The path was made absolute by GetToolboxDefinitionFromFolder, and bare file names
            // already point into the folder it read, so no prefix swap is done here.
            if (File.Exists(ToolboxDefinition.ImagePath))
            {
                try
                {
                    // Icons and other formats are loaded exactly as for buttons, with the same
                    // empty-image fallback.
                    if (ToolboxDefinition.ImagePath.EndsWith(".ico", StringComparison.OrdinalIgnoreCase))
                    {
                        using (System.Drawing.Icon MyIcon = new System.Drawing.Icon(ToolboxDefinition.ImagePath))
                        using (System.Drawing.Bitmap bitmap = MyIcon.ToBitmap())
                        {
                            MyBitmapImage2 = ConvertBitmapToBitmapImage(bitmap);
                        }
                    }
                    else
                    {
                        using (var fileStream = new FileStream(ToolboxDefinition.ImagePath, FileMode.Open, FileAccess.Read))
                        {
                            MyBitmapImage2.BeginInit();
                            MyBitmapImage2.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad;
                            MyBitmapImage2.StreamSource = fileStream;
                            MyBitmapImage2.EndInit();
                            fileStream.Close();
                        }
                    }
                }
                catch
                {
                    MyBitmapImage2 = new System.Windows.Media.Imaging.BitmapImage();
                }
                // The image is placed straight into FormGrid at the bottom, outside the tab
                // control, and only when its file exists.
                var MyImage = new Image();
                MyImage.Source = MyBitmapImage2;
                MyImage.Width = MyImageWidth;
                MyImage.Height = MyImageHeight;
                MyImage.VerticalAlignment = VerticalAlignment.Bottom;
                MyImage.Margin = new Thickness(5, 0, 5, 5);
                // Only the text right, in any casing, aligns the image right; anything else,
                // including no value, aligns it left.
                if (ToolboxDefinition.ImageHorizontalAlignment?.ToLower() == "right")
                {
                    MyImage.HorizontalAlignment = HorizontalAlignment.Right;
                }
                else
                {
                    MyImage.HorizontalAlignment = HorizontalAlignment.Left;
                }
                // Named MyToolboxImage so the next rebuild or search can remove it.
                MyImage.Name = "MyToolboxImage";
                FormGrid.Children.Add(MyImage);
                // Reserves space under the tab control equal to the image height plus 10, so 32
                // gives 42.
                BottomMargin = MyImageHeight + 10;
            }

            //Add edit tab
            if (CustomizeToggle.IsChecked == true)
            {
                var EditTabButtonColor = "#4184EC";
                // The link is offset from the image side by the image width plus 20, so a 32 pixel
                // image gives 52. With right alignment the offset moves to the right margin and
                // the text aligns right. The offset applies even when no header image was drawn.
                var EditToolbox = new TextBlock { Text = "Edit Toolbox Image and Settings", Foreground = GetBrushFromColorText(EditTabButtonColor), TextAlignment = TextAlignment.Left, FontWeight = FontWeights.Bold, Margin = new Thickness(MyImageWidth + 20, 0, 0, 10), VerticalAlignment = VerticalAlignment.Bottom, Cursor = System.Windows.Input.Cursors.Hand };
                if (ToolboxDefinition.ImageHorizontalAlignment?.ToLower() == "right")
                {
                    EditToolbox.HorizontalAlignment = HorizontalAlignment.Right;
                    EditToolbox.TextAlignment = TextAlignment.Right;
                    EditToolbox.Margin = new Thickness(0, 0, MyImageWidth + 20, 10);
                }
                // Passing the ToolboxDefinition makes Customize_AddItem open the toolbox settings
                // for folder 1.
                EditToolbox.DataContext = ToolboxDefinition;
                EditToolbox.MouseLeftButtonUp += Customize_AddItem;
                // Named EditToolboxTextBlock so the next rebuild or search can remove it.
                EditToolbox.Name = "EditToolboxTextBlock";
                FormGrid.Children.Add(EditToolbox);
                // Without a header image the link still needs room, so 30 pixels are reserved
                // below the tabs.
                if (BottomMargin == 0) { BottomMargin = 30; }
            }

            //Build out controls
            GlobalMyTabControl.Margin = new Thickness(0, TopMargin, 0, BottomMargin);
            // The tab control fills FormGrid between the top margin and the reserved bottom area.
            FormGrid.Children.Add(GlobalMyTabControl);
            // Restores the earlier selection; the try keeps the rebuild from failing when that
            // index cannot be applied to the new set of tabs.
            try
            {
                //Set tab to previous
                GlobalMyTabControl.SelectedIndex = MyPreviousTab;
            }
            catch
            {
            }
        }

        /// <summary>
        /// Runs when the first path box loses focus. Nothing happens unless the text differs
        /// exactly from the current path, whitespace included. A change is converted to placeholder
        /// form and written to the ini, then a full rebuild reads the value back and mirrors the
        /// new folder.
        /// </summary>
        private void SaveTextbox1PathToIni(object sender, RoutedEventArgs e)
        {
            //Find the path textbox
            StackPanel MyPath1Textbox = FormGrid.Children.OfType<StackPanel>().FirstOrDefault(tc => tc.Name == "MyPath1Textbox");
            if (MyPath1Textbox != null)
            {
                var MyTextBox = MyPath1Textbox.Children.OfType<TextBox>().FirstOrDefault(tc => tc.Name == "MyPath1");
                if (MyTextBox != null)
                {
                    if (ToolboxFolderPath1 != MyTextBox.Text)
                    {
                        ToolboxFolderPath1 = MyTextBox.Text;
                        //Add items to ini
                        string MyFile = MyDocsPath + "\\RFTools Files\\RFSettings.ini";
                        // The value is stored in placeholder form; CreateToolboxItems expands it
                        // again when it reads the key.
                        string NewPath = FileRoutines.ConvertPathToSystemVariables(ToolboxFolderPath1);
                        FileRoutines.WriteorCreateValueAndIni(MyFile, "RFCustomToolboxPath1", NewPath);
                        CreateToolboxItems();
                    }
                }
            }
        }

        /// <summary>
        /// Second-folder twin of SaveTextbox1PathToIni, writing the RFCustomToolboxPath2 key.
        /// </summary>
        private void SaveTextbox2PathToIni(object sender, RoutedEventArgs e)
        {
            //Find the path textbox
            StackPanel MyPath2Textbox = FormGrid.Children.OfType<StackPanel>().FirstOrDefault(tc => tc.Name == "MyPath2Textbox");
            if (MyPath2Textbox != null)
            {
                var MyTextBox = MyPath2Textbox.Children.OfType<TextBox>().FirstOrDefault(tc => tc.Name == "MyPath2");
                if (MyTextBox != null)
                {
                    if (ToolboxFolderPath2 != MyTextBox.Text)
                    {
                        ToolboxFolderPath2 = MyTextBox.Text;
                        //Add items to ini
                        string MyFile = MyDocsPath + "\\RFTools Files\\RFSettings.ini";
                        string NewPath = FileRoutines.ConvertPathToSystemVariables(ToolboxFolderPath2);
                        FileRoutines.WriteorCreateValueAndIni(MyFile, "RFCustomToolboxPath2", NewPath);
                        CreateToolboxItems();
                    }
                }
            }
        }

        /// <summary>
        /// Opens a Windows Forms folder picker. On OK the path is put into the box, saved to the
        /// ini in placeholder form and the page is rebuilt. Cancelling changes nothing, and the
        /// save happens only while the customize row with its box is present.
        /// </summary>
        private void Path1Button_Click(object sender, RoutedEventArgs e)
        {
            using (var dialog = new System.Windows.Forms.FolderBrowserDialog())
            {
                dialog.Description = "Select a folder";
                // Lets the user create a new folder from inside the picker.
                dialog.ShowNewFolderButton = true;

                System.Windows.Forms.DialogResult result = dialog.ShowDialog();

                if (result == System.Windows.Forms.DialogResult.OK)
                {
                    ToolboxFolderPath1 = dialog.SelectedPath;
                    //Find the path textbox
                    StackPanel MyPath1Textbox = FormGrid.Children.OfType<StackPanel>().FirstOrDefault(tc => tc.Name == "MyPath1Textbox");
                    if (MyPath1Textbox != null)
                    {
                        var MyTextBox = MyPath1Textbox.Children.OfType<TextBox>().FirstOrDefault(tc => tc.Name == "MyPath1");
                        if (MyTextBox != null)
                        {
                            MyTextBox.Text = ToolboxFolderPath1;
                            //Add items to ini
                            string MyFile = MyDocsPath + "\\RFTools Files\\RFSettings.ini";
                            string NewPath = FileRoutines.ConvertPathToSystemVariables(ToolboxFolderPath1);
                            FileRoutines.WriteorCreateValueAndIni(MyFile, "RFCustomToolboxPath1", NewPath);
                            CreateToolboxItems();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Folder picker for the second path, following the same steps as Path1Button_Click.
        /// </summary>
        private void Path2Button_Click(object sender, RoutedEventArgs e)
        {
            using (var dialog = new System.Windows.Forms.FolderBrowserDialog())
            {
                dialog.Description = "Select a folder";
                dialog.ShowNewFolderButton = true;

                System.Windows.Forms.DialogResult result = dialog.ShowDialog();

                if (result == System.Windows.Forms.DialogResult.OK)
                {
                    ToolboxFolderPath2 = dialog.SelectedPath;
                    //Find the path textbox
                    StackPanel MyPath2Textbox = FormGrid.Children.OfType<StackPanel>().FirstOrDefault(tc => tc.Name == "MyPath2Textbox");
                    if (MyPath2Textbox != null)
                    {
                        var MyTextBox = MyPath2Textbox.Children.OfType<TextBox>().FirstOrDefault(tc => tc.Name == "MyPath2");
                        if (MyTextBox != null)
                        {
                            MyTextBox.Text = ToolboxFolderPath2;
                            //Add items to ini
                            string MyFile = MyDocsPath + "\\RFTools Files\\RFSettings.ini";
                            string NewPath = FileRoutines.ConvertPathToSystemVariables(ToolboxFolderPath2);
                            FileRoutines.WriteorCreateValueAndIni(MyFile, "RFCustomToolboxPath2", NewPath);
                            CreateToolboxItems();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Reads the toolbox-wide settings from the first file in the folder whose full lowercased
        /// path contains settings.txt. The loop stops at that file whatever it holds, so if its
        /// ItemType is not toolbox the returned definition is left empty. A missing folder also
        /// returns an empty definition.
        /// </summary>
        private Revit.GARRILOR.ToolboxDefinition GetToolboxDefinitionFromFolder(string folder)
        {
            var FolderDefinition = new Revit.GARRILOR.ToolboxDefinition();
            if (!Directory.Exists(folder))
            {
                return FolderDefinition;
            }
            foreach (string file in Directory.EnumerateFiles(folder))
            {
                // The whole path is tested, so names such as oldsettings.txt also count.
                if (file.ToLower().Contains("settings.txt"))
                {
                    //Read settings file
                    string FolderType = FileRoutines.GetValueFromUpdateIni("ItemType", file);
                    // The comparison ignores case, and a missing ItemType simply fails it through
                    // the null-conditional.
                    if (FolderType?.ToLower() == "toolbox")
                    {
                        //Get info
                        FolderDefinition.ItemType = FileRoutines.GetValueFromUpdateIni("ItemType", file);
                        FolderDefinition.ImagePath = FileRoutines.GetValueFromUpdateIni("ImagePath", file);
                        if (!string.IsNullOrEmpty(FolderDefinition.ImagePath))
                        {
                            // A bare file name is taken as relative to this folder: logo.png in
                            // the folder 1 cache becomes that cache path plus \logo.png. Values
                            // holding a slash or backslash are kept and only have placeholders
                            // expanded.
                            if (!FolderDefinition.ImagePath.Contains("/") && !FolderDefinition.ImagePath.Contains("\\"))
                            {
                                FolderDefinition.ImagePath = folder + "\\" + FolderDefinition.ImagePath;
                            }
                        }
                        FolderDefinition.ImagePath = FileRoutines.ConvertPathFromSystemVariables(FolderDefinition.ImagePath);
                        FolderDefinition.ImageWidth = FileRoutines.GetValueFromUpdateIni("ImageWidth", file);
                        FolderDefinition.ImageHeight = FileRoutines.GetValueFromUpdateIni("ImageHeight", file);
                        FolderDefinition.ImageHorizontalAlignment = FileRoutines.GetValueFromUpdateIni("ImageHorizontalAlignment", file);
                        FolderDefinition.BackgroundColor = FileRoutines.GetValueFromUpdateIni("BackgroundColor", file);
                    }
                    // Only the first matching file is ever read.
                    break;
                }
            }
            return FolderDefinition;
        }

        /// <summary>
        /// For each configured folder that exists, points the cache path at
        /// C:\Autodesk\RFCustomToolboxCache plus Folder 1 or Folder 2, records the folder tree,
        /// mirrors it and parses the tabs from the mirror. Folder 1's tabs come before folder 2's.
        /// If recording or mirroring throws, the tree is parsed straight from the source; folder 1
        /// falls back silently, while folder 2 also shows the error in a TaskDialog.
        /// </summary>
        private List<TabDefinition> GetAllTabsFromAllFolders()
        {
            var ReturnTabDefinitions = new List<TabDefinition>();
            //Create cached folders
            string MyFolder = "C:\\Autodesk";

            // Trimmed so stray spaces from the ini do not make an existing folder look missing.
            var MyFolder1 = ToolboxFolderPath1.Trim();
            if (Directory.Exists(MyFolder1))
            {
                // The cache location is fixed per slot, so switching folder 1 to another source
                // reuses the same cache, and mirroring deletes whatever the new source lacks.
                GlobalCacheFolder1 = Path.Combine(MyFolder, "RFCustomToolboxCache", "Folder 1");
                try
                {
                    // The lookup is cleared and seeded with the root pair before walking. Only
                    // this tree's folders are mirrored, and any cache subfolder not in it is
                    // removed.
                    SourceToDestinationFolderLookup.Clear();
                    SourceToDestinationFolderLookup.TryAdd(MyFolder1, GlobalCacheFolder1);
                    CustomEnumerateDirectories(MyFolder1, GlobalCacheFolder1);
                    ParallelMirrorFolders();
                }
                catch (Exception)
                {
                    //Revert to original folder if not network mapped
                    GlobalCacheFolder1 = MyFolder1;
                }
                // Parsing reads from the cache folder and uses the source folder to rewrite
                // FolderPath values back to the original location.
                List<TabDefinition> ToolboxTabs = GetTabsFromFolder(GlobalCacheFolder1, MyFolder1);
                ReturnTabDefinitions.AddRange(ToolboxTabs);
            }
            var MyFolder2 = ToolboxFolderPath2.Trim();
            if (Directory.Exists(MyFolder2))
            {
                GlobalCacheFolder2 = Path.Combine(MyFolder, "RFCustomToolboxCache", "Folder 2");
                try
                {
                    SourceToDestinationFolderLookup.Clear();
                    SourceToDestinationFolderLookup.TryAdd(MyFolder2, GlobalCacheFolder2);
                    CustomEnumerateDirectories(MyFolder2, GlobalCacheFolder2);
                    ParallelMirrorFolders();
                }
                catch (Exception e)
                {
                    //Revert to original folder if not network mapped
                    GlobalCacheFolder2 = MyFolder2;
                    // Only the second folder reports its failure to the user.
                    TaskDialog.Show("Error in Reading RF Custom Toolbox", e.ToString());
                }
                List<TabDefinition> ToolboxTabs2 = GetTabsFromFolder(GlobalCacheFolder2, MyFolder2);
                ReturnTabDefinitions.AddRange(ToolboxTabs2);
            }
            return ReturnTabDefinitions;
        }

        /// <summary>
        /// Records a source-to-cache pair for every subfolder at any depth below sourceDir; it
        /// creates no folders itself. Each level is walked with Parallel.ForEach, recursing into
        /// each child, so S:\Tools\Tab1\Panel1 maps to the cache root plus \Tab1\Panel1. Any
        /// exception at a level, access errors included, is swallowed, so an unreadable folder
        /// contributes no pairs below it.
        /// </summary>
        public void CustomEnumerateDirectories(string sourceDir, string destDir)
        {
            try
            {
                // ToList fixes the child list before the parallel loop starts.
                List<string> subDirs = Directory.EnumerateDirectories(sourceDir).ToList();

                Parallel.ForEach(subDirs, sourceSubDir =>
                {
                    string dirName = Path.GetFileName(sourceSubDir);
                    var currentDestDir = Path.Combine(destDir, dirName);

                    // Add mapping to dictionary
                    SourceToDestinationFolderLookup.TryAdd(sourceSubDir, currentDestDir);

                    // Enumerate subdirectories of the current subdirectory in parallel
                    CustomEnumerateDirectories(sourceSubDir, currentDestDir);
                });
            }
            catch (UnauthorizedAccessException)
            {
                // Handle access issues
            }
            catch (Exception)
            {
                // Other exceptions
            }
        }

        /// <summary>
        /// Mirrors every recorded pair in parallel. It creates the cache folder, copies files that
        /// are missing or whose last-write time differs, deletes cache files without a source
        /// counterpart and deletes cache subfolders that are not a value in the lookup. Each pair
        /// has its own try, so a locked file stops only that folder's mirroring. The lookup is not
        /// written during this loop.
        /// </summary>
        private void ParallelMirrorFolders()
        {
            // Process the mirroring in parallel
            Parallel.ForEach(SourceToDestinationFolderLookup, (kvp) =>
            {
                try
                {
                    var sourceDir = kvp.Key;
                    var destDir = kvp.Value;

                    // Create the destination directory if it doesn't exist
                    if (!Directory.Exists(destDir))
                    {
                        // CreateDirectory also builds missing parents, so pairs processed out of
                        // order in parallel still get their folders.
                        Directory.CreateDirectory(destDir);
                    }

                    // Mirror files
                    var sourceFiles = Directory.GetFiles(sourceDir);
                    foreach (var sourceFile in sourceFiles)
                    {
                        var fileName = Path.GetFileName(sourceFile);
                        var destFile = Path.Combine(destDir, fileName);

                        // File.Copy on Windows keeps the source's last-write time, so an unchanged
                        // file compares equal on the next run and is not copied again. Any
                        // difference, older or newer, triggers an overwrite.
                        if (!File.Exists(destFile) || File.GetLastWriteTime(sourceFile) != File.GetLastWriteTime(destFile))
                        {
                            // Overwrite is allowed because a changed file already exists in the
                            // cache.
                            File.Copy(sourceFile, destFile, true);
                        }
                    }

                    // Remove files not in source
                    var mirroredFiles = Directory.GetFiles(destDir);
                    // Cache files whose name no longer exists in the source folder are deleted, so
                    // removals on the source reach the cache.
                    foreach (var mirroredFile in mirroredFiles)
                    {
                        var fileName = Path.GetFileName(mirroredFile);
                        var srcFile = Path.Combine(sourceDir, fileName);

                        if (!File.Exists(srcFile))
                        {
                            File.Delete(mirroredFile);
                        }
                    }

                    // Remove directories not in the lookup
                    var mirroredDirs = Directory.GetDirectories(destDir);
                    // A cache subfolder survives only if its path, compared ignoring case, is a
                    // value in the lookup. A source folder that could not be enumerated therefore
                    // also loses its cache copy.
                    foreach (var mirroredDir in mirroredDirs)
                    {
                        bool dirFound = false;
                        foreach (var item in SourceToDestinationFolderLookup)
                        {
                            if (item.Value.ToLower() == mirroredDir.ToLower())
                            {
                                dirFound = true;
                                break;
                            }
                        }
                        if (!dirFound)
                        {
                            // The recursive delete removes the stale folder with everything inside
                            // it.
                            Directory.Delete(mirroredDir, true);
                        }
                    }
                }
                catch (Exception ex)
                {
                    string x = ex.ToString();
                }
            }
            );
        }

        /// <summary>
        /// Parses up to four folder levels below the cache root: tabs, their panels, their buttons
        /// and, inside pulldowns, sub-buttons. At each level only direct subfolders are examined,
        /// and a folder counts only through a file whose lowercased path contains settings.txt with
        /// the right ItemType. Folders are taken in the order the file system lists them. Every
        /// FolderPath is rewritten from the cache prefix to the source prefix, so edit dialogs work
        /// on the original files.
        /// </summary>
        private List<TabDefinition> GetTabsFromFolder(string CacheFolder, string OriginalFolder)
        {
            var ReturnTabDefinitions = new List<TabDefinition>();
            // An empty or missing cache folder gives an empty list rather than an exception.
            if (string.IsNullOrEmpty(CacheFolder)) { return ReturnTabDefinitions; }
            if (!Directory.Exists(CacheFolder)) { return ReturnTabDefinitions; }

            //Go through all tab folders and pull back settings
            List<string> folderPaths = Directory.EnumerateDirectories(CacheFolder, "*", SearchOption.TopDirectoryOnly).ToList();
            foreach (var folderPath in folderPaths)
            {
                // Every file of a tab folder is checked; images and other files are passed over by
                // the name test.
                foreach (string file in Directory.EnumerateFiles(folderPath))
                {
                    if (file.ToLower().Contains("settings.txt"))
                    {
                        //Read settings file
                        var FolderItem = FileRoutines.GetToolboxEditItemFromIni<ToolboxEditItem>(file);
                        // A settings file of another type does not end the search; later matching
                        // files in the same folder are still tried.
                        if (FolderItem.ItemType?.ToLower() == "tab")
                        {
                            var TabDefinition = new TabDefinition();
                            //Get info
                            TabDefinition.ItemType = FolderItem.ItemType;
                            TabDefinition.Label = FolderItem.Label;
                            TabDefinition.BackgroundColor = FolderItem.BackgroundColor;
                            TabDefinition.MinRevitYear = FolderItem.MinRevitYear;
                            TabDefinition.MaxRevitYear = FolderItem.MaxRevitYear;
                            // Replace is case-sensitive and replaces every occurrence. When
                            // mirroring failed, cache and source are the same path and nothing
                            // changes.
                            TabDefinition.FolderPath = folderPath.Replace(CacheFolder, OriginalFolder);
                            var MyPanelDefinitions = new List<Revit.GARRILOR.PanelDefinition>();
                            //Get panels
                            List<string> folderPaths3 = Directory.EnumerateDirectories(folderPath, "*", SearchOption.TopDirectoryOnly).ToList();
                            // Panel folders are read one level below the tab, with the same name
                            // and ItemType test.
                            foreach (var folderPath3 in folderPaths3)
                            {
                                foreach (string file3 in Directory.EnumerateFiles(folderPath3))
                                {
                                    if (file3.ToLower().Contains("settings.txt"))
                                    {
                                        //Read settings file
                                        var FolderItem2 = FileRoutines.GetToolboxEditItemFromIni<ToolboxEditItem>(file3);
                                        if (FolderItem2.ItemType?.ToLower() == "panel")
                                        {
                                            var PanelItem = new Revit.GARRILOR.PanelDefinition();
                                            //Get info
                                            PanelItem.ItemType = FolderItem2.ItemType;
                                            PanelItem.Label = FolderItem2.Label;
                                            PanelItem.BackgroundColor = FolderItem2.BackgroundColor;
                                            PanelItem.PanelCornerRadius = FolderItem2.PanelCornerRadius;
                                            PanelItem.MinRevitYear = FolderItem2.MinRevitYear;
                                            PanelItem.MaxRevitYear = FolderItem2.MaxRevitYear;
                                            PanelItem.FolderPath = folderPath3.Replace(CacheFolder, OriginalFolder);
                                            PanelItem.StackVertical = FolderItem2.StackVertical;
                                            var MyButtonDefinitions = new List<Revit.GARRILOR.ButtonDefinition>();
                                            //Get Buttons
                                            List<string> folderPaths4 = Directory.EnumerateDirectories(folderPath3, "*", SearchOption.TopDirectoryOnly).ToList();
                                            foreach (var folderPath4 in folderPaths4)
                                            {
                                                foreach (string file4 in Directory.EnumerateFiles(folderPath4))
                                                {
                                                    // Only the first settings file of a button folder is
                                                    // read: a button or pulldown is built and the loop
                                                    // ends, and any other type also ends it.
                                                    if (file4.ToLower().Contains("settings.txt"))
                                                    {
                                                        //Read settings file
                                                        var FolderItem3 = FileRoutines.GetToolboxEditItemFromIni<ToolboxEditItem>(file4);
                                                        if (FolderItem3.ItemType?.ToLower() == "button")
                                                        {
                                                            var ButtonItem = new Revit.GARRILOR.ButtonDefinition();
                                                            //Get info
                                                            ButtonItem.ItemType = FolderItem3.ItemType;
                                                            ButtonItem.Label = FolderItem3.Label;
                                                            ButtonItem.MoveLabelToSide = FolderItem3.MoveLabelToSide;
                                                            ButtonItem.Description = FolderItem3.Description;
                                                            ButtonItem.ImagePath = FolderItem3.ImagePath;
                                                            if (!string.IsNullOrEmpty(ButtonItem.ImagePath))
                                                            {
                                                                // A bare image name is made absolute against the
                                                                // source button folder, not the cache; the renderers
                                                                // swap that prefix for the cache later. icon.png in
                                                                // Tab\Panel\Btn becomes the source root plus
                                                                // \Tab\Panel\Btn\icon.png.
                                                                if (!ButtonItem.ImagePath.Contains("/") && !ButtonItem.ImagePath.Contains("\\"))
                                                                {
                                                                    ButtonItem.ImagePath = folderPath4.Replace(CacheFolder, OriginalFolder) + "\\" + ButtonItem.ImagePath;
                                                                }
                                                            }
                                                            ButtonItem.ImagePath = FileRoutines.ConvertPathFromSystemVariables(ButtonItem.ImagePath);
                                                            ButtonItem.ImageWidth = FolderItem3.ImageWidth;
                                                            ButtonItem.ImageHeight = FolderItem3.ImageHeight;
                                                            ButtonItem.ButtonBackgroundColor = FolderItem3.ButtonBackgroundColor;
                                                            ButtonItem.ButtonCornerRadius = FolderItem3.ButtonCornerRadius;
                                                            ButtonItem.MinRevitYear = FolderItem3.MinRevitYear;
                                                            ButtonItem.MaxRevitYear = FolderItem3.MaxRevitYear;
                                                            ButtonItem.EventType = FolderItem3.EventType;
                                                            ButtonItem.Path = FolderItem3.Path;
                                                            ButtonItem.FolderPath = folderPath4.Replace(CacheFolder, OriginalFolder);
                                                            // Only loadfamilytype, runcscode and executedll, in
                                                            // any casing, have Path treated as a file beside the
                                                            // settings, so a bare name there is made absolute;
                                                            // other event types keep Path as written.
                                                            if (ButtonItem.EventType.ToLower() == "loadfamilytype" || ButtonItem.EventType.ToLower() == "runcscode" || ButtonItem.EventType.ToLower() == "executedll")
                                                            {
                                                                if (!string.IsNullOrEmpty(ButtonItem.Path))
                                                                {
                                                                    if (!ButtonItem.Path.Contains("/") && !ButtonItem.Path.Contains("\\"))
                                                                    {
                                                                        ButtonItem.Path = folderPath4.Replace(CacheFolder, OriginalFolder) + "\\" + ButtonItem.Path;
                                                                    }
                                                                }
                                                            }
                                                            ButtonItem.Path = FileRoutines.ConvertPathFromSystemVariables(ButtonItem.Path);
                                                            ButtonItem.FamilyTypeName = FolderItem3.FamilyTypeName;
                                                            ButtonItem.DLLClassName = FolderItem3.DLLClassName;
                                                            ButtonItem.DLLFunctionName = FolderItem3.DLLFunctionName;
                                                            ButtonItem.DLLIncludeArgumentUIApplication = FolderItem3.DLLIncludeArgumentUIApplication;
                                                            ButtonItem.DLLIncludeArgumentString = FolderItem3.DLLIncludeArgumentString;
                                                            ButtonItem.DLLArgumentString = FolderItem3.DLLArgumentString;
                                                            ButtonItem.SystemFamilyName = FolderItem3.SystemFamilyName;
                                                            ButtonItem.SystemType = FolderItem3.SystemType;
                                                            ButtonItem.SystemOffset = FolderItem3.SystemOffset;
                                                            ButtonItem.SystemWidth = FolderItem3.SystemWidth;
                                                            ButtonItem.SystemHeight = FolderItem3.SystemHeight;
                                                            ButtonItem.SystemDiameter = FolderItem3.SystemDiameter;
                                                            MyButtonDefinitions.Add(ButtonItem);
                                                            break;
                                                        }
                                                        else if (FolderItem3.ItemType?.ToLower() == "pulldownbutton")
                                                        {
                                                            // A pulldown keeps display settings and FolderPath
                                                            // but no event data. Its sub-buttons come from its
                                                            // own subfolders, and only those with ItemType
                                                            // button are taken, so nested pulldowns are ignored.
                                                            var ButtonItem = new Revit.GARRILOR.ButtonDefinition();
                                                            //Get info
                                                            ButtonItem.ItemType = FolderItem3.ItemType;
                                                            ButtonItem.Label = FolderItem3.Label;
                                                            ButtonItem.MoveLabelToSide = FolderItem3.MoveLabelToSide;
                                                            ButtonItem.Description = FolderItem3.Description;
                                                            ButtonItem.ImagePath = FolderItem3.ImagePath;
                                                            if (!string.IsNullOrEmpty(ButtonItem.ImagePath))
                                                            {
                                                                if (!ButtonItem.ImagePath.Contains("/") && !ButtonItem.ImagePath.Contains("\\"))
                                                                {
                                                                    ButtonItem.ImagePath = folderPath4.Replace(CacheFolder, OriginalFolder) + "\\" + ButtonItem.ImagePath;
                                                                }
                                                            }
                                                            ButtonItem.ImagePath = FileRoutines.ConvertPathFromSystemVariables(ButtonItem.ImagePath);
                                                            ButtonItem.ImageWidth = FolderItem3.ImageWidth;
                                                            ButtonItem.ImageHeight = FolderItem3.ImageHeight;
                                                            ButtonItem.ButtonBackgroundColor = FolderItem3.ButtonBackgroundColor;
                                                            ButtonItem.ButtonCornerRadius = FolderItem3.ButtonCornerRadius;
                                                            ButtonItem.MinRevitYear = FolderItem3.MinRevitYear;
                                                            ButtonItem.MaxRevitYear = FolderItem3.MaxRevitYear;
                                                            ButtonItem.FolderPath = folderPath4.Replace(CacheFolder, OriginalFolder);
                                                            var MySubButtonDefinitions = new List<Revit.GARRILOR.ButtonDefinition>();
                                                            //Get Buttons
                                                            List<string> folderPaths5 = Directory.EnumerateDirectories(folderPath4, "*", SearchOption.TopDirectoryOnly).ToList();
                                                            // Sub-button folders are read one level down; the
                                                            // first button settings file found in each ends that
                                                            // folder's loop.
                                                            foreach (var folderPath5 in folderPaths5)
                                                            {
                                                                foreach (string file5 in Directory.EnumerateFiles(folderPath5))
                                                                {
                                                                    if (file5.ToLower().Contains("settings.txt"))
                                                                    {
                                                                        //Read settings file
                                                                        var FolderItem4 = FileRoutines.GetToolboxEditItemFromIni<ToolboxEditItem>(file5);
                                                                        if (FolderItem4.ItemType?.ToLower() == "button")
                                                                        {
                                                                            var ButtonItem2 = new Revit.GARRILOR.ButtonDefinition();
                                                                            //Get info
                                                                            ButtonItem2.ItemType = FolderItem4.ItemType;
                                                                            ButtonItem2.Label = FolderItem4.Label;
                                                                            ButtonItem2.MoveLabelToSide = FolderItem4.MoveLabelToSide;
                                                                            ButtonItem2.Description = FolderItem4.Description;
                                                                            ButtonItem2.ImagePath = FolderItem4.ImagePath;
                                                                            if (!string.IsNullOrEmpty(ButtonItem2.ImagePath))
                                                                            {
                                                                                if (!ButtonItem2.ImagePath.Contains("/") && !ButtonItem2.ImagePath.Contains("\\"))
                                                                                {
                                                                                    ButtonItem2.ImagePath = folderPath5.Replace(CacheFolder, OriginalFolder) + "\\" + ButtonItem2.ImagePath;
                                                                                }
                                                                            }
                                                                            ButtonItem2.ImagePath = FileRoutines.ConvertPathFromSystemVariables(ButtonItem2.ImagePath);
                                                                            ButtonItem2.ImageWidth = FolderItem4.ImageWidth;
                                                                            ButtonItem2.ImageHeight = FolderItem4.ImageHeight;
                                                                            ButtonItem2.ButtonBackgroundColor = FolderItem4.ButtonBackgroundColor;
                                                                            ButtonItem2.ButtonCornerRadius = FolderItem4.ButtonCornerRadius;
                                                                            ButtonItem2.MinRevitYear = FolderItem4.MinRevitYear;
                                                                            ButtonItem2.MaxRevitYear = FolderItem4.MaxRevitYear;
                                                                            ButtonItem2.EventType = FolderItem4.EventType;
                                                                            ButtonItem2.Path = FolderItem4.Path;
                                                                            if (ButtonItem2.EventType.ToLower() == "loadfamilytype" || ButtonItem2.EventType.ToLower() == "runcscode" || ButtonItem2.EventType.ToLower() == "executedll")
                                                                            {
                                                                                if (!string.IsNullOrEmpty(ButtonItem2.Path))
                                                                                {
                                                                                    if (!ButtonItem2.Path.Contains("/") && !ButtonItem2.Path.Contains("\\"))
                                                                                    {
                                                                                        ButtonItem2.Path = folderPath5.Replace(CacheFolder, OriginalFolder) + "\\" + ButtonItem2.Path;
                                                                                    }
                                                                                }
                                                                            }
                                                                            ButtonItem2.Path = FileRoutines.ConvertPathFromSystemVariables(ButtonItem2.Path);
                                                                            ButtonItem2.FamilyTypeName = FolderItem4.FamilyTypeName;
                                                                            ButtonItem2.DLLClassName = FolderItem4.DLLClassName;
                                                                            ButtonItem2.DLLFunctionName = FolderItem4.DLLFunctionName;
                                                                            ButtonItem2.DLLIncludeArgumentUIApplication = FolderItem4.DLLIncludeArgumentUIApplication;
                                                                            ButtonItem2.DLLIncludeArgumentString = FolderItem4.DLLIncludeArgumentString;
                                                                            ButtonItem2.DLLArgumentString = FolderItem4.DLLArgumentString;
                                                                            ButtonItem2.SystemFamilyName = FolderItem4.SystemFamilyName;
                                                                            ButtonItem2.SystemType = FolderItem4.SystemType;
                                                                            ButtonItem2.SystemOffset = FolderItem4.SystemOffset;
                                                                            ButtonItem2.SystemWidth = FolderItem4.SystemWidth;
                                                                            ButtonItem2.SystemHeight = FolderItem4.SystemHeight;
                                                                            ButtonItem2.SystemDiameter = FolderItem4.SystemDiameter;
                                                                            ButtonItem2.FolderPath = folderPath5.Replace(CacheFolder, OriginalFolder);
                                                                            MySubButtonDefinitions.Add(ButtonItem2);
                                                                            break;
                                                                        }
                                                                    }
                                                                }
                                                            }
                                                            // SubButtons is assigned here even when empty, which
                                                            // is what makes the renderers draw this entry as a
                                                            // pulldown.
                                                            ButtonItem.SubButtons = MySubButtonDefinitions;
                                                            MyButtonDefinitions.Add(ButtonItem);
                                                            break;
                                                        }
                                                        else
                                                        {
                                                            break;
                                                        }
                                                    }
                                                }
                                            }
                                            // Buttons are attached once all of the panel folder's
                                            // subfolders are done, and the panel's file loop then
                                            // ends.
                                            PanelItem.Buttons = MyButtonDefinitions;
                                            MyPanelDefinitions.Add(PanelItem);
                                            break;
                                        }
                                    }
                                }
                            }
                            TabDefinition.Panels = MyPanelDefinitions;
                            ReturnTabDefinitions.Add(TabDefinition);
                            // Once a tab is built its file loop ends, so a second tab settings
                            // file in the same folder is ignored.
                            break;
                        }
                    }
                }
            }
            return ReturnTabDefinitions;
        }

        /// <summary>
        /// Turns settings text into a brush. Empty text gives transparent, #RRGGBB is parsed by
        /// hand as an opaque colour, and anything else, such as White or #AARRGGBB, goes to WPF's
        /// ColorConverter. Any parse error also gives transparent, so callers always get a new
        /// non-null brush.
        /// </summary>
        private Brush GetBrushFromColorText(string colorText)
        {
            System.Windows.Media.Color MyColor;
            try
            {
                // Check if the input is null or empty
                if (string.IsNullOrEmpty(colorText))
                {
                    MyColor = System.Windows.Media.Colors.Transparent;
                }
                else if (colorText.StartsWith("#") && colorText.Length == 7)
                {
                    // #4184EC gives red 0x41 = 65, green 0x84 = 132 and blue 0xEC = 236, with
                    // alpha fixed at 255.
                    MyColor = System.Windows.Media.Color.FromArgb(255,
                                       byte.Parse(colorText.Substring(1, 2), System.Globalization.NumberStyles.HexNumber),
                                       byte.Parse(colorText.Substring(3, 2), System.Globalization.NumberStyles.HexNumber),
                                       byte.Parse(colorText.Substring(5, 2), System.Globalization.NumberStyles.HexNumber));
                }
                else
                {
                    // ColorConverter accepts named colours and other hex lengths; an unknown name
                    // throws and lands in the catch.
                    MyColor = (System.Windows.Media.Color)System.Windows.Media.ColorConverter.ConvertFromString(colorText);
                }
            }
            catch
            {
                MyColor = System.Windows.Media.Colors.Transparent;
            }
            return new SolidColorBrush(MyColor);
        }

        /// <summary>
        /// Hover on a button border shows a grey #A5A5A5 outline; MouseLeave restores the
        /// transparent border set at creation.
        /// </summary>
        private void ButtonIcon_MouseEnter(object sender, System.Windows.Input.MouseEventArgs e)
        {
            Border BorderSender = sender as Border;
            if (BorderSender != null)
            {
                var ButtonColor = "#A5A5A5";
                BorderSender.BorderBrush = GetBrushFromColorText(ButtonColor);
            }
        }
        private void ButtonIcon_MouseLeave(object sender, System.Windows.Input.MouseEventArgs e)
        {
            Border BorderSender = sender as Border;
            if (BorderSender != null)
            {
                BorderSender.BorderBrush = System.Windows.Media.Brushes.Transparent;
            }
        }
        /// <summary>
        /// Hover on an add tile darkens the border to #4184EC and widens the glow blur from 10 to
        /// 15. MouseLeave puts back exactly the border and glow the tile was created with.
        /// </summary>
        private void ButtonAdd_MouseEnter(object sender, System.Windows.Input.MouseEventArgs e)
        {
            Border BorderSender = sender as Border;
            if (BorderSender != null)
            {
                var ButtonColor = "#4184EC";
                BorderSender.BorderBrush = GetBrushFromColorText(ButtonColor);
                BorderSender.Effect = new System.Windows.Media.Effects.DropShadowEffect
                {
                    Color = System.Windows.Media.Color.FromArgb(255, 125, 172, 240),
                    BlurRadius = 15,
                    ShadowDepth = 5,
                    Opacity = 0.5
                };
            }
        }
        private void ButtonAdd_MouseLeave(object sender, System.Windows.Input.MouseEventArgs e)
        {
            Border BorderSender = sender as Border;
            if (BorderSender != null)
            {
                var ButtonColor = "#7DACF0";
                BorderSender.BorderBrush = GetBrushFromColorText(ButtonColor);
                BorderSender.Effect = new System.Windows.Media.Effects.DropShadowEffect
                {
                    Color = System.Windows.Media.Color.FromArgb(255, 125, 172, 240),
                    BlurRadius = 10,
                    ShadowDepth = 5,
                    Opacity = 0.5
                };
            }
        }
        /// <summary>
        /// Turns the clicked edit or add control into a ToolboxEditItem, opens EditToolbox modally
        /// and rebuilds afterwards. The sender's type and its DataContext type choose the case. A
        /// TextBlock with a tab, panel, button or toolbox definition edits that item. A StackPanel
        /// with a panel or button definition asks for a new panel or button in that folder, and a
        /// TabItem asks for a new tab. Any other sender opens the dialog with an empty item.
        /// </summary>
        private void Customize_AddItem(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            Revit.GARRILOR.ToolboxEditItem ToolboxEditItem = new Revit.GARRILOR.ToolboxEditItem();
            TextBlock TextBlockSender = sender as TextBlock;
            if (TextBlockSender != null)
            {
                //Find relevant item that was clicked
                var TabSender = TextBlockSender.DataContext as TabDefinition;
                // Tab edits copy the display and year settings along with the source FolderPath
                // that the dialog writes to.
                if (TabSender != null)
                {
                    ToolboxEditItem.ItemType = TabSender.ItemType;
                    ToolboxEditItem.Label = TabSender.Label;
                    ToolboxEditItem.BackgroundColor = TabSender.BackgroundColor;
                    ToolboxEditItem.MinRevitYear = TabSender.MinRevitYear;
                    ToolboxEditItem.MaxRevitYear = TabSender.MaxRevitYear;
                    ToolboxEditItem.FolderPath = TabSender.FolderPath;
                }
                else
                {
                    var PanelSender = TextBlockSender.DataContext as Revit.GARRILOR.PanelDefinition;
                    if (PanelSender != null)
                    {
                        // Panel edits also copy the corner radius and StackVertical so the dialog
                        // opens with the panel's current layout.
                        ToolboxEditItem.ItemType = PanelSender.ItemType;
                        ToolboxEditItem.Label = PanelSender.Label;
                        ToolboxEditItem.BackgroundColor = PanelSender.BackgroundColor;
                        ToolboxEditItem.PanelCornerRadius = PanelSender.PanelCornerRadius;
                        ToolboxEditItem.MinRevitYear = PanelSender.MinRevitYear;
                        ToolboxEditItem.MaxRevitYear = PanelSender.MaxRevitYear;
                        ToolboxEditItem.StackVertical = PanelSender.StackVertical;
                        ToolboxEditItem.FolderPath = PanelSender.FolderPath;
                    }
                    else
                    {
                        var ButtonSender = TextBlockSender.DataContext as Revit.GARRILOR.ButtonDefinition;
                        if (ButtonSender != null)
                        {
                            ToolboxEditItem.ItemType = ButtonSender.ItemType;
                            // Loaded buttons always carry an ItemType from their settings, so a
                            // null here means the definition came from the Add Button list entry,
                            // which holds only the pulldown's folder.
                            if (ToolboxEditItem.ItemType == null)
                            {
                                ToolboxEditItem.ItemType = "NewSubButton";
                                ToolboxEditItem.FolderPath = ButtonSender.FolderPath;
                            }
                            else
                            {
                                // An existing button copies every field, so the dialog starts from
                                // the button's current settings and event data.
                                ToolboxEditItem.EventType = ButtonSender.EventType;
                                ToolboxEditItem.Label = ButtonSender.Label;
                                ToolboxEditItem.MoveLabelToSide = ButtonSender.MoveLabelToSide;
                                ToolboxEditItem.Description = ButtonSender.Description;
                                ToolboxEditItem.ImagePath = ButtonSender.ImagePath;
                                ToolboxEditItem.ImageWidth = ButtonSender.ImageWidth;
                                ToolboxEditItem.ImageHeight = ButtonSender.ImageHeight;
                                ToolboxEditItem.ButtonBackgroundColor = ButtonSender.ButtonBackgroundColor;
                                ToolboxEditItem.ButtonCornerRadius = ButtonSender.ButtonCornerRadius;
                                ToolboxEditItem.Path = ButtonSender.Path;
                                ToolboxEditItem.FamilyTypeName = ButtonSender.FamilyTypeName;
                                ToolboxEditItem.DLLClassName = ButtonSender.DLLClassName;
                                ToolboxEditItem.DLLFunctionName = ButtonSender.DLLFunctionName;
                                ToolboxEditItem.DLLIncludeArgumentUIApplication = ButtonSender.DLLIncludeArgumentUIApplication;
                                ToolboxEditItem.DLLIncludeArgumentString = ButtonSender.DLLIncludeArgumentString;
                                ToolboxEditItem.DLLArgumentString = ButtonSender.DLLArgumentString;
                                ToolboxEditItem.SystemFamilyName = ButtonSender.SystemFamilyName;
                                ToolboxEditItem.SystemType = ButtonSender.SystemType;
                                ToolboxEditItem.SystemOffset = ButtonSender.SystemOffset;
                                ToolboxEditItem.SystemWidth = ButtonSender.SystemWidth;
                                ToolboxEditItem.SystemHeight = ButtonSender.SystemHeight;
                                ToolboxEditItem.SystemDiameter = ButtonSender.SystemDiameter;
                                ToolboxEditItem.MinRevitYear = ButtonSender.MinRevitYear;
                                ToolboxEditItem.MaxRevitYear = ButtonSender.MaxRevitYear;
                                ToolboxEditItem.FolderPath = ButtonSender.FolderPath;
                            }
                        }
                        else
                        {
                            var ToolboxSender = TextBlockSender.DataContext as Revit.GARRILOR.ToolboxDefinition;
                            if (ToolboxSender != null)
                            {
                                ToolboxEditItem.ItemType = "Toolbox";
                                // Toolbox settings are always edited in folder 1's source, since
                                // only that folder supplies them.
                                ToolboxEditItem.FolderPath = ToolboxFolderPath1;
                                ToolboxEditItem.ImagePath = ToolboxSender.ImagePath;
                                ToolboxEditItem.ImageWidth = ToolboxSender.ImageWidth;
                                ToolboxEditItem.ImageHeight = ToolboxSender.ImageHeight;
                                ToolboxEditItem.ImageHorizontalAlignment = ToolboxSender.ImageHorizontalAlignment;
                                ToolboxEditItem.BackgroundColor = ToolboxSender.BackgroundColor;
                            }
                        }
                    }
                }
            }
            else
            {
                // Add controls are StackPanels, told apart by the kind of definition each one
                // carries.
                StackPanel StackPanelSender = sender as StackPanel;
                if (StackPanelSender != null)
                {
                    //Find relevant item that was clicked
                    var PanelSender = StackPanelSender.DataContext as Revit.GARRILOR.PanelDefinition;
                    if (PanelSender != null)
                    {
                        // A StackPanel with a PanelDefinition is the Add Panel entry, whose
                        // FolderPath is the tab folder.
                        ToolboxEditItem.ItemType = "NewPanel";
                        ToolboxEditItem.FolderPath = PanelSender.FolderPath;
                    }
                    else
                    {
                        var ButtonSender = StackPanelSender.DataContext as Revit.GARRILOR.ButtonDefinition;
                        if (ButtonSender != null)
                        {
                            // A StackPanel with a ButtonDefinition is the plus tile, whose
                            // FolderPath is the panel folder.
                            ToolboxEditItem.ItemType = "NewButton";
                            ToolboxEditItem.FolderPath = ButtonSender.FolderPath;
                        }
                    }
                }
                else
                {
                    //Tabs are TabItems, not textblocks
                    TabItem TabSender = sender as TabItem;
                    // The add-tab control is a TabItem rather than a TextBlock or StackPanel, so
                    // it is matched last.
                    if (TabSender != null)
                    {
                        var NewTabSender = TabSender.DataContext as TabDefinition;
                        if (NewTabSender != null)
                        {
                            // New tabs get both roots: folder 1 in FolderPath and folder 2 carried
                            // in Path.
                            ToolboxEditItem.ItemType = "NewTab";
                            ToolboxEditItem.FolderPath = ToolboxFolderPath1;
                            ToolboxEditItem.Path = ToolboxFolderPath2;
                        }
                    }
                }
            }
            // ShowDialog blocks until the dialog closes, so the steps below always see its final
            // state.
            EditToolbox MyEditToolbox = new EditToolbox(ToolboxEditItem);
            MyEditToolbox.ShowDialog();
            //Always refresh folders, in case any path changes
            if (!string.IsNullOrEmpty(MyEditToolbox.FolderPath2ToSet))
            {
                ToolboxFolderPath2 = MyEditToolbox.FolderPath2ToSet; //Change to be like a path, but could be a system variable
                // Like the path editors, the second folder is stored in placeholder form under
                // RFCustomToolboxPath2 before the rebuild reads it back.
                string MyFile = MyDocsPath + "\\RFTools Files\\RFSettings.ini";
                string NewPath2 = FileRoutines.ConvertPathToSystemVariables(ToolboxFolderPath2);
                FileRoutines.WriteorCreateValueAndIni(MyFile, "RFCustomToolboxPath2", NewPath2);
            }
            CreateToolboxItems();
        }

        /// <summary>
        /// Runs a clicked button. The host version minus 2000 is passed as text to Mac2.get_status,
        /// so 2026 becomes 26 and unparsable text becomes -2000. A result of 3 shows
        /// LicenseInfoForm modally and nothing runs. Any other result stores the stack's
        /// ButtonDefinition on the shared handler and then raises the ribbon's event, in that
        /// order, so the handler sees this button.
        /// </summary>
        private void ButtonIcon_MouseLeftButtonUp(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            StackPanel StackPanelSender = sender as StackPanel;
            if (StackPanelSender != null)
            {
                var RevitVersionNumber = 0;
                // A failed parse leaves 0 in the version.
                int.TryParse(GlobalUIApp.Application.VersionNumber, out RevitVersionNumber);
                var TestNumber = RevitVersionNumber - 2000;
                var functionReturnValue = Revit.GARRILOR.Mac2.get_status(TestNumber.ToString(), false);
                if ((functionReturnValue == 3))
                {
                    Revit.GARRILOR.LicenseInfoForm LicenseInfoForm = new Revit.GARRILOR.LicenseInfoForm();
                    LicenseInfoForm.ShowDialog();
                }
                else
                {
                    // Every stack wired to this handler has a ButtonDefinition as DataContext, so
                    // the cast finds the clicked button.
                    ButtonDefinition SenderButtonDefinition = StackPanelSender.DataContext as Revit.GARRILOR.ButtonDefinition;
                    GlobalRFCustomToolboxEventHandler.ReceivedRFCustomToolboxEventData = SenderButtonDefinition; //Has the click button definition, and in individual events can cast back to ToolboxDefinition
                    GlobalReceivedRibbon.GettingAnEventFromRFCustomToolbox.Raise();
                }
            }
        }

        /// <summary>
        /// Builds one drop-down row for a pulldown. The CustomizeNewSubButton marker becomes an Add
        /// Button link, and sub-buttons outside the host year range return null. Everything else
        /// becomes an icon and label row that runs the sub-button on click, with an optional
        /// tooltip, the sub-button's background and, in customize mode, an Edit link beside it.
        /// </summary>
        private ComboBoxItem CreateComboBoxItem(Revit.GARRILOR.ButtonDefinition CurrentButton)
        {
            //Item to add a new sub button
            if (CurrentButton.Description == "CustomizeNewSubButton")
            {
                var ButtonColor = "#4184EC";
                var CustomizeComboText = new TextBlock();
                CustomizeComboText.Text = "Add Button";
                CustomizeComboText.Foreground = GetBrushFromColorText(ButtonColor);
                CustomizeComboText.TextAlignment = TextAlignment.Center;
                CustomizeComboText.Cursor = System.Windows.Input.Cursors.Hand;
                CustomizeComboText.VerticalAlignment = VerticalAlignment.Center;
                CustomizeComboText.Margin = new Thickness(5);
                // The link carries a fresh definition with only FolderPath set, so ItemType stays
                // null and Customize_AddItem treats the click as a new sub-button in the
                // pulldown's folder.
                CustomizeComboText.DataContext = new Revit.GARRILOR.ButtonDefinition { FolderPath = CurrentButton.FolderPath };
                CustomizeComboText.MouseLeftButtonUp += Customize_AddItem;
                return new ComboBoxItem { Content = CustomizeComboText };
            }
            // Same inclusive year range as elsewhere; out-of-range sub-buttons return null instead
            // of a row.
            if (!string.IsNullOrEmpty(CurrentButton.MinRevitYear))
            {
                int MinRevitYear = 0;
                if (int.TryParse(GlobalUIApp.Application.VersionNumber, out MinRevitYear))
                {
                    int TestValue = 0;
                    if (int.TryParse(CurrentButton.MinRevitYear, out TestValue))
                    {
                        if (MinRevitYear < TestValue)
                        {
                            return null; //Skip this button
                        }
                    }
                }
            }
            if (!string.IsNullOrEmpty(CurrentButton.MaxRevitYear))
            {
                int MaxRevitYear = 0;
                if (int.TryParse(GlobalUIApp.Application.VersionNumber, out MaxRevitYear))
                {
                    int TestValue = 0;
                    if (int.TryParse(CurrentButton.MaxRevitYear, out TestValue))
                    {
                        if (MaxRevitYear > TestValue)
                        {
                            return null; //Skip this button
                        }
                    }
                }
            }
            //Set image height
            var MyImageHeight = 32;
            var MyImageWidth = 32;
            // Image size follows the parse-or-default rule with 32 pixels.
            if (int.TryParse(CurrentButton.ImageHeight, out MyImageHeight))
            {
            }
            else
            {
                MyImageHeight = 32;
            }
            if (int.TryParse(CurrentButton.ImageWidth, out MyImageWidth))
            {
            }
            else
            {
                MyImageWidth = 32;
            }
            System.Windows.Media.Imaging.BitmapImage MyBitmapImage = new System.Windows.Media.Imaging.BitmapImage();
            var ButtonPath = CurrentButton.ImagePath;
            // The image path is swapped from source to cache prefix exactly as for the main
            // buttons.
            if (ButtonPath.ToLower().Contains(ToolboxFolderPath1.ToLower()) == true && !string.IsNullOrEmpty(ToolboxFolderPath1) && !string.IsNullOrEmpty(GlobalCacheFolder1))
            {
                ButtonPath = ButtonPath.ToLower().Replace(ToolboxFolderPath1.ToLower(), GlobalCacheFolder1);
            }
            else if (ButtonPath.ToLower().Contains(ToolboxFolderPath2.ToLower()) == true && !string.IsNullOrEmpty(ToolboxFolderPath2) && !string.IsNullOrEmpty(GlobalCacheFolder2))
            {
                ButtonPath = ButtonPath.ToLower().Replace(ToolboxFolderPath2.ToLower(), GlobalCacheFolder2);
            }
            if (File.Exists(ButtonPath))
            {
                try
                {
                    if (ButtonPath.EndsWith(".ico", StringComparison.OrdinalIgnoreCase))
                    {
                        using (System.Drawing.Icon MyIcon = new System.Drawing.Icon(ButtonPath))
                        using (System.Drawing.Bitmap bitmap = MyIcon.ToBitmap())
                        {
                            MyBitmapImage = ConvertBitmapToBitmapImage(bitmap);
                        }
                    }
                    else
                    {
                        using (var fileStream = new FileStream(ButtonPath, FileMode.Open, FileAccess.Read))
                        {
                            MyBitmapImage.BeginInit();
                            MyBitmapImage.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad;
                            MyBitmapImage.StreamSource = fileStream;
                            MyBitmapImage.EndInit();
                            fileStream.Close();
                        }
                    }
                }
                catch
                {
                    MyBitmapImage = new System.Windows.Media.Imaging.BitmapImage();
                }
            }
            //Set button icon and label
            var IconStackPanel = new StackPanel();
            // Two stacks: the inner one holds icon and label and runs the button, the outer one
            // adds the tooltip and the Edit link, so clicking Edit does not also run the button.
            IconStackPanel.Orientation = Orientation.Horizontal;
            IconStackPanel.Background = System.Windows.Media.Brushes.Transparent;
            // IconPanel and LabelPanel are second names for the two stacks just created.
            StackPanel IconPanel = IconStackPanel;
            var LabelStackPanel = new StackPanel();
            LabelStackPanel.Orientation = Orientation.Horizontal;
            LabelStackPanel.Background = System.Windows.Media.Brushes.Transparent;
            LabelStackPanel.Tag = Path.GetFileName(ButtonPath);
            StackPanel LabelPanel = LabelStackPanel;
            var MyImage = new Image();
            MyImage.Source = MyBitmapImage;
            MyImage.Width = MyImageWidth;
            MyImage.Height = MyImageHeight;
            // Rows use a 5 pixel margin around both icon and label.
            MyImage.Margin = new Thickness(5);
            var MyButtonLabel2 = new TextBlock();
            MyButtonLabel2.Text = CurrentButton.Label;
            MyButtonLabel2.VerticalAlignment = VerticalAlignment.Center;
            MyButtonLabel2.Margin = new Thickness(5);

            LabelPanel.Children.Add(MyImage);
            LabelPanel.Children.Add(MyButtonLabel2);
            // The row is the clicked element, so ButtonIcon_MouseLeftButtonUp reads the sub-button
            // from its DataContext.
            LabelPanel.MouseLeftButtonUp += ButtonIcon_MouseLeftButtonUp;
            LabelPanel.DataContext = CurrentButton;
            IconPanel.Children.Add(LabelPanel);
            // The tooltip sits on the outer stack, so it also shows over the Edit link.
            if (!string.IsNullOrEmpty(CurrentButton.Description))
            {
                IconPanel.ToolTip = CurrentButton.Description;
            }

            //Add edit tab
            Brush MyComboboxBackground = GetBrushFromColorText(CurrentButton.ButtonBackgroundColor);
            if (CustomizeToggle.IsChecked == true)
            {
                var ButtonColor = "#4184EC";
                // The Edit link passes the sub-button's own definition, whose ItemType is set, so
                // the dialog edits it rather than adding a new one.
                var EditTab = new TextBlock { Text = "Edit", Foreground = GetBrushFromColorText(ButtonColor), TextAlignment = TextAlignment.Center, Cursor = System.Windows.Input.Cursors.Hand };
                EditTab.DataContext = CurrentButton;
                EditTab.MouseLeftButtonUp += Customize_AddItem;
                IconPanel.Children.Add(EditTab);
            }

            // The list item gets the sub-button's own background colour, which is transparent when
            // unset.
            var ComboBoxIcon = new ComboBoxItem();
            ComboBoxIcon.Content = IconPanel;
            ComboBoxIcon.Background = MyComboboxBackground;
            return ComboBoxIcon;
        }
        /// <summary>
        /// Clearing the text fires TextChanged, which restarts the search timer; stopping it right
        /// after cancels that pending search, so the view is not rebuilt again 500 ms later. The
        /// rebuild rereads and mirrors every folder, and the icon's spin starts only after that
        /// work returns.
        /// </summary>
        private void RefreshFromFolders(object sender, RoutedEventArgs e)
        {
            SearchTextBox.Text = "";
            searchTimer.Stop();
            CreateToolboxItems();
            // The animation turns the icon from 0 to 360 degrees over one second, once, around the
            // centre set by RenderTransformOrigin in the XAML.
            var rotateAnimation = new System.Windows.Media.Animation.DoubleAnimation();
            rotateAnimation.From = 0;
            rotateAnimation.To = 360;
            rotateAnimation.Duration = new Duration(TimeSpan.FromSeconds(1));
            rotateAnimation.RepeatBehavior = new System.Windows.Media.Animation.RepeatBehavior(1);
            ImageRotateTransform.BeginAnimation(System.Windows.Media.RotateTransform.AngleProperty, rotateAnimation);
        }

        /// <summary>
        /// Raised for both Checked and Unchecked. Search is cleared the same way as on refresh,
        /// then the page is redrawn from the cached tree, so switching modes does not mirror the
        /// folders.
        /// </summary>
        private void CustomizeToggleChanged(object sender, RoutedEventArgs e)
        {
            SearchTextBox.Text = "";
            searchTimer.Stop();
            CreateToolboxItems(true);
        }

        /// <summary>
        /// Redraws the bitmap onto a new bitmap of the same size at a fixed 72 dpi, encodes it as
        /// PNG in memory and decodes that into a WPF image. OnLoad decodes during EndInit, so the
        /// memory stream can be disposed when the method returns. Freeze makes the result immutable
        /// and usable from any thread.
        /// </summary>
        public static System.Windows.Media.Imaging.BitmapImage ConvertBitmapToBitmapImage(System.Drawing.Bitmap bmp)
        {
            using (MemoryStream ms = new MemoryStream())
            {
                // A new Bitmap given only width and height uses 32-bit ARGB, so transparency from
                // the icon survives the redraw.
                using var bmpCopy = new System.Drawing.Bitmap(bmp.Width, bmp.Height);
                // Fixing the resolution keeps the decoded image's DPI independent of the source
                // bitmap's.
                bmpCopy.SetResolution(72, 72);

                using (var g = System.Drawing.Graphics.FromImage(bmpCopy))
                {
                    g.DrawImage(bmp, new System.Drawing.Rectangle(0, 0, bmp.Width, bmp.Height));
                }

                bmpCopy.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                // Rewinds the stream so the decoder reads the PNG from its start.
                ms.Position = 0;
                System.Windows.Media.Imaging.BitmapImage bitmapImage = new System.Windows.Media.Imaging.BitmapImage();
                bitmapImage.BeginInit();
                bitmapImage.StreamSource = ms;
                bitmapImage.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad;
                bitmapImage.EndInit();
                bitmapImage.Freeze();
                return bitmapImage;
            }
        }
    }
}

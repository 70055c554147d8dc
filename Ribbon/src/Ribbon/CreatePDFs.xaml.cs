/*
 * Lets the user choose which printable sheets and views of the open model to export as PDF, turns
 * that choice and the print, naming and grouping options into a list of ExportTask objects, and
 * hands the list to the ribbon object's PrintAndExportViews. The constructor sets default names
 * and paths, Loaded fills the combo boxes, starts the timers and reads saved print settings, and
 * DoneInitializing keeps the grid from filling before then. MyListOfSheetsAndViews is the one row
 * list shared by the grid, drag-and-drop reordering, search filtering, clipboard copy and
 * print-set saving. While the list area is shown, its order and IsSelected flags decide what is
 * exported. Name templates are expanded token by token, dropping blank tokens with the text after
 * them, then turned into Windows-safe file names, and name rules and print settings are kept in an
 * ini file under My Documents.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Plumbing;
using Autodesk.Revit.UI;
using Revit.GARRILOR;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Runtime.CompilerServices;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Threading;
using Point = System.Windows.Point;
using Binding = System.Windows.Data.Binding;

namespace Ribbon
{
    /// <summary>
    /// Interaction logic for CreatePDFs.xaml
    /// </summary>
    public partial class CreatePDFs : Window, INotifyPropertyChanged
    {
        /// <summary>
        /// Registered as a dependency property rather than a plain notifying one, so the XAML
        /// Visibility bindings on the list toolbar, link row and grid can follow it, and the change
        /// callback can run the height animation. The default of false keeps the list area
        /// collapsed until a list-based source is chosen.
        /// </summary>
        public static readonly DependencyProperty IsListAreaVisibleProperty = DependencyProperty.Register(
      "IsListAreaVisible",
      typeof(bool),
      typeof(CreatePDFs),
      new PropertyMetadata(false, OnIsListAreaVisibleChanged));


        /// <summary>
        /// Counted afresh on every read, so it is only as current as its last change notice. The
        /// CollectionChanged handler set up in Loaded and SheetData_PropertyChanged raise that
        /// notice, and the XAML shows the value as the "N checked" text.
        /// </summary>
        public int SelectedCount =>
     MyListOfSheetsAndViews.Count(x => x.IsSelected);

        public bool IsListAreaVisible
        {
            get => (bool)GetValue(IsListAreaVisibleProperty);
            set => SetValue(IsListAreaVisibleProperty, value);
        }

        // Event handler when set changes
        private static void OnIsListAreaVisibleChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            // Static callback required by the dependency property system. It recovers the window
            // instance and passes the new value on, so every set of IsListAreaVisible, whether
            // from code or a binding, animates the group box.
            var window = (CreatePDFs)d;
            window.AnimateSheetsGroup((bool)e.NewValue);
        }

        // Animate height of SheetsGroup
        private void AnimateSheetsGroup(bool expand)
        {
            // Starting from the measured height keeps the motion smooth when the user switches
            // sources while an earlier animation is still running.
            double currentHeight = SheetsToPrint.ActualHeight;

            // 460 is the expanded height for the list area; 150 matches the collapsed Height set
            // on SheetsToPrint in XAML.
            double targetHeight = expand ? 460 : 150;

            // ActualHeight is 0 before the first layout pass. In that case the animation starts
            // from the opposite size, so expanding begins at 150 and collapsing at 460. The same
            // 400 ms ease-in-out is used in both directions.
            var animation = new DoubleAnimation
            {
                From = (!double.IsNaN(currentHeight) && currentHeight > 0) ? currentHeight : (expand ? 150 : 460),
                To = targetHeight,
                Duration = TimeSpan.FromMilliseconds(400),
                EasingFunction = new QuadraticEase { EasingMode = EasingMode.EaseInOut }
            };

            // The animation holds Height at its final value, which overrides the XAML Height of
            // 150 from then on.
            SheetsToPrint.BeginAnimation(FrameworkElement.HeightProperty, animation);
        }


        /// <summary>
        /// My Documents root. The constructor, Loaded and the save and reset handlers build the ini
        /// path RFTools Files\RFSettings.ini from it.
        /// </summary>
        private static string MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);
        private UIApplication MyUIApp;
        /// <summary>
        /// Single source of rows for the grid. When the list area is used, its order is the order
        /// exported and saved as a print set. For that reason drag-and-drop, sort flattening and
        /// FillListOfSheetsAndViews all rewrite it in place instead of replacing the instance.
        /// </summary>
        public ObservableCollection<SheetData> MyListOfSheetsAndViews { get; } = new ObservableCollection<SheetData>();
        private ObservableCollection<SheetData> MyFilteredListOfSheetsAndViews;
        /// <summary>
        /// Pointer position at mouse-down, in window coordinates. PreviewMouseMove compares the
        /// current position against it to decide when a drag starts.
        /// </summary>
        private Point _startPoint;
        /// <summary>
        /// Row item under the last left mouse-down. It is null when the press was on a scroll bar,
        /// a check box or outside any row, and a null value blocks drag start.
        /// </summary>
        private object _draggedItem;
        /// <summary>
        /// The adorner layer and drop line are created lazily on the first DragOver of a drag. Both
        /// are set to null on drop or leave, so each drag starts with a fresh indicator.
        /// </summary>
        private AdornerLayer _adornerLayer;
        private DropIndicatorAdorner _dropIndicator;
        /// <summary>
        /// Written by UpdateDropIndicatorAt to record whether the line is drawn below the hovered
        /// row. The drop handler works out its own index again from the drop position.
        /// </summary>
        private bool _insertBelow;

        private UIDocument uidoc;
        private Document MyDoc;
        /// <summary>
        /// Debounce timer for the search box; it is created in Loaded.
        /// </summary>
        private DispatcherTimer searchTimer;
        private GARRILORRibbon GlobalReceivedRibbon;

        /// <summary>
        /// Stays false until the constructor finishes. This stops Checked and SelectionChanged
        /// events, raised while XAML defaults are applied, from filling or filtering the grid
        /// before the document and lists are ready.
        /// </summary>
        bool DoneInitializing = false;

        public CreatePDFs()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Fires every AutoScrollIntervalMs while a drag hovers near the top or bottom edge of the
        /// grid. _scrollDirection says which way each tick scrolls, and 0 means stopped.
        /// </summary>
        private DispatcherTimer _autoScrollTimer;
        private int _scrollDirection = 0; // -1 = up, 1 = down
        /// <summary>
        /// A drag within 24 pixels of the grid's top or bottom edge starts auto-scroll.
        /// </summary>
        private const double AutoScrollEdgeThreshold = 24; // px from top/bottom to trigger
        private const int AutoScrollIntervalMs = 50;

        /// <summary>
        /// Builds the dialog for the active document of ReceivedUIApp. When message lacks
        /// RFProjects, the constructor shows an error, closes and returns before
        /// InitializeComponent. A XAML load failure is shown and then rethrown.
        /// </summary>
        public CreatePDFs(UIApplication ReceivedUIApp, String message, GARRILORRibbon ReceivedRibbon)
        {
            if (message.Contains("RFProjects") == false)
            {
                MessageBox.Show("Unable to initialize tool.", "Error Code ID-10-T");
                Close();
                return;
            }
            try
            {
                InitializeComponent();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString(), "XAML Error");
                throw;
            }
            // WindowStartupLocation is Manual in XAML, so the window is placed here once it has
            // its real Width: centred across the primary screen and 20 pixels from the top. For a
            // 1920-pixel screen and the 1100-pixel window, Left becomes 410.
            Loaded += (s, e) =>
            {
                // Compute left manually so we can choose Y too
                double screenW = SystemParameters.PrimaryScreenWidth;
                double winW = Width;

                // Horizontally centered
                Left = (screenW - winW) / 2;

                // Vertically at some distance from top
                Top = 20;
            };




            // The ribbon object is kept for ExportButton_Click. The document comes from the active
            // UI document, so the dialog works on the model that was active when it opened.
            GlobalReceivedRibbon = ReceivedRibbon;
            MyUIApp = ReceivedUIApp;
            uidoc = MyUIApp.ActiveUIDocument;
            MyDoc = uidoc.Document;
            // Loaded does the work that needs the rendered window: filling the combo boxes,
            // creating the timers and applying saved print settings.
            this.Loaded += CreatePDFs_Loaded;


            //file name default
            string serverPath = null;
            // For a workshared model, the central model's user-visible path supplies the name.
            // Every local copy of the same model therefore gets the same default file name.
            if (MyDoc.IsWorkshared)
            {
                ModelPath central = MyDoc.GetWorksharingCentralModelPath();
                if (central != null) serverPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(central);
            }
            // Falls back to the document's own path, which is empty for a model that was never
            // saved; the name field then starts empty.
            if (serverPath == null)
                serverPath = MyDoc.PathName; // local path or "" if never saved

            string fileName = "";
            if (serverPath != null) fileName = Path.GetFileName(serverPath); // strips the folders

            // For a path ending in Tower.rvt, the shared name becomes Tower and the default folder
            // becomes My Documents\PDFExports\Tower\. Characters Windows forbids in file names are
            // replaced by an underscore only in the folder part.
            SharedFileNameTextBox.Text = fileName.Replace(".rvt", "");
            string cleanFileName = Regex.Replace(fileName.Replace(".rvt", ""), @"[\\/:*?""<>|]", "_");

            // Ends with a backslash so the export code can append file names directly.
            SaveLocationTextBox.Text = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + @"\PDFExports\" + cleanFileName + @"\";



            // Load defaults if exist in RFSettings.ini
            string inifile = MyDocsPath + @"\RFTools Files\RFSettings.ini";
            // Saved name rules override the XAML template defaults. The value holds four fields
            // separated by ||: combined template, individual template, find text and replace text.
            // Missing trailing fields become empty. An empty value, as written by Reset Name
            // Defaults, leaves the XAML defaults in place, and any read error is ignored.
            if (File.Exists(inifile))
            {
                try
                {
                    string ParamsFromIni = FileRoutines.GetValueFromUpdateIni("CreatePDFsNameRules", inifile);
                    if (!string.IsNullOrEmpty(ParamsFromIni))
                    {
                        var parts = ParamsFromIni.Split(new[] { "||" }, StringSplitOptions.None);

                        string combined = parts.Length > 0 ? parts[0] : string.Empty;
                        string individual = parts.Length > 1 ? parts[1] : string.Empty;
                        string find = parts.Length > 2 ? parts[2] : string.Empty;
                        string replace = parts.Length > 3 ? parts[3] : string.Empty;

                        CombinedCustomText.Text = combined;
                        IndividualCustomText.Text = individual;
                        FindTextBox.Text = find;
                        ReplaceWithTextBox.Text = replace;
                    }
                }
                catch { }
            }
            // From here on, the grid-filling and filtering handlers are allowed to run.
            DoneInitializing = true;
        }

        /// <summary>
        /// Runs after the window is shown. The combo boxes are filled first, and their
        /// SelectedIndex changes fire SelectionChanged; with the list area still hidden, those
        /// events change nothing in the grid. The timers and the row-collection hook are set up
        /// next, and saved print settings are applied last.
        /// </summary>
        private void CreatePDFs_Loaded(object sender, EventArgs e)
        {
            FillPrintSetsCombobox();
            FillSchedulesOfSheetsCombobox();
            FillParameterColumnCombobox();

            // Each keystroke restarts this timer, so filtering runs only once typing has paused
            // for 500 ms.
            searchTimer = new DispatcherTimer();
            searchTimer.Interval = TimeSpan.FromMilliseconds(500); // Delay for user typing
            searchTimer.Tick += SearchTimer_Tick;

            _autoScrollTimer = new DispatcherTimer
            {
                Interval = TimeSpan.FromMilliseconds(AutoScrollIntervalMs)
            };
            _autoScrollTimer.Tick += AutoScrollTimer_Tick;


            // Keeps the checked count live. Every added row has its IsSelected changes forwarded,
            // and rows removed one at a time are unhooked. Any change, including the Reset raised
            // by Clear, announces SelectedCount again.
            MyListOfSheetsAndViews.CollectionChanged += (s, i) =>
            {
                // watch any newly added SheetData
                if (i.NewItems != null)
                {
                    foreach (SheetData item in i.NewItems)
                        item.PropertyChanged += SheetData_PropertyChanged;
                }

                // stop watching removed/replaced items (important!)
                if (i.OldItems != null)
                {
                    foreach (SheetData item in i.OldItems)
                        item.PropertyChanged -= SheetData_PropertyChanged;
                }

                // also call once in case you cleared/replaced the whole list
                OnPropertyChanged(nameof(SelectedCount));
            };

            // Load defaults if exist in RFSettings.ini
            string inifile = MyDocsPath + @"\RFTools Files\RFSettings.ini";
            // Print settings are stored as tab-separated fields in the order
            // SaveAsDefaultsButton_Click writes them: raster index, colour index, vector flag,
            // then seven option flags. Fields after index 9 are ignored.
            if (File.Exists(inifile))
            {
                try
                {
                    string paramsFromIni = FileRoutines.GetValueFromUpdateIni("RFAutomatorPrintSettings", inifile);
                    if (!string.IsNullOrEmpty(paramsFromIni))
                    {
                        // The combo indices follow the ComboBoxItem order in XAML; for example,
                        // raster index 2 is High and colour index 0 is Color.
                        string[] parts = paramsFromIni.Split('\t');
                        RasterQualityComboBox.SelectedIndex = int.Parse(parts[0]);
                        ColorsComboBox.SelectedIndex = int.Parse(parts[1]); 
                        VectorRadioButton.IsChecked = Convert.ToBoolean(parts[2]);
                        // Only the vector flag is stored; the raster radio button is set to its
                        // opposite.
                        RasterRadioButton.IsChecked = VectorRadioButton.IsChecked == false;
                        LinksInBlueCheckbox.IsChecked = Convert.ToBoolean(parts[3]);
                        HideRefPlanesCheckbox.IsChecked = Convert.ToBoolean(parts[4]);
                        HideUnreferencedViewTagsCheckbox.IsChecked = Convert.ToBoolean(parts[5]);
                        MaskRegionEdgesCheckbox.IsChecked = Convert.ToBoolean(parts[6]);
                        HideScopeBoxesCheckbox.IsChecked = Convert.ToBoolean(parts[7]);
                        HideCropBoundariesCheckbox.IsChecked = Convert.ToBoolean(parts[8]);
                        ReplaceHalftoneCheckbox.IsChecked = Convert.ToBoolean(parts[9]);
                    }
                }
                catch (Exception)
                {
                    // A malformed value stops at the first bad field. Settings applied before that
                    // field keep their saved values, and the rest keep their XAML defaults.
                    MessageBox.Show("Error reading default values from .ini", "Error reading file");
                }
            }


        }

        /// <summary>
        /// Sets the direction on every call but starts the timer only once, so repeated DragOver
        /// events near an edge neither restart nor stack ticks. Before Loaded the timer does not
        /// exist, and the call does nothing.
        /// </summary>
        private void StartAutoScroll(int direction)
        {
            if (_autoScrollTimer == null) return;
            _scrollDirection = direction;
            if (!_autoScrollTimer.IsEnabled)
                _autoScrollTimer.Start();
        }

        /// <summary>
        /// Setting the direction to 0 means any tick already queued scrolls nowhere.
        /// </summary>
        private void StopAutoScroll()
        {
            if (_autoScrollTimer == null) return;
            _scrollDirection = 0;
            if (_autoScrollTimer.IsEnabled)
                _autoScrollTimer.Stop();
        }

        /// <summary>
        /// Each tick scrolls one line in _scrollDirection. The first ScrollViewer in the grid's
        /// visual tree is the grid's own content scroller; if there is none, there is nothing to
        /// scroll and the timer stops.
        /// </summary>
        private void AutoScrollTimer_Tick(object sender, EventArgs e)
        {
            var sv = FindVisualChild<ScrollViewer>(SheetsViewsGrid);
            if (sv == null)
            {
                StopAutoScroll();
                return;
            }

            if (_scrollDirection < 0)
                sv.LineUp();
            else if (_scrollDirection > 0)
                sv.LineDown();

            // refresh the drop indicator while scrolling so it sticks to the mouse position
            if (_dropIndicator != null)
            {
                // Rows move under a still pointer while the grid scrolls, so the indicator is
                // recomputed from the current mouse position on every tick.
                var mousePos = Mouse.GetPosition(SheetsViewsGrid);
                UpdateDropIndicatorAt(mousePos);
            }
        }

        /// <summary>
        /// Finds the row under position and snaps the drop line to the nearer edge: above the row
        /// in its top half, below it in the bottom half. For a row whose top is at y 100 and whose
        /// height is 22, the midpoint is 111, so a pointer at 105 draws the line at 100 and one at
        /// 115 draws it at 122. Over no row, such as the header or blank space, the line follows
        /// the pointer. Callers must make sure _dropIndicator exists.
        /// </summary>
        private void UpdateDropIndicatorAt(Point position)
        {
            var row = GetDataGridRowUnderMouse(position);
            double targetY;
            if (row != null)
            {
                // Row top in grid coordinates, the same space used by position and the adorner.
                var rowTopLeft = row.TranslatePoint(new Point(0, 0), SheetsViewsGrid);
                double rowHeight = row.ActualHeight;

                if (position.Y < rowTopLeft.Y + rowHeight / 2)
                {
                    targetY = rowTopLeft.Y;
                    _insertBelow = false;
                }
                else
                {
                    targetY = rowTopLeft.Y + rowHeight;
                    _insertBelow = true;
                }
            }
            else
            {
                targetY = position.Y;
                _insertBelow = false;
            }

            _dropIndicator.UpdatePosition(targetY);
        }


        /// <summary>
        /// Only IsSelected affects SelectedCount, so other property changes on a row are ignored.
        /// </summary>
        private void SheetData_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName == nameof(SheetData.IsSelected))
                OnPropertyChanged(nameof(SelectedCount));
        }

        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Raises PropertyChanged for this window. SelectedCount is announced this way, and the
        /// XAML binding on it reaches the window through ElementName Root.
        /// </summary>
        protected void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
        /// <summary>
        /// Lists the names of schedules whose definition category is Sheets, for the Sheets on
        /// schedule source. Schedules with no definition, an invalid category or a blank name are
        /// skipped, and a failure on one schedule skips only that schedule.
        /// </summary>
        private void FillSchedulesOfSheetsCombobox()
        {
            List<string> NameList = new List<string>();
            FilteredElementCollector collector = new FilteredElementCollector(MyDoc).OfClass(typeof(ViewSchedule));
            foreach (var i in collector)
            {
                try
                {
                    ViewSchedule vs = i as ViewSchedule;
                    if (vs == null) continue;
                    if (vs.Definition == null) continue;

                    // Must be a Sheet schedule
                    var catId = vs.Definition.CategoryId;
                    if (catId == ElementId.InvalidElementId) continue;

                    // The ElementId of a built-in category carries its enum value, so comparing
                    // Value with the cast enum identifies sheet schedules.
                    if (catId.Value == (long)BuiltInCategory.OST_Sheets)
                    {
                        if (!string.IsNullOrWhiteSpace(vs.Name))
                            NameList.Add(vs.Name);
                    }
                }
                catch (Exception ex)
                {
                    string msg = ex.Message;
                }
            }

            // Sort A→Z (culture-ignore-case) and de-dup
            NameList = NameList
                .Distinct(StringComparer.CurrentCultureIgnoreCase)
                .OrderBy(n => n, StringComparer.CurrentCultureIgnoreCase)
                .ToList();

            // The names were de-duplicated ignoring case, keeping the first spelling, and sorted A
            // to Z. Selecting the first name raises SelectionChanged, which refills the grid only
            // when the list area is already visible.
            SheetScheduleNameComboBox.ItemsSource = NameList;
            if (NameList.Count > 0)
            {
                SheetScheduleNameComboBox.SelectedIndex = 0;
            }
        }
        /// <summary>
        /// Fills the print set combo with the names of all saved ViewSheetSet elements, sorted and
        /// de-duplicated like the schedule names, and selects the first.
        /// FillDataGridFromFormSelections and GetExportTasksFromSelectedOptions later find the set
        /// again by this name.
        /// </summary>
        private void FillPrintSetsCombobox()
        {
            List<string> NameList = new List<string>();
            FilteredElementCollector collector = new FilteredElementCollector(MyDoc).OfClass(typeof(ViewSheetSet));
            foreach (var i in collector)
            {
                try
                {
                    NameList.Add(i.Name);
                }
                catch (Exception ex)
                {
                    string msg = ex.Message;
                }
            }

            // Sort A→Z (culture-ignore-case) and de-dup
            NameList = NameList
                .Distinct(StringComparer.CurrentCultureIgnoreCase)
                .OrderBy(n => n, StringComparer.CurrentCultureIgnoreCase)
                .ToList();

            PrinSetNameComboBox.ItemsSource = NameList;
            if (NameList.Count > 0)
            {
                PrinSetNameComboBox.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Collects parameter names only from the first ViewSheet the collector returns; the break
        /// ends the loop after one sheet. Names that exist only on other sheets, or only on views,
        /// are therefore not offered. If reading the first sheet throws, the next sheet is tried.
        /// </summary>
        private void FillParameterColumnCombobox()
        {
            List<string> ParamNameList = new List<string>();
            FilteredElementCollector collector = new FilteredElementCollector(MyDoc).OfClass(typeof(ViewSheet));
            foreach (var i in collector)
            {
                try
                {

                    ViewSheet vs = i as ViewSheet;
                    if (vs == null) continue;

                    IEnumerable<Parameter> orderedParams = null;
                    orderedParams = vs.GetOrderedParameters(); // IList<Parameter> implements IEnumerable<Parameter>

                    foreach (Parameter p in orderedParams)
                    {
                        if (p?.Definition == null) continue;
                        string pname = p.Definition.Name;
                        if (!string.IsNullOrWhiteSpace(pname)) ParamNameList.Add(pname);
                    }
                    break;

                }
                catch (Exception ex)
                {
                    string msg = ex.Message;
                }
            }

            // Sort A→Z (culture-ignore-case) and de-dup
            ParamNameList = ParamNameList
                .Distinct(StringComparer.CurrentCultureIgnoreCase)
                .OrderBy(n => n, StringComparer.CurrentCultureIgnoreCase)
                .ToList();
            // Both lists start with an empty entry meaning no parameter. ParameterCombobox gets a
            // separate copy made before + Column is added. For parameters Drawn By and Sheet Name,
            // it shows empty, Drawn By, Sheet Name, while AddColumnCombobox shows + Column, empty,
            // Drawn By, Sheet Name.
            ParamNameList.Insert(0, "");
            List<string> ParamNameList1 = new List<string>();
            foreach (string s in ParamNameList)
            {
                ParamNameList1.Add(s);
            }
            ParameterCombobox.ItemsSource = ParamNameList1;
            ParamNameList.Insert(0, "+ Column");
            AddColumnCombobox.ItemsSource = ParamNameList;
            // Index 0 leaves the add-column box on + Column, which means no extra column, and the
            // parameter box on its empty entry.
            if (ParamNameList.Count > 0)
            {
                AddColumnCombobox.SelectedIndex = 0;
                ParameterCombobox.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Fills or clears the extra grid column from AddColumnCombobox. Choosing + Column or an
        /// empty entry clears AdditionalParameterValue on every row and removes the column. Any
        /// other choice is looked up by name on each row's element, which is found by parsing the
        /// ElementID text back into an id.
        /// </summary>
        private void FillAdditionalParameterValuesInTable()
        {
            string selected = AddColumnCombobox.SelectedValue?.ToString();
            bool clear = string.IsNullOrWhiteSpace(selected) || string.Equals(selected, "+ Column", StringComparison.OrdinalIgnoreCase);

            if (clear)
            {
                foreach (var item in MyListOfSheetsAndViews)
                    item.AdditionalParameterValue = null;

                // remove the temp column
                RemoveAdditionalColumnIfExists();
            }
            else
            {
                string paramName = selected;

                foreach (var item in MyListOfSheetsAndViews)
                {
                    string value = null;
                    // ElementID holds the id as text. A row whose id does not parse as a long, or
                    // whose element is gone, gets an empty value.
                    if (long.TryParse(item.ElementID, out long idInt))
                    {
                        Element e = MyDoc.GetElement(new ElementId(idInt));
                        if (e != null)
                        {
                            // LookupParameter matches by parameter name; if the element has no
                            // such parameter, the value stays empty.
                            Parameter p = e.LookupParameter(paramName);
                            if (p != null)
                            {
                                // prefer "display" value first
                                value = p.AsValueString();
                                // When there is no formatted value, the raw stored value is used
                                // instead: numbers in the current culture, strings as stored, and
                                // element ids as the referenced element's name, or empty for an
                                // invalid id.
                                if (string.IsNullOrEmpty(value))
                                {
                                    switch (p.StorageType)
                                    {
                                        case StorageType.Integer:
                                            value = p.AsInteger().ToString(CultureInfo.CurrentCulture); break;
                                        case StorageType.Double:
                                            value = p.AsDouble().ToString(CultureInfo.CurrentCulture); break;
                                        case StorageType.String:
                                            value = p.AsString(); break;
                                        case StorageType.ElementId:
                                            var id = p.AsElementId();
                                            value = id != ElementId.InvalidElementId ? MyDoc.GetElement(id)?.Name : string.Empty; break;
                                        default: value = string.Empty; break;
                                    }
                                }
                            }
                        }
                    }
                    // Empty rather than null, so every row has a cell value.
                    item.AdditionalParameterValue = value ?? string.Empty; // keep column width stable
                }

                // ensure the DataGrid has the dynamic column (reused across switches)
                var col = EnsureAdditionalColumnExists();
                // One column object is reused across choices and only its header changes. Sorting
                // uses the row property, not the header text.
                col.Header = paramName;              // update header each switch
                col.SortMemberPath = nameof(SheetData.AdditionalParameterValue);

                // Resetting widths to Auto lets every column re-measure for the new values.
                RefreshColumnWidths(SheetsViewsGrid);
            }
        }

        /// <summary>
        /// The extra parameter column, or null when none is shown.
        /// </summary>
        private DataGridTextColumn _additionalColumn;

        /// <summary>
        /// Returns the existing extra column while it is still in the grid's Columns. Otherwise it
        /// builds a new read-only column, bound one way to AdditionalParameterValue, and appends it
        /// as the last column.
        /// </summary>
        private DataGridTextColumn EnsureAdditionalColumnExists()
        {
            if (_additionalColumn != null && SheetsViewsGrid.Columns.Contains(_additionalColumn))
                return _additionalColumn;

            _additionalColumn = new DataGridTextColumn
            {
                Binding = new Binding(nameof(SheetData.AdditionalParameterValue)) { Mode = BindingMode.OneWay },
                Width = DataGridLength.Auto,
                IsReadOnly = true,
                SortMemberPath = nameof(SheetData.AdditionalParameterValue)
            };
            SheetsViewsGrid.Columns.Add(_additionalColumn);
            return _additionalColumn;
        }

        /// <summary>
        /// Removes the extra column and forgets it, so the next EnsureAdditionalColumnExists call
        /// builds a new one.
        /// </summary>
        private void RemoveAdditionalColumnIfExists()
        {
            if (_additionalColumn != null)
            {
                SheetsViewsGrid.Columns.Remove(_additionalColumn);
                _additionalColumn = null;
            }
        }

        /// <summary>
        /// Rebuilds the row list from the whole document: every printable sheet, then every
        /// printable view that is not a template. IDs in ElementsToIncludeFirst are placed at the
        /// top in their given order and are the only rows checked; all other rows follow unchecked.
        /// Passing null or an empty list leaves every row unchecked in the default order. The grid
        /// is then bound, scrolled to the top, re-measured and re-filtered.
        /// </summary>
        private void FillListOfSheetsAndViews(List<string> ElementsToIncludeFirst)
        {
            MyListOfSheetsAndViews.Clear();


            // Ordinal string set used for the selection step; ids are compared as exact text.
            HashSet<string> preferredIds = null;
            if (ElementsToIncludeFirst != null && ElementsToIncludeFirst.Count > 0)
                preferredIds = new HashSet<string>(ElementsToIncludeFirst, StringComparer.Ordinal);

            FilteredElementCollector collector = new FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_Sheets);
            foreach (var i in collector)
            {
                try
                {
                    ViewSheet e = i as ViewSheet;
                    // Sheets that cannot be printed get no row, so they can never be exported from
                    // the list. A sheet that fails while being read is skipped by the catch.
                    if (e.CanBePrinted)
                    {
                        SheetData item = new SheetData();   // <--- IMPORTANT
                        item.Name = e.Name;
                        item.SheetNumber = e.SheetNumber;
                        // Revision and collection names are null when the sheet has none, and the
                        // grid then shows an empty cell.
                        ElementId rev = e.GetCurrentRevision();
                        item.CurrentRevision = MyDoc.GetElement(rev)?.Name;
                        ElementId col = e.SheetCollectionId;
                        item.Collection = MyDoc.GetElement(col)?.Name;
                        // The id is kept as text; saving a print set and building the export parse
                        // it back with long.TryParse.
                        item.ElementID = e.Id.ToString();
                        // The literal Sheet is what FilterRow, the sort and the exported lists use
                        // to tell sheets from views.
                        item.ViewType = "Sheet";
                        MyListOfSheetsAndViews.Add(item);
                    }
                }
                catch (Exception ex)
                {
                    string msg = ex.Message;
                }
            }

            // Views go into the same list. Templates and unprintable views are left out. A view's
            // type name stands in for its sheet number so it displays and sorts by type, and its
            // revision and collection stay null.
            collector = new FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_Views);
            foreach (var i in collector)
            {
                try
                {
                    View e = i as View;
                    if (!e.IsTemplate)
                    {
                        if (e.CanBePrinted)
                        {
                            SheetData item = new SheetData();   // <--- IMPORTANT

                            item.Name = e.Name;
                            item.ElementID = e.Id.ToString();
                            item.ViewType = e.ViewType.ToString();
                            item.SheetNumber = item.ViewType;
                            MyListOfSheetsAndViews.Add(item);
                        }
                    }
                }
                catch (Exception ex)
                {
                    string msg = ex.Message;
                }
            }


            // Optional: fast lookup index for preferred IDs
            Dictionary<string, int> preferredIndex = null;
            // Maps each preferred id to its first position; a repeated id keeps the earlier
            // position.
            if (ElementsToIncludeFirst != null && ElementsToIncludeFirst.Count > 0)
            {
                // de-dup in case the array contains duplicates
                preferredIndex = new Dictionary<string, int>(ElementsToIncludeFirst.Count, StringComparer.Ordinal);
                for (int pri = 0; pri < ElementsToIncludeFirst.Count; pri++)
                {
                    var idStr = ElementsToIncludeFirst[pri];
                    if (!preferredIndex.ContainsKey(idStr))
                        preferredIndex[idStr] = pri;
                }
            }


            // snapshot + order
            var ordered = MyListOfSheetsAndViews
                .OrderBy(item =>
                {
                    // 0 = preferred item, 1 = others (so preferred packs to top)
                    return (preferredIndex != null && preferredIndex.ContainsKey(item.ElementID)) ? 0 : 1;
                })
                .ThenBy(item =>
                {
                    // Within preferred block, keep the order of ElementsToIncludeFirst
                    int prefPos;
                    // Non-preferred rows all get int.MaxValue here, so this key leaves them tied
                    // and the later keys decide their order.
                    if (preferredIndex != null && preferredIndex.TryGetValue(item.ElementID, out prefPos))
                        return prefPos;

                    // Non-preferred: no positional preference
                    return int.MaxValue;
                })
                .ThenBy(item => item.ViewType == "Sheet" ? 0 : 1)
                .ThenBy(item => item.SheetNumber)
                .ThenBy(item => item.Name)
                .ToList();

            // rebuild collection to reflect order
            MyListOfSheetsAndViews.Clear();
            // The sort ranks preferred rows first, by their position in ElementsToIncludeFirst,
            // then all sheets before all views, then SheetNumber and Name as text, so A-10 sorts
            // before A-9. With ElementsToIncludeFirst holding 305 and 120, those two rows lead in
            // that order. Re-adding into the same collection, rather than assigning a new one,
            // keeps existing bindings to MyListOfSheetsAndViews working.
            foreach (var x in ordered)
                MyListOfSheetsAndViews.Add(x);



            // 3) Selection and filter
            if (preferredIds != null && preferredIds.Count > 0)
            {
                // A row is checked exactly when its id was preferred. Every other row is
                // unchecked, including any that were checked before this rebuild.
                foreach (var item in MyListOfSheetsAndViews)
                {
                    item.IsSelected = preferredIds.Contains(item.ElementID);
                }
            }
            else
            {
                foreach (var item in MyListOfSheetsAndViews)
                {
                    item.IsSelected = false;
                }
            }

            // Binds the grid to the shared collection; the filter below is set on that
            // collection's default view.
            SheetsViewsGrid.ItemsSource = MyListOfSheetsAndViews;
            ResetDataGridScrollTop(SheetsViewsGrid);


            RefreshColumnWidths(SheetsViewsGrid);
            // Re-applies the Sheets/Views and search filter so the new rows respect the current
            // check boxes and search terms.
            UpdateDataGridFilter();
        }

        /// <summary>
        /// Returns the grid to its first row after a refill. The first pass runs at Loaded
        /// priority, after the new rows are laid out; it selects row 0 and scrolls it into view.
        /// The second pass, queued at the lower Background priority, then sets both scroll offsets
        /// to zero. Selecting row 0 also makes it the grid's highlighted row.
        /// </summary>
        public static void ResetDataGridScrollTop(DataGrid grid)
        {
            if (grid == null) return;
            grid.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Loaded, new Action(() => {
                grid.UpdateLayout();
                if (grid.Items.Count > 0)
                {
                    grid.SelectedIndex = 0;
                    grid.ScrollIntoView(grid.Items[0]);
                }

                // then force pixel offsets (covers non-virtualizing / variable heights)
                grid.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Background, new Action(() => {
                    var sv = FindVisualChild<ScrollViewer>(grid);
                    sv?.ScrollToVerticalOffset(0);
                    sv?.ScrollToHorizontalOffset(0);
                }));
            }));
        }


        // simple VisualTreeHelper search
        private static T FindVisualChild<T>(DependencyObject parent) where T : DependencyObject
        {
            // Depth-first search that returns the first descendant of type T, checking each child
            // before that child's own subtree. It returns null when parent is null or no match is
            // found.
            if (parent == null) return null;
            int count = VisualTreeHelper.GetChildrenCount(parent);
            for (int i = 0; i < count; i++)
            {
                var child = VisualTreeHelper.GetChild(parent, i);
                if (child is T t) return t;
                var res = FindVisualChild<T>(child);
                if (res != null) return res;
            }
            return null;
        }

        /// <summary>
        /// Setting Auto on every column drops sizes fixed by earlier content or by user resizing,
        /// so widths fit the current rows.
        /// </summary>
        private void RefreshColumnWidths(DataGrid grid)
        {
            foreach (var col in grid.Columns)
            {
                col.Width = DataGridLength.Auto;
            }
        }

        /// <summary>
        /// Checks the required inputs, builds the task list and passes it to the ribbon object
        /// together with the upload flag and save folder, then closes the dialog. The first check
        /// passes if any output is chosen, upload included. The second mirrors the red-border
        /// fields and requires the shared name only when a combined file is wanted.
        /// </summary>
        private void ExportButton_Click(object sender, RoutedEventArgs e)
        {

            if (UploadToPCTCheckbox.IsChecked != true && CombinedFileCheckBox.IsChecked != true && IndividualFilesCheckBox.IsChecked != true)
            {
                MessageBox.Show("Select either Combined or Individual PDFs in the File Save Options.", "Required Fields");
                return;
            }

            if (IndividualCustomText.Text.Length < 1 || CombinedCustomText.Text.Length < 1 || SaveLocationTextBox.Text.Length < 1 || (SharedFileNameTextBox.Text.Length < 1 && CombinedFileCheckBox.IsChecked == true))
            {
                MessageBox.Show("Complete all required fields marked with red borders.", "Required Fields");
                return;
            }
            var export = GetExportTasksFromSelectedOptions();

            // All exporting happens in PrintAndExportViews after this call; the dialog itself
            // writes no PDF.
            GlobalReceivedRibbon.PrintAndExportViews(MyUIApp, export, (bool)UploadToPCTCheckbox.IsChecked, SaveLocationTextBox.Text);

            Close();
        }

        /// <summary>
        /// Records where a possible drag begins. Presses on scroll bar parts or on a row check box
        /// return early with _draggedItem null, so scrolling and checking never start a drag.
        /// </summary>
        private void SheetsViewsGrid_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            _startPoint = e.GetPosition(null);
            _draggedItem = null;

            var hitOrig = e.OriginalSource as DependencyObject;

            // If the user clicked the horizontal scrollbar (or any child of it),
            // do nothing and let WPF handle scrolling.
            if (IsOnScrollBar(hitOrig)) return;

            if (IsOnCheckBox(hitOrig)) return;

            // ContainerFromElement finds the row for elements in the grid's item hierarchy.
            // Walking up the visual tree covers presses it does not resolve.
            var row = ItemsControl.ContainerFromElement(SheetsViewsGrid, e.OriginalSource as DependencyObject) as DataGridRow
                      ?? FindVisualParent<DataGridRow>(e.OriginalSource as DependencyObject);
            if (row is not null)
            {
                _draggedItem = row.Item;
            }
        }
        /// <summary>
        /// Starts a drag once the pointer moves past the system drag distance with the left button
        /// held. Pending edits are committed first so a half-edited cell does not block the
        /// reorder.
        /// </summary>
        private void SheetsViewsGrid_PreviewMouseMove(object sender, MouseEventArgs e)
        {
            if (e.LeftButton != MouseButtonState.Pressed || _draggedItem == null)
                return;

            var diff = _startPoint - e.GetPosition(null);
            if (Math.Abs(diff.X) > SystemParameters.MinimumHorizontalDragDistance ||
                Math.Abs(diff.Y) > SystemParameters.MinimumVerticalDragDistance)
            {
                SheetsViewsGrid.CommitEdit(DataGridEditingUnit.Cell, true);
                SheetsViewsGrid.CommitEdit(DataGridEditingUnit.Row, true);

                // Turn off sorting so the grid's sort doesn't override the dragged order
                var view = CollectionViewSource.GetDefaultView(SheetsViewsGrid.ItemsSource);
                // When a column sort is active, the sorted order is copied into
                // MyListOfSheetsAndViews and the sort is removed. The list shown is then the list
                // the drop indexes into, and the dragged order is not re-sorted afterwards.
                if (view.SortDescriptions.Count > 0)
                {
                    var sortedItems = view.Cast<SheetData>().ToList();
                    // Rows hidden by the filter are kept, after the visible ones, in their list order.
                    sortedItems.AddRange(MyListOfSheetsAndViews.Where(x => !sortedItems.Contains(x)).ToList());

                    MyListOfSheetsAndViews.Clear();
                    foreach (var i in sortedItems)
                        MyListOfSheetsAndViews.Add(i);

                    view.SortDescriptions.Clear(); // remove all sorting
                }

                // Drags every highlighted row when the pressed row is among them; otherwise only
                // the pressed row.
                var items = GetItemsToDrag(_draggedItem);
                if (items.Count == 0) return;

                var dataObj = new DataObject();
                // The list is stored under a string name and under its type. DragOver and Drop
                // accept either form, and also a single SheetData.
                dataObj.SetData("SheetDataList", items);
                dataObj.SetData(typeof(List<SheetData>), items);

                // Blocks until the drop or cancel, so the drop handler has already reordered the
                // list when this returns.
                DragDrop.DoDragDrop(SheetsViewsGrid, dataObj, DragDropEffects.Move);
            }
        }

        /// <summary>
        /// Accepts only SheetData payloads; anything else shows the no-drop cursor and stops
        /// auto-scroll. For accepted data, it places the drop line and decides whether to
        /// auto-scroll.
        /// </summary>
        private void SheetsViewsGrid_DragOver(object sender, DragEventArgs e)
        {
            bool hasPlural = e.Data.GetDataPresent("SheetDataList") || e.Data.GetDataPresent(typeof(List<SheetData>));
            bool hasSingle = e.Data.GetDataPresent(typeof(SheetData));

            if (!hasPlural && !hasSingle)
            {
                e.Effects = DragDropEffects.None;
                e.Handled = true;
                StopAutoScroll();
                return;
            }

            e.Effects = DragDropEffects.Move;
            e.Handled = true;

            // lazily create the adorner layer + indicator once
            if (_adornerLayer == null)
            {
                // The layer is looked up on the first DragOver of each drag. If the grid has no
                // adorner layer, no indicator is created and the handler returns below.
                _adornerLayer = AdornerLayer.GetAdornerLayer(SheetsViewsGrid);
                if (_adornerLayer != null)
                {
                    _dropIndicator = new DropIndicatorAdorner(SheetsViewsGrid);
                    _adornerLayer.Add(_dropIndicator);
                }
            }
            if (_dropIndicator == null)
                return;

            // update the indicator position using the same helper as the auto-scroll timer uses.
            var position = e.GetPosition(SheetsViewsGrid);
            UpdateDropIndicatorAt(position);

            // autoscroll: if mouse is near top/bottom and there is more content in that direction, start scrolling
            var sv = FindVisualChild<ScrollViewer>(SheetsViewsGrid);
            if (sv != null)
            {
                // Scrolls up only near the top when there is content above, and down only near the
                // bottom when there is content below. For a grid 400 pixels high, the down zone
                // starts at y 376.
                bool canScrollUp = position.Y <= AutoScrollEdgeThreshold && sv.VerticalOffset > 0;
                bool canScrollDown = position.Y >= SheetsViewsGrid.ActualHeight - AutoScrollEdgeThreshold && sv.VerticalOffset < sv.ScrollableHeight;

                if (canScrollUp)
                    StartAutoScroll(-1);
                else if (canScrollDown)
                    StartAutoScroll(1);
                else
                    StopAutoScroll();
            }
        }

        /// <summary>
        /// Works out the insertion index from the drop point, removes the dragged rows and
        /// reinserts them there as one block, then highlights them and scrolls the first into view.
        /// </summary>
        private void SheetsViewsGrid_Drop(object sender, DragEventArgs e)
        {
            StopAutoScroll();
            // The indicator is removed first so it does not remain after any of the early returns
            // below.
            if (_dropIndicator != null && _adornerLayer != null)
            {
                _adornerLayer.Remove(_dropIndicator);
                _dropIndicator = null;
                _adornerLayer = null;
            }
            // Tries the named list, then the typed list, then a single row, matching what DragOver
            // accepts.
            List<SheetData> draggedItems = null;
            if (e.Data.GetDataPresent("SheetDataList"))
                draggedItems = e.Data.GetData("SheetDataList") as List<SheetData>;
            else if (e.Data.GetDataPresent(typeof(List<SheetData>)))
                draggedItems = e.Data.GetData(typeof(List<SheetData>)) as List<SheetData>;
            else if (e.Data.GetDataPresent(typeof(SheetData)))
                draggedItems = new List<SheetData> { (SheetData)e.Data.GetData(typeof(SheetData)) };

            if (draggedItems == null || draggedItems.Count == 0)
            {
                _draggedItem = null;
                return;
            }

            // target index based on drop Y
            var position = e.GetPosition(SheetsViewsGrid);
            var row = GetDataGridRowUnderMouse(position);
            int newIndex;
            // Uses the same half-row rule as the drop line: the upper half inserts before the row,
            // the lower half after it. A drop over no row appends at the end.
            if (row != null)
            {
                var rowTopLeft = row.TranslatePoint(new Point(0, 0), SheetsViewsGrid);
                double rowHeight = row.ActualHeight;
                int index = MyListOfSheetsAndViews.IndexOf((SheetData)row.Item);
                newIndex = (position.Y < rowTopLeft.Y + rowHeight / 2) ? index : index + 1;
            }
            else newIndex = MyListOfSheetsAndViews.Count;

            // current indices (ascending) for all dragged items; exclude -1
            var oldIndices = draggedItems
                .Select(item => MyListOfSheetsAndViews.IndexOf(item))
                .Where(i => i >= 0)
                .OrderBy(i => i)
                .ToList();

            // Dragged rows not found in the list give -1 and were excluded above; with none left,
            // there is nothing to move.
            if (oldIndices.Count == 0)
            {
                _draggedItem = null;
                return;
            }

            // how many of the dragged items are currently ABOVE the target
            // these will shift the insertion point up by that many
            int removedAbove = oldIndices.Count(i => i < newIndex);

            // Each dragged row above the target shifts the target up by one once it is removed.
            // For rows A B C D E, with B and D dragged onto the lower half of E, newIndex is 5.
            // Both old indices, 1 and 3, lie above it, so the block goes in at 3, giving A C E B
            // D.
            int adjustedIndex = newIndex - removedAbove;

            // clamp to valid range
            adjustedIndex = Math.Max(0, Math.Min(adjustedIndex, MyListOfSheetsAndViews.Count));

            // remove from highest to lowest so lower indices stay valid during removals
            foreach (int i in oldIndices.OrderByDescending(i => i))
                MyListOfSheetsAndViews.RemoveAt(i);

            // insert at the adjusted target; keep them contiguous and preserve order
            int insertAt = adjustedIndex;
            // Rows are inserted in draggedItems order. For a multi-row drag, that is the grid's
            // SelectedItems order rather than their old list order.
            foreach (var item in draggedItems)
                MyListOfSheetsAndViews.Insert(insertAt++, item);

            // Re-selecting the moved rows lets another drag pick up the same block.
            SheetsViewsGrid.SelectedItems.Clear();
            foreach (var item in draggedItems)
                SheetsViewsGrid.SelectedItems.Add(item);

            if (draggedItems.Count > 0)
                SheetsViewsGrid.ScrollIntoView(draggedItems.First());

            _draggedItem = null;
        }

        /// <summary>
        /// Leaving the grid stops auto-scroll and removes the indicator; the next DragOver creates
        /// a new one.
        /// </summary>
        private void SheetsViewsGrid_DragLeave(object sender, DragEventArgs e)
        {
            StopAutoScroll();
            if (_dropIndicator != null && _adornerLayer != null)
            {
                _adornerLayer.Remove(_dropIndicator);
                _dropIndicator = null;
                _adornerLayer = null;
            }
        }
        /// <summary>
        /// Hit-tests at position, in grid coordinates, and walks up to the owning row. It returns
        /// null over the header, over blank space or over anything outside a row.
        /// </summary>
        private DataGridRow GetDataGridRowUnderMouse(Point position)
        {
            var hitTestResult = VisualTreeHelper.HitTest(SheetsViewsGrid, position);
            if (hitTestResult == null) return null;

            DependencyObject current = hitTestResult.VisualHit;
            while (current != null && !(current is DataGridRow))
                current = VisualTreeHelper.GetParent(current);

            return current as DataGridRow;
        }

        /// <summary>
        /// Walks up from child, including child itself, to the first ancestor of type T. GetParent
        /// throws for elements that are not visuals, such as text runs inside a TextBlock, and that
        /// ends the search with null.
        /// </summary>
        private static T FindVisualParent<T>(DependencyObject child) where T : DependencyObject
        {
            while (child != null)
            {
                if (child is T parent) return parent;

                try
                {
                    child = VisualTreeHelper.GetParent(child);
                }
                catch
                {
                    return null;
                }
            }
            return null;
        }

        /// <summary>
        /// True for presses anywhere inside a scroll bar, including its thumb and repeat buttons.
        /// </summary>
        private static bool IsOnScrollBar(DependencyObject d)
        {
            return FindVisualParent<System.Windows.Controls.Primitives.ScrollBar>(d) != null
                   || FindVisualParent<System.Windows.Controls.Primitives.Thumb>(d) != null
                   || FindVisualParent<System.Windows.Controls.Primitives.RepeatButton>(d) != null;
        }
        /// <summary>
        /// True for presses inside a check box, such as those in the row check box column.
        /// </summary>
        private static bool IsOnCheckBox(DependencyObject d)
        {
            return FindVisualParent<System.Windows.Controls.CheckBox>(d) != null;
        }


        /// <summary>
        /// Fires once after typing pauses. Stopping the timer keeps it from repeating, and the
        /// parsed terms are stored before the filter is re-applied.
        /// </summary>
        private void SearchTimer_Tick(object sender, EventArgs e)
        {
            searchTimer.Stop();
            // ParseTerms splits on whitespace, lowercases each term and removes duplicates, so "
            // A-1  level a-1" becomes a-1 and level.
            _activeTerms = ParseTerms(SearchTextBox.Text ?? string.Empty);
            UpdateDataGridFilter();

        }

        /// <summary>
        /// Row filter for the grid's default view. Sheet rows are hidden when the list's Sheets box
        /// is unchecked, and all other rows when Views is unchecked. The remaining rows must
        /// contain every search term. Because CombineFields includes true or false for the check
        /// box, searching for true shows only checked rows.
        /// </summary>
        private bool FilterRow(object obj)
        {
            var item = obj as SheetData;
            // Items that are not SheetData are always shown.
            if (item == null) return true;

            if (item.ViewType == "Sheet" && SelectSheetsCheckBox.IsChecked == false)
                return false;
            if (item.ViewType != "Sheet" && SelectViewsAllCheckBox.IsChecked == false)
                return false;

            // With no terms, the check boxes alone decide.
            if (_activeTerms.Length == 0) return true;

            // Build a joined searchable string
            var haystack = CombineFields(item);

            // AND semantics: row must contain every term
            foreach (var term in _activeTerms)
            {
                if (!haystack.Contains(term)) return false;
            }
            return true;
        }

        // split on whitespace
        private static string[] ParseTerms(string input)
        {
            // simple tokenizer; lowercase; dedupe
            return System.Text.RegularExpressions.Regex
                .Split(input ?? string.Empty, @"\s+")
                .Where(t => !string.IsNullOrWhiteSpace(t))
                .Select(t => t.Trim().ToLowerInvariant())
                .Distinct()
                .ToArray();
        }
        /// <summary>
        /// Clearing the text also raises TextChanged, which restarts the debounce timer.
        /// The search terms are emptied and FilterRow is applied again at once, so the
        /// Sheets/Views boxes keep applying.
        /// </summary>
        private void ClearSearch_Click(object sender, RoutedEventArgs e)
        {
            SearchTextBox.Clear();
            SearchTextBox.Focus();

            // refresh your collection view filter so results update
            _activeTerms = Array.Empty<string>();
            UpdateDataGridFilter();
        }

        /// <summary>
        /// Setting Filter to null shows every row, and Refresh rebuilds the view.
        /// </summary>
        private void ResetGridFilter()
        {
            var view = System.Windows.Data.CollectionViewSource.GetDefaultView(SheetsViewsGrid.ItemsSource);
            if (view != null)
            {
                view.Filter = null;
                view.Refresh();
            }
        }



        /// <summary>
        /// Lowercased search terms from the last debounce tick. It starts empty, so every row
        /// passes the search part of FilterRow.
        /// </summary>
        private string[] _activeTerms = Array.Empty<string>();
        /// <summary>
        /// Joins the checked flag and every displayed text field with " | " and lowercases the
        /// result, to match the lowercased terms. ElementID is not included, so ids cannot be
        /// searched; the extra parameter column value is included.
        /// </summary>
        private static string CombineFields(SheetData r)
        {
            const string sep = " | ";
            var s =
                string.Join(sep,
                    r.IsSelected ? "true" : "false",
                    r.SheetNumber ?? string.Empty,
                    r.Name ?? string.Empty,
                    r.CurrentRevision ?? string.Empty,
                    r.ViewType ?? string.Empty,
                    r.Collection ?? string.Empty,
                    r.AdditionalParameterValue ?? string.Empty);
            return s.ToLowerInvariant();
        }
        /// <summary>
        /// Fills the grid for whichever source radio button is checked. Select from list shows
        /// every sheet and view and checks all rows still visible; with Views unchecked, that means
        /// all sheets. Print set and schedule modes find the chosen element by name, set the
        /// Sheets/Views boxes to match its contents, and load the list with its members first and
        /// checked. The other radio buttons do nothing here.
        /// </summary>
        private void FillDataGridFromFormSelections()
        {
            if (DoneInitializing == false) return;

            // Check for multi-seleciton
            if ((bool)SelectSheetsViewsRadioButton.IsChecked)
            {
                // Sets the filter boxes before filling, so the filter applied at the end of
                // FillListOfSheetsAndViews already hides views.
                SelectSheetsCheckBox.IsChecked = true;
                SelectViewsAllCheckBox.IsChecked = false;

                FillListOfSheetsAndViews(null);
                FillAdditionalParameterValuesInTable();

                // EnumerateAllRows reads the grid's filtered Items, so only the visible sheet rows
                // are checked.
                var allRows = EnumerateAllRows().ToList();
                SetIsChecked(allRows, true);
            }
            // Check print set
            else if ((bool)PrintSetNamedRadioButton.IsChecked)
            {
                bool sheetsPresent = false;
                bool viewsPresent = false;

                ViewSheetSet selectedSet = null;
                // The set is matched by exact name against the combo's selected text.
                FilteredElementCollector collector = new FilteredElementCollector(MyDoc).OfClass(typeof(ViewSheetSet));
                foreach (var i in collector)
                {
                    try
                    {
                        if (i.Name == PrinSetNameComboBox.SelectedValue.ToString())
                        {
                            selectedSet = i as ViewSheetSet;
                            break;
                        }
                    }
                    catch (Exception ex)
                    {
                        string msg = ex.Message;
                    }
                }
                if (selectedSet != null)
                {
                    // OrderedViewList keeps the set's order, so FillListOfSheetsAndViews lists the
                    // set's members first, in that order.
                    var views = selectedSet.OrderedViewList; // IList<View>, includes sheets & views
                    List<string> views1 = new List<string>();
                    foreach (View e in views)
                    {
                        if (e == null) continue; // just in case
                        views1.Add(e.Id.ToString());
                        if (e is ViewSheet)
                        {
                            sheetsPresent = true;
                        }
                        else
                        {
                            viewsPresent = true;
                        }
                    }
                    // Each filter box is checked only if the set holds that kind of item, so a
                    // sheets-only set hides views in the list.
                    SelectSheetsCheckBox.IsChecked = sheetsPresent;
                    SelectViewsAllCheckBox.IsChecked = viewsPresent;

                    FillListOfSheetsAndViews(views1);
                    FillAdditionalParameterValuesInTable();
                }
                else
                {
                    MessageBox.Show("Print Set did not return any items.", "Print Set Error");
                }
            }
            // Check schedule of sheets
            else if ((bool)SheetsOnScheduleRadioButton.IsChecked)
            {
                View selectedView = null;
                FilteredElementCollector collector = new FilteredElementCollector(MyDoc).OfClass(typeof(ViewSchedule));
                foreach (var i in collector)
                {
                    try
                    {
                        if (i.Name == SheetScheduleNameComboBox.SelectedValue.ToString())
                        {
                            selectedView = i as View;
                            break;
                        }
                    }
                    catch (Exception ex)
                    {
                        string msg = ex.Message;
                    }
                }
                if (selectedView != null)
                {
                    // Grab the sheets of this schedule if it's a schedule of sheets
                    List<ViewSheet> views = new List<ViewSheet>();
                    // Collecting with the schedule's view id gathers the elements shown in that
                    // schedule.
                    collector = new FilteredElementCollector(MyDoc, selectedView.Id);
                    foreach (var i in collector)
                    {
                        try
                        {
                            views.Add(i as ViewSheet);
                        }
                        catch (Exception ex)
                        {
                            string msg = ex.Message;
                        }
                    }
                    // Sorted by sheet number, so the schedule's sheets lead the list in number
                    // order rather than schedule order.
                    views = views.OrderBy(e => e.SheetNumber).ToList();
                    SelectSheetsCheckBox.IsChecked = true;
                    SelectViewsAllCheckBox.IsChecked = false;

                    List<string> views1 = new List<string>();
                    foreach (ViewSheet v in views)
                    {
                        views1.Add(v.Id.ToString());
                    }
                    FillListOfSheetsAndViews(views1);
                    FillAdditionalParameterValuesInTable();
                }
                else
                {
                    MessageBox.Show("Schedule did not return any items.", "Schedule Error");
                }
            }
        }

        /// <summary>
        /// Toggling the list's Sheets or Views box re-applies FilterRow, so matching rows appear or
        /// vanish at once; their check state is kept.
        /// </summary>
        private void SelectSheetsCheckBox_Checked(object sender, RoutedEventArgs e)
        {
            UpdateDataGridFilter();
        }

        private void SelectSheetsCheckBox_Unchecked(object sender, RoutedEventArgs e)
        {
            UpdateDataGridFilter();
        }

        private void SelectViewsAllCheckBox_Checked(object sender, RoutedEventArgs e)
        {
            UpdateDataGridFilter();
        }

        private void SelectViewsAllCheckBox_Unchecked(object sender, RoutedEventArgs e)
        {
            UpdateDataGridFilter();
        }
        /// <summary>
        /// Sets FilterRow on the default view of ItemsSource, and assigning Filter refreshes the
        /// view. Nothing happens before the grid has rows or before the constructor finishes.
        /// </summary>
        private void UpdateDataGridFilter()
        {
            if (DoneInitializing == false) return;

            if (SheetsViewsGrid.ItemsSource != null)
            {
                var view = CollectionViewSource.GetDefaultView(SheetsViewsGrid.ItemsSource);
                view.Filter = new Predicate<object>(FilterRow); // Apply the filter
            }
        }

        /// <summary>
        /// Loads the list for the current source and opens the list area. Marking the event handled
        /// stops the click from going further.
        /// </summary>
        private void ShowPrintSetListLabel_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            FillDataGridFromFormSelections();
            IsListAreaVisible = true;
            e.Handled = true;
        }

        private void ShowScheduledSheetsListLabel_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            FillDataGridFromFormSelections();
            IsListAreaVisible = true;
            e.Handled = true;
        }

        /// <summary>
        /// Choosing Select from list fills the grid with every sheet and view and opens the list
        /// area.
        /// </summary>
        private void SelectSheetsViewsRadioButton_Checked(object sender, RoutedEventArgs e)
        {
            FillDataGridFromFormSelections();
            IsListAreaVisible = true;
        }

        /// <summary>
        /// The other source radio buttons close the list area without clearing the rows. Hiding it
        /// also changes what is exported, because GetExportTasksFromSelectedOptions takes checked
        /// rows only while the grid is visible.
        /// </summary>
        private void OtherRadio_Checked(object sender, RoutedEventArgs e)
        {
            IsListAreaVisible = false;
        }

        /// <summary>
        /// Items is the view after filtering and sorting, so Check All and Check None touch only
        /// the rows currently shown. Hidden rows keep their state and are still exported if
        /// checked.
        /// </summary>
        private IEnumerable<SheetData> EnumerateAllRows()
        {
            // SheetsViewsGrid.ItemsSource is MyListOfSheetsAndViews
            return SheetsViewsGrid.Items.OfType<SheetData>();
        }

        private void SetIsChecked(IEnumerable<SheetData> rows, bool newValue)
        {
            foreach (var item in rows)
                item.IsSelected = newValue;
        }
        private void CheckAllLabel_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            var allRows = EnumerateAllRows().ToList();
            SetIsChecked(allRows, true);
        }
        private void CheckNoneLabel_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            var allRows = EnumerateAllRows().ToList();
            SetIsChecked(allRows, false);
        }

        /// <summary>
        /// Check Selected and Uncheck Selected act on the highlighted rows, which clicks and
        /// drag-and-drop set, not on the check boxes.
        /// </summary>
        private void CheckSelectedLabel_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            var selectedRows = SheetsViewsGrid.SelectedItems.Cast<object>().OfType<SheetData>().ToList();
            SetIsChecked(selectedRows, true);
        }

        private void UncheckSelectedLabel_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            var selectedRows = SheetsViewsGrid.SelectedItems.Cast<object>().OfType<SheetData>().ToList();
            SetIsChecked(selectedRows, false);
        }

        /// <summary>
        /// For a pressed row inside the highlighted set, the whole set is returned in selection
        /// order. Otherwise only the pressed row is returned, and an empty list for anything that
        /// is not a SheetData.
        /// </summary>
        private List<SheetData> GetItemsToDrag(object clickedItem)
        {
            // return selected items if clicked row is selected, else the clicked row
            if (clickedItem is SheetData sd)
            {
                var selected = SheetsViewsGrid.SelectedItems.Cast<object>().OfType<SheetData>().ToList();
                if (selected.Contains(sd)) return selected;
                return new List<SheetData> { sd };
            }
            return new List<SheetData>();
        }

        /// <summary>
        /// Restarting the timer on each change delays filtering until 500 ms after the last
        /// keystroke.
        /// </summary>
        private void SearchTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            searchTimer.Stop();
            searchTimer.Start(); // Reset debounce timer
        }

        /// <summary>
        /// Refills only when the print-set source is active and the list is open; otherwise the new
        /// name is used later by Show List or by the export.
        /// </summary>
        private void PrinSetNameComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if ((bool)PrintSetNamedRadioButton.IsChecked)
            {
                if (IsListAreaVisible)
                {
                    FillDataGridFromFormSelections();
                }
            }
        }

        /// <summary>
        /// Refills whenever the list is open. FillDataGridFromFormSelections then uses whichever
        /// source radio button is checked.
        /// </summary>
        private void SheetScheduleNameComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (IsListAreaVisible)
            {
                FillDataGridFromFormSelections();
            }
        }


        /// <summary>
        /// Used as a FilterEventArgs handler, it accepts only checked rows. Items that are not
        /// SheetData keep their default acceptance.
        /// </summary>
        private void MyIsSelectedFilterHandler(object sender, FilterEventArgs e)
        {
            var item = e.Item as SheetData;
            if (item != null)
            {
                e.Accepted = item.IsSelected;
            }
        }

        /// <summary>
        /// Saves the checked rows, in list order, as a print set. The name prompt defaults to the
        /// current set's name in print-set mode. An empty answer, which is also what the prompt
        /// returns on Cancel, stops without saving. An existing set with that name is overwritten;
        /// otherwise a new set is created. All of this happens in one transaction, after which the
        /// combo is refreshed and pointed at the set.
        /// </summary>
        private void SaveAsPrintSetLabel_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            List<ElementId> ViewIDList = new List<ElementId>();
            foreach (var row in MyListOfSheetsAndViews)
            {
                if (row.IsSelected)
                {
                    // Rows whose id text does not parse are skipped.
                    if (long.TryParse(row.ElementID, out long idInt))
                    {
                        ElementId id = new ElementId(idInt);
                        ViewIDList.Add(id);
                    }
                }
            }

            if (ViewIDList == null || ViewIDList.Count < 1)
            {
                MessageBox.Show("No Selected Sheets.  Print set not saved.", "No Selected Sheets");
                return;
            }

            string currentName = "";
            if ((bool)PrintSetNamedRadioButton.IsChecked)
                currentName = PrinSetNameComboBox.SelectedValue?.ToString() ?? "";

            string Name = Microsoft.VisualBasic.Interaction.InputBox("New print set name: ", "Print Set Name", currentName);
            if (Name == "")
            {
                MessageBox.Show("Print set not saved.", "Cancelled");
                return;
            }
            try
            {
                // Changing print settings and saved sets modifies the document, so the work runs
                // inside a transaction. An exception before Commit leaves the transaction
                // uncommitted, it is rolled back on disposal, and the message is shown.
                using (var tx = new Transaction(MyDoc, "Save Print Set"))
                {
                    tx.Start();

                    List<View> viewIDList1 = new List<View>();
                    foreach (var id in ViewIDList)
                    {
                        // Ids that no longer resolve to a view are dropped.
                        var v = MyDoc.GetElement(id) as View;
                        if (v != null)
                        {
                            viewIDList1.Add(v);
                        }
                    }
                    IReadOnlyList<View> viewsarray = viewIDList1.AsReadOnly();

                    PrintManager pm = MyDoc.PrintManager;
                    // ViewSheetSetting is used with the Select print range, so that range is set
                    // first.
                    pm.PrintRange = PrintRange.Select;
                    ViewSheetSetting vss = pm.ViewSheetSetting;

                    ViewSheetSet CurrentPrintSet = null;
                    List<string> NameList = new List<string>();
                    FilteredElementCollector collector = new FilteredElementCollector(MyDoc).OfClass(typeof(ViewSheetSet));
                    foreach (var i in collector)
                    {
                        try
                        {
                            if (Name == i.Name)
                            {
                                CurrentPrintSet = i as ViewSheetSet;
                                break;
                            }
                        }
                        catch (Exception ex)
                        {
                            string msg = ex.Message;
                        }
                    }

                    // Making an existing set current lets Save overwrite it in place. For a new
                    // name, the in-session set is edited and then stored with SaveAs.
                    if (CurrentPrintSet != null)
                    {
                        vss.CurrentViewSheetSet = CurrentPrintSet;
                    }
                    IViewSheetSet viewSheetSettingCurrent = vss.CurrentViewSheetSet;
                    // IsAutomatic is cleared before OrderedViewList is assigned, and the list
                    // gives the set the same order as the grid.
                    viewSheetSettingCurrent.IsAutomatic = false;
                    viewSheetSettingCurrent.OrderedViewList = viewsarray;

                    if (CurrentPrintSet != null)
                    {
                        vss.Save();
                    }
                    else
                    {
                        vss.SaveAs(Name);
                    }
                    tx.Commit();
                    MessageBox.Show("Print Set Saved", "Saved");
                    // Refilling selects the first name, then the saved name is selected. In
                    // print-set mode with the list open, each of these selection changes refills
                    // the grid.
                    FillPrintSetsCombobox();
                    PrinSetNameComboBox.SelectedValue = Name;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Save error");
            }

        }

        /// <summary>
        /// Copies the rows the grid currently shows, in the order shown: only the checked ones if
        /// any are checked, otherwise all of them. The same rows go onto the clipboard as
        /// tab-separated text, CSV and an HTML table, with the extra parameter column appended when
        /// one is chosen.
        /// </summary>
        private void CopyListToClipboardLabel_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            // Respect current grid sort, if any
            var view = CollectionViewSource.GetDefaultView(SheetsViewsGrid.ItemsSource);
            // Enumerating the default view applies the current filter and sort, so hidden rows are
            // never copied.
            var all = view.Cast<SheetData>().ToList();

            // Only checked rows if any are checked, otherwise all rows
            var selected = all.Where(x => x.IsSelected).ToList();
            var rows = (selected.Count > 0) ? selected : all;

            // Include dynamic column (if any)
            string dynHeader = null;
            // Passing null when no real parameter is chosen keeps the extra column out of every
            // format.
            if (AddColumnCombobox.SelectedValue != null && !string.IsNullOrWhiteSpace(AddColumnCombobox.SelectedValue.ToString()) && AddColumnCombobox.SelectedValue.ToString() != "+ Column")
            {
                dynHeader = AddColumnCombobox.SelectedValue.ToString();
            }

            // Build three clipboard flavors
            string tsv = ToTsv(rows, dynHeader);
            string csv = ToCsv(rows, dynHeader);
            string html = BuildHtmlTable(rows, dynHeader);
            string cfHtml = BuildCfHtml(html, "Sheets/Views");

            // One DataObject carries every format, so each target application can pick the one it
            // reads best.
            var data = new DataObject();
            // Text for plain textarea/Notepad
            data.SetData(DataFormats.UnicodeText, tsv);
            data.SetData(DataFormats.Text, tsv);
            // CSV for Notepad/VS Code/browsers (retarget during paste if needed)
            data.SetData(DataFormats.CommaSeparatedValue, csv);
            data.SetData("Csv", csv);

            // CSV again as UTF-8 stream
            var csvBytes = Encoding.UTF8.GetBytes(csv);
            using (var ms = new MemoryStream(csvBytes))
            {
                // make a new MemoryStream because DataObject will hold onto it
                var dataStream = new MemoryStream(ms.ToArray());
                data.SetData(DataFormats.CommaSeparatedValue, dataStream, false); // autoConvert=false
            }

            // HTML for Word/Outlook (true tables)
            data.SetData(DataFormats.Html, cfHtml);

            // The count is shown only after the clipboard call succeeds; a final clipboard failure
            // throws before this line.
            TrySetClipboard(data);
            MessageBox.Show($"{rows.Count} row(s) copied. Paste into Excel, Outlook, etc.", "Copied", MessageBoxButton.OK, MessageBoxImage.Information);
        }


        /// <summary>
        /// Retries while another process holds the clipboard: five attempts 50 ms apart, about 250
        /// ms at most. A last unguarded call follows, and its exception reaches the caller.
        /// </summary>
        private static void TrySetClipboard(DataObject data)
        {
            const int attempts = 5;
            for (int i = 0; i < attempts; i++)
            {
                try
                {
                    Clipboard.SetDataObject(data, true); // copy and keep after app closes
                    return;
                }
                catch
                {
                    // another app may have the clipboard open; try again
                    System.Threading.Thread.Sleep(50);
                }
            }
            // final attempt throw to surface error
            Clipboard.SetDataObject(data, true);

        }

        // Wrap HTML in the official CF_HTML header. (Needed for Word/Excel to treat it as a table)
        private static string BuildCfHtml(string htmlFragment, string title = null)
        {
            // The fragment must be surrounded by StartFragment / EndFragment markers.
            string htmlHead = "<!DOCTYPE html><html><head><meta charset=\"utf-8\">"
                              + (title != null ? "<title>" + WebUtility.HtmlEncode(title) + "</title>" : "")
                              + "</head><body><!--StartFragment-->";
            string htmlFoot = "<!--EndFragment--></body></html>";

            // The StartFragment and EndFragment markers sit directly before and after the table,
            // and the header's byte offsets point at them.
            string full = htmlHead + htmlFragment + htmlFoot;

            // Header template (offsets are byte counts)
            const string header = "Version:1.0\r\nStartHTML:{0:0000000000}\r\nEndHTML:{1:0000000000}\r\nStartFragment:{2:0000000000}\r\nEndFragment:{3:0000000000}\r\n";

            // Two-pass: compute lengths in UTF-8 bytes
            var utf8 = Encoding.UTF8;
            int headerLen = "Version:1.0\r\n".Length;
            string headerTemplate = header;
            string headerApprox = string.Format(headerTemplate, 0, 0, 0, 0);
            // Every offset is written as ten zero-padded digits, so the header has the same length
            // whatever the numbers are; formatting it with zeros therefore gives its real byte
            // length. That length is 105 bytes: 13 for the version line plus 22, 20, 26 and 24 for
            // the four offset lines. StartHTML is therefore always 105.
            int pre = utf8.GetByteCount(headerApprox);

            int startHtml = pre;
            // Offsets are UTF-8 byte counts, not character counts, so non-ASCII names in the table
            // shift the later offsets correctly. StartFragment follows the head text, EndFragment
            // follows the table, and EndHTML marks the end of the whole document.
            int startFrag = startHtml + utf8.GetByteCount(htmlHead);
            int endFrag = startFrag + utf8.GetByteCount(htmlFragment);
            int endHtml = startHtml + utf8.GetByteCount(full);

            // The header is prepended to the document it describes, giving the CF_HTML string
            // placed under the HTML format.
            string headerFinal = string.Format(header, startHtml, endHtml, startFrag, endFrag);
            return headerFinal + full;
        }

        /// <summary>
        /// Builds a bordered HTML table with the same seven columns as the text formats, including
        /// ElementID, which the grid does not show. Every text value is HTML-encoded, so names
        /// containing &lt;, &gt; or &amp; stay literal.
        /// </summary>
        private static string BuildHtmlTable(IEnumerable<SheetData> rows, string additionalHeader)
        {
            var sb = new StringBuilder();
            sb.Append("<table border=1 cellspacing=0 cellpadding=2><thead><tr>");

            // headers
            string[] headers = { "IsSelected", "SheetNumber", "Name", "CurrentRevision", "Collection", "ElementID", "ViewType" };
            foreach (var h in headers) sb.Append("<th>").Append(WebUtility.HtmlEncode(h)).Append("</th>");
            if (!string.IsNullOrWhiteSpace(additionalHeader)) sb.Append("<th>").Append(WebUtility.HtmlEncode(additionalHeader)).Append("</th>");
            sb.Append("</tr></thead><tbody>");

            foreach (var r in rows)
            {
                sb.Append("<tr>");
                sb.Append("<td>").Append(r.IsSelected ? "true" : "false").Append("</td>");
                sb.Append("<td>").Append(WebUtility.HtmlEncode(r.SheetNumber ?? "")).Append("</td>");
                sb.Append("<td>").Append(WebUtility.HtmlEncode(r.Name ?? "")).Append("</td>");
                sb.Append("<td>").Append(WebUtility.HtmlEncode(r.CurrentRevision ?? "")).Append("</td>");
                sb.Append("<td>").Append(WebUtility.HtmlEncode(r.Collection ?? "")).Append("</td>");
                sb.Append("<td>").Append(WebUtility.HtmlEncode(r.ElementID ?? "")).Append("</td>");
                sb.Append("<td>").Append(WebUtility.HtmlEncode(r.ViewType ?? "")).Append("</td>");
                if (!string.IsNullOrWhiteSpace(additionalHeader))
                    sb.Append("<td>").Append(WebUtility.HtmlEncode(r.AdditionalParameterValue ?? "")).Append("</td>");
                sb.Append("</tr>");
            }

            sb.Append("</tbody></table>");
            return sb.ToString();
        }


        // Header row first
        private static string ToTsv(IEnumerable<SheetData> rows, string additionalHeader)
        {
            var sb = new StringBuilder(4096);

            // Columns to copy
            string[] headers = { "IsSelected", "SheetNumber", "Name", "CurrentRevision", "Collection", "ElementID", "ViewType" };
            // The header gains the extra column only when a name is given. Callers pass null
            // otherwise, so the header and rows line up.
            var headerFields = additionalHeader == null ? headers : headers.Concat(new[] { additionalHeader });
            sb.AppendLine(string.Join("\t", headerFields));

            foreach (var r in rows)
            {
                var fields = new List<string>
        {
            F(r.IsSelected),
            F(r.SheetNumber),
            F(r.Name),
            F(r.CurrentRevision),
            F(r.Collection),
            F(r.ElementID),
            F(r.ViewType),
        };

                if (!string.IsNullOrWhiteSpace(additionalHeader))
                    fields.Add(F(r.AdditionalParameterValue));

                sb.AppendLine(string.Join("\t", fields));
            }

            return sb.ToString();
        }
        /// <summary>
        /// Uses the same columns and order as ToTsv, joined with commas, and passes each value
        /// through Q.
        /// </summary>
        private static string ToCsv(IEnumerable<SheetData> rows, string additionalHeader)
        {
            var sb = new StringBuilder(4096);

            string[] headers = { "IsSelected", "SheetNumber", "Name", "CurrentRevision", "Collection", "ElementID", "ViewType" };
            var headerFields = additionalHeader == null ? headers : headers.Concat(new[] { additionalHeader });
            sb.AppendLine(string.Join(",", headerFields));

            foreach (var r in rows)
            {
                var fields = new List<string>
        {
            Q(r.IsSelected),
            Q(r.SheetNumber),
            Q(r.Name),
            Q(r.CurrentRevision),
            Q(r.Collection),
            Q(r.ElementID),
            Q(r.ViewType),
        };

                if (!string.IsNullOrWhiteSpace(additionalHeader))
                    fields.Add(Q(r.AdditionalParameterValue));

                sb.AppendLine(string.Join(",", fields));
            }

            return sb.ToString();
        }


        // Clean TSV value
        private static string F(object v)
        {
            // Tabs and line breaks inside a value become spaces, so each row stays on one line
            // with fixed columns; A<tab>B becomes A B. Booleans print as True or False, unlike the
            // lowercase true and false in the HTML table.
            string s = v?.ToString() ?? string.Empty;
            // TSV: avoid tabs/newlines inside cells to keep column structure tidy in Excel
            return s.Replace("\t", " ").Replace("\r", " ").Replace("\n", " ");
        }

        // Clean CSV field (RFC 4180-ish)
        private static string Q(object v)
        {
            string s = v?.ToString() ?? string.Empty;
            // Quotes a value only when it contains a comma, a double quote or a line break, and
            // doubles any inner quotes: Level 1, "East" becomes "Level 1, ""East""".
            bool needQuote = s.IndexOfAny(new[] { ',', '"', '\r', '\n' }) >= 0;
            if (!needQuote) return s;
            return "\"" + s.Replace("\"", "\"\"") + "\"";
        }

        /// <summary>
        /// Lets the user pick the export folder with the Windows Forms folder dialog. The current
        /// text is preselected only when it names an existing folder. The chosen path always gets a
        /// trailing backslash so file names can be appended directly.
        /// </summary>
        private void SelectSaveLocationButton_Click(object sender, RoutedEventArgs e)
        {
            using (var dialog = new System.Windows.Forms.FolderBrowserDialog())
            {
                dialog.Description = "Select a folder to save your files:";
                dialog.ShowNewFolderButton = true;

                // Preselect current path if available
                var current = SaveLocationTextBox.Text?.Trim();
                if (!string.IsNullOrEmpty(current) && Directory.Exists(current.TrimEnd('\\')))
                {
                    dialog.SelectedPath = current;
                }

                var result = dialog.ShowDialog();
                if (result == System.Windows.Forms.DialogResult.OK)
                {
                    string folder = dialog.SelectedPath;
                    if (!folder.EndsWith("\\")) folder += "\\";
                    SaveLocationTextBox.Text = folder;
                }
            }
        }

        /// <summary>
        /// Inserts the clicked label's text into the combined name template, replacing any
        /// highlighted text or else inserting at the caret, and leaves the caret after the inserted
        /// text.
        /// </summary>
        private void InsertFieldLabelIntoCombined_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            if (sender is not Label label) return;

            // Get the label text safely from string or TextBlock
            var insertText = label.Content switch
            {
                string s => s,
                TextBlock textBlock => textBlock.Text ?? string.Empty,
                _ => label.Content?.ToString() ?? string.Empty
            };
            // Label content can be a string or a TextBlock; anything else uses its text form. An
            // empty result inserts nothing.
            if (string.IsNullOrEmpty(insertText)) return;

            // Ensure target control is focused
            var tb = CombinedCustomText;
            if (!tb.IsKeyboardFocusWithin) tb.Focus();

            // Wrap the edit so Undo treats it as one step
            tb.BeginChange();
            try
            {
                if (!string.IsNullOrEmpty(tb.SelectedText))
                {
                    // Replace the highlighted text with clicked label
                    tb.SelectedText = insertText;
                    // After SelectedText is set, the selection covers the new text, so its start
                    // plus the insert length is the end of that text. Replacing a selected B at
                    // index 1 in AB with [Collection] leaves the caret at 13.
                    tb.CaretIndex = tb.SelectionStart + insertText.Length;
                    tb.SelectionLength = 0;
                }
                else
                {
                    // Insert at caret
                    int caret = tb.CaretIndex;
                    // Inserting at caret 0 of an empty box gives just the token, and CaretIndex
                    // then moves past it.
                    tb.Text = tb.Text.Insert(caret, insertText);
                    tb.CaretIndex = caret + insertText.Length;
                }
            }
            finally
            {
                tb.EndChange();
            }

            e.Handled = true;
        }
        /// <summary>
        /// Same insertion as the combined version, but for the individual name template. The
        /// [Parameter: label is completed with the name chosen in ParameterCombobox, so Drawn By
        /// gives [Parameter:Drawn By]. With no name chosen, the user is asked to pick one and
        /// nothing is inserted.
        /// </summary>
        private void InsertFieldLabelIntoIndividual_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            if (sender is not Label label) return;

            // Get the label text safely from string or TextBlock
            var insertText = label.Content switch
            {
                string s => s,
                TextBlock textBlock => textBlock.Text ?? string.Empty,
                _ => label.Content?.ToString() ?? string.Empty
            };
            if (string.IsNullOrEmpty(insertText)) return;

            if (insertText == "[Parameter:")
            {
                // The combo's first entry is empty, so empty Text means no parameter was picked.
                if (ParameterCombobox.Text == "") 
                {
                    System.Windows.MessageBox.Show("Select a Parameter at the right.","Select Parameter");
                    return;
                }
                insertText = insertText + ParameterCombobox.Text + "]";
            }

            // Ensure target control is focused
            var tb = IndividualCustomText;
            if (!tb.IsKeyboardFocusWithin) tb.Focus();

            // Wrap the edit so Undo treats it as one step
            tb.BeginChange();
            try
            {
                if (!string.IsNullOrEmpty(tb.SelectedText))
                {
                    // Replace the highlighted text with clicked label
                    tb.SelectedText = insertText;
                    tb.CaretIndex = tb.SelectionStart + insertText.Length;
                    tb.SelectionLength = 0;
                }
                else
                {
                    // Insert at caret
                    int caret = tb.CaretIndex;
                    tb.Text = tb.Text.Insert(caret, insertText);
                    tb.CaretIndex = caret + insertText.Length;
                }
            }
            finally
            {
                tb.EndChange();
            }

            e.Handled = true;
        }

        /// <summary>
        /// Stores the two templates and the find and replace text as one value joined by ||, the
        /// format the constructor splits on next time. A || typed inside any of these fields would
        /// split the value at that point on reload.
        /// </summary>
        private void SaveAsNameDefaultsLabel_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            //save the pdf name text and the find replace to the ini
            string saveLocation = MyDocsPath + @"\RFTools Files\RFSettings.ini";
            string nameParams = CombinedCustomText.Text + "||" + IndividualCustomText.Text + "||" + FindTextBox.Text + "||" + ReplaceWithTextBox.Text;
            FileRoutines.WriteorCreateValueAndIni(saveLocation, "CreatePDFsNameRules", nameParams);
            MessageBox.Show("File name rules have been saved to " + saveLocation, "Saved");
        }

        /// <summary>
        /// Clears the stored name rules, so the constructor keeps the XAML defaults next time, and
        /// sets those same defaults in the dialog now.
        /// </summary>
        private void ResetNameDefaultsLabel_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            string saveLocation = MyDocsPath + @"\RFTools Files\RFSettings.ini";
            string nameParams = "";
            FileRoutines.WriteorCreateValueAndIni(saveLocation, "CreatePDFsNameRules", nameParams);
            CombinedCustomText.Text = "[SharedFileName] - [Collection] - [Letters]";
            IndividualCustomText.Text = "[Collection] - [SheetNumber] - [Name]";
            FindTextBox.Text = "";
            ReplaceWithTextBox.Text = "";
            MessageBox.Show("Done resetting default name rules.", "Reset");
        }

        /// <summary>
        /// Ignored until construction finishes. After that, each choice adds, retitles or removes
        /// the extra column.
        /// </summary>
        private void AddColumnCombobox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (DoneInitializing == false) return;
            FillAdditionalParameterValuesInTable();

        }

        /// <summary>
        /// Shows the file names an export would produce, without exporting anything. It applies the
        /// same required-field check as Export and builds the same task list. For each task it
        /// lists the folder, the file name and .pdf, plus a ClashSheets- copy for tasks with
        /// RunClash set.
        /// </summary>
        private void PreviewNamesLabel_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            if (IndividualCustomText.Text.Length < 1 || CombinedCustomText.Text.Length < 1 || SaveLocationTextBox.Text.Length < 1 || (SharedFileNameTextBox.Text.Length < 1 && CombinedFileCheckBox.IsChecked == true))
            {
                MessageBox.Show("Complete all required fields marked with red borders.", "Required Fields");
                return;
            }


            var export = GetExportTasksFromSelectedOptions();
            List<string> fileNames = new List<string>();
            foreach (var pdfTask in export)
            {
                // FolderName already ends in a separator, so plain concatenation forms the path.
                string path = pdfTask.FolderName + "" + pdfTask.ReceivedPDFExportOptions.FileName + ".pdf";
                fileNames.Add(path);

                if (pdfTask.RunClash == true)
                {
                    string pathClash = pdfTask.FolderName + @"ClashSheets-" + pdfTask.ReceivedPDFExportOptions.FileName + ".pdf";
                    fileNames.Add(pathClash);
                }

            }

            // Modal and owned by this dialog, so the preview stays in front until it is closed.
            var w = new ListPreview(fileNames)
            {
                Owner = Window.GetWindow(this)
            };
            w.ShowDialog();


        }

        /// <summary>
        /// Turns the dialog state into export tasks in two steps. First it builds the ordered list
        /// of element ids to export, from the list when it is shown or otherwise from the chosen
        /// source. Then it adds combined-file tasks for the chosen grouping, and one task per id
        /// for individual files or upload. Each task gets its own PDFExportOptions built from the
        /// print settings, and a file name expanded from the matching template.
        /// </summary>
        private List<ExportTask> GetExportTasksFromSelectedOptions()
        {
            List<ExportTask> taskList = new List<ExportTask>();

            //make a list of ViewIDs to export
            List<ElementId> ViewIDList = new List<ElementId>();
            // While the list area is visible, its checked rows win over every radio choice. They
            // are taken in the list's current order, including checked rows hidden by the filter.
            if (SheetsViewsGrid.Visibility == Visibility.Visible)
            {
                foreach (var row in MyListOfSheetsAndViews)
                {
                    if (row.IsSelected)
                    {
                        if (long.TryParse(row.ElementID, out long idInt))
                        {
                            ElementId id = new ElementId(idInt);
                            ViewIDList.Add(id);
                        }
                    }
                }
            }
            else if ((bool)AllSheetsViewsRadioButton.IsChecked)
            {
                // All mode exports printable sheets ordered by number, then, if Views is also
                // ticked, printable non-template views ordered by name, so sheets always come
                // first.
                if ((bool)SheetsAllCheckBox.IsChecked)
                {
                    FilteredElementCollector collector = new FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_Sheets);
                    List<ViewSheet> views = new List<ViewSheet>();
                    foreach (var i in collector)
                    {
                        try
                        {
                            ViewSheet e = i as ViewSheet;
                            if (e.CanBePrinted)
                            {
                                views.Add(i as ViewSheet);
                            }
                        }
                        catch (Exception ex)
                        {
                            string msg = ex.Message;
                        }
                    }
                    views = views.OrderBy(e => e.SheetNumber).ToList();
                    List<string> views1 = new List<string>();
                    foreach (Element v in views)
                    {
                        ViewIDList.Add(v.Id);
                    }
                }

                if ((bool)ViewsAllCheckBox.IsChecked)
                {
                    FilteredElementCollector collector = new FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_Views);
                    List<View> views = new List<View>();
                    foreach (var i in collector)
                    {
                        try
                        {
                            View e = i as View;
                            if (!e.IsTemplate)
                            {
                                if (e.CanBePrinted)
                                {
                                    views.Add(i as View);
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            string msg = ex.Message;
                        }
                    }
                    views = views.OrderBy(e => e.Name).ToList();
                    List<string> views1 = new List<string>();
                    foreach (Element v in views)
                    {
                        ViewIDList.Add(v.Id);
                    }
                }
            }
            else if ((bool)PrintSetNamedRadioButton.IsChecked)
            {

                ViewSheetSet selectedSet = null;
                FilteredElementCollector collector = new FilteredElementCollector(MyDoc).OfClass(typeof(ViewSheetSet));
                foreach (var i in collector)
                {
                    try
                    {
                        if (i.Name == PrinSetNameComboBox.SelectedValue.ToString())
                        {
                            selectedSet = i as ViewSheetSet;
                            break;
                        }
                    }
                    catch (Exception ex)
                    {
                        string msg = ex.Message;
                    }
                }
                if (selectedSet != null)
                {
                    // Print-set mode exports the set's members in the set's own order. A missing
                    // set only shows a message and adds nothing.
                    var views = selectedSet.OrderedViewList; // IList<View>, includes sheets & views
                    List<string> views1 = new List<string>();
                    foreach (View e in views)
                    {
                        if (e == null) continue; // just in case
                        ViewIDList.Add(e.Id);
                    }
                }
                else
                {
                    MessageBox.Show("Print Set did not return any items.", "Print Set Error");
                }
            }
            else if ((bool)SheetsOnScheduleRadioButton.IsChecked)
            {
                View selectedView = null;
                FilteredElementCollector collector = new FilteredElementCollector(MyDoc).OfClass(typeof(ViewSchedule));
                foreach (var i in collector)
                {
                    try
                    {
                        if (i.Name == SheetScheduleNameComboBox.SelectedValue.ToString())
                        {
                            selectedView = i as View;
                            break;
                        }
                    }
                    catch (Exception ex)
                    {
                        string msg = ex.Message;
                    }
                }
                if (selectedView != null)
                {
                    // Grab the sheets of this schedule if it's a schedule of sheets
                    List<ViewSheet> views = new List<ViewSheet>();
                    collector = new FilteredElementCollector(MyDoc, selectedView.Id);
                    foreach (var i in collector)
                    {
                        try
                        {
                            ViewSheet e = i as ViewSheet;
                            // Schedule mode keeps only the printable sheets from the schedule and
                            // orders them by number.
                            if (e.CanBePrinted)
                            {
                                views.Add(i as ViewSheet);
                            }
                        }
                        catch (Exception ex)
                        {
                            string msg = ex.Message;
                        }
                    }
                    views = views.OrderBy(e => e.SheetNumber).ToList();
                    List<string> views1 = new List<string>();
                    foreach (ViewSheet v in views)
                    {
                        ViewIDList.Add(v.Id);
                    }
                }
                else
                {
                    MessageBox.Show("Schedule did not return any items.", "Schedule Error");
                }
            }
            else if ((bool)SheetsThatStartWithRadioButton.IsChecked)
            {
                // Prefix mode reads the Sheets box on the All row; with it unticked, no sheet is
                // added. Prefixes are comma separated, trimmed and matched case-insensitively
                // against the start of the sheet number, so A1, M picks A101 and m-201. An empty
                // box selects every printable sheet, and an empty entry, as from a trailing comma,
                // matches every sheet because every string starts with an empty string.
                if ((bool)SheetsAllCheckBox.IsChecked)
                {

                    FilteredElementCollector collector = new FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_Sheets);
                    List<ViewSheet> views = new List<ViewSheet>();
                    foreach (var i in collector)
                    {
                        try
                        {
                            ViewSheet e = i as ViewSheet;
                            if (e != null)
                            {
                                if (e.CanBePrinted)
                                {
                                    if (!string.IsNullOrEmpty(SheetStartCharactersTextBox.Text))
                                    {
                                        // Split by comma and trim
                                        var prefixes = SheetStartCharactersTextBox.Text
                                            .Split(',')
                                            .Select(x => x.Trim());

                                        // Check if sheet starts with any prefix
                                        foreach (var prefix in prefixes)
                                        {
                                            if (e.SheetNumber.StartsWith(prefix, StringComparison.OrdinalIgnoreCase))
                                            {
                                                views.Add(i as ViewSheet);
                                                break;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        views.Add(i as ViewSheet);
                                    }

                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            string msg = ex.Message;
                        }
                    }
                    views = views.OrderBy(e => e.SheetNumber).ToList();
                    List<string> views1 = new List<string>();
                    foreach (Element v in views)
                    {
                        ViewIDList.Add(v.Id);
                    }
                }
            }

            // Combined files come as one task for everything, one per sheet collection, or one per
            // leading-character group, each with Combine set.
            if ((bool)CombinedFileCheckBox.IsChecked)
            {
                // Single file: one task holding every id, named from the combined template with
                // Collection and Letters empty.
                if ((bool)SingleFileRadioButton.IsChecked)
                {
                    string comboText = RasterQualityComboBox.Text;
                    string color = ColorsComboBox.Text;


                    PDFExportOptions options = new Autodesk.Revit.DB.PDFExportOptions();
                    options.StopOnError = false;

                    // Raster processing in the dialog maps to AlwaysUseRaster; vector processing
                    // leaves it false.
                    options.AlwaysUseRaster = (bool)RasterRadioButton.IsChecked;
                    // The option texts come from the combo items. Any colour text other than Color
                    // or Grayscale gives BlackLine, and any raster text not listed gives High.
                    if (color == "Color")
                    { options.ColorDepth = ColorDepthType.Color; }
                    else if (color == "Grayscale")
                    { options.ColorDepth = ColorDepthType.GrayScale; }
                    else
                    { options.ColorDepth = ColorDepthType.BlackLine; }
                    // Export quality is fixed at DPI600 and is not taken from the dialog.
                    options.ExportQuality = PDFExportQualityType.DPI600;
                    options.HideCropBoundaries = (bool)HideCropBoundariesCheckbox.IsChecked;
                    options.HideReferencePlane = (bool)HideRefPlanesCheckbox.IsChecked;
                    options.HideScopeBoxes = (bool)HideScopeBoxesCheckbox.IsChecked;
                    options.HideUnreferencedViewTags = (bool)HideUnreferencedViewTagsCheckbox.IsChecked;
                    options.MaskCoincidentLines = (bool)MaskRegionEdgesCheckbox.IsChecked;
                    options.OriginOffsetX = 0;
                    options.OriginOffsetY = 0;
                    // Paper format, orientation, placement, origin offset and zoom are fixed
                    // values, not dialog choices.
                    options.PaperFormat = ExportPaperFormat.Default;
                    options.PaperOrientation = PageOrientationType.Auto;
                    options.PaperPlacement = PaperPlacementType.Center;
                    if (comboText == "Low") { options.RasterQuality = RasterQualityType.Low; }
                    else if (comboText == "Medium") { options.RasterQuality = RasterQualityType.Medium; }
                    else if (comboText == "Presentation") { options.RasterQuality = RasterQualityType.Presentation; }
                    else { options.RasterQuality = RasterQualityType.High; }
                    options.ReplaceHalftoneWithThinLines = (bool)ReplaceHalftoneCheckbox.IsChecked;
                    options.ViewLinksInBlue = (bool)LinksInBlueCheckbox.IsChecked;
                    options.ZoomPercentage = 100;
                    options.ZoomType = ZoomType.Zoom;
                    // Combine asks for one PDF holding all ids in the task.
                    options.Combine = true;

                    string template = CombinedCustomText.Text ?? string.Empty;

                    string sharedFileName = SharedFileNameTextBox.Text ?? string.Empty;

                    var values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
                    {
                        ["SharedFileName"] = sharedFileName,
                        ["Collection"] = string.Empty,
                        ["Letters"] = string.Empty
                    };

                    // --- Cleaning & rebuilding logic
                    var rx = new Regex(@"\[(SharedFileName|Collection|Letters)\]", RegexOptions.Compiled);
                    // Only the three combined-file tokens are recognised; other bracketed text
                    // stays literal. A token with a blank value is dropped together with the text
                    // after it, up to the next token, so no separators are left dangling. With
                    // Tower as the shared name and the default template, Collection and Letters
                    // are blank, giving "Tower - ", which the tidy-up below trims to Tower.
                    var matches = rx.Matches(template);

                    var sb = new StringBuilder();
                    if (matches.Count == 0)
                    {
                        sb.Append(template);
                    }
                    else
                    {
                        // text before first token
                        int start0 = matches[0].Index;
                        // Text before the first token is always kept.
                        if (start0 > 0) sb.Append(template.Substring(0, start0));

                        // process each token with its trailing text
                        for (int i = 0; i < matches.Count; i++)
                        {
                            var m = matches[i];
                            string key = m.Groups[1].Value;

                            int tokenEnd = m.Index + m.Length;
                            int nextStart = (i + 1 < matches.Count) ? matches[i + 1].Index : template.Length;
                            string between = (nextStart > tokenEnd) ? template.Substring(tokenEnd, nextStart - tokenEnd) : string.Empty;

                            // fetch value
                            string val = values.TryGetValue(key, out var v) ? v : string.Empty;

                            if (!string.IsNullOrWhiteSpace(val))
                            {
                                sb.Append(val);
                                sb.Append(between);
                            }
                            else
                            {
                                // drop this token and the text right after it (its tail)
                            }
                        }
                    }

                    string result = sb.ToString();

                    // final tidy-up
                    if (result.EndsWith(" - ")) result = result.Substring(0, result.Length - 3);
                    // Removes a single trailing separator left behind when the last kept token was
                    // followed by " - " or "-", so "Tower - " becomes Tower.
                    if (result.EndsWith("-")) result = result.Substring(0, result.Length - 1);

                    // Find and replace runs on the expanded name, ignores case, and runs before
                    // illegal characters become underscores, so it can still target a character
                    // such as / in a value.
                    if (!string.IsNullOrEmpty(FindTextBox.Text))
                    {
                        // Replace the FindTextBox text with the ReplaceWithTextBox text
                        result = result.Replace(FindTextBox.Text, ReplaceWithTextBox.Text ?? string.Empty, StringComparison.OrdinalIgnoreCase);
                    }

                    // multiple spaces → single
                    result = Regex.Replace(result, @"\s{2,}", " ").Trim();

                    // Windows-illegal characters
                    result = Regex.Replace(result, @"[\\/:*?""<>|]", "_");

                    // No trailing dots/spaces (Windows dislikes)
                    result = result.TrimEnd('.', ' ');

                    // guard against empty result
                    if (string.IsNullOrWhiteSpace(result)) result = "Untitled";

                    // By this point whitespace runs have collapsed to one space, characters
                    // Windows forbids in file names have become _, trailing dots and spaces are
                    // trimmed, and an empty result has become Untitled.
                    string fileName = result;
                    options.FileName = fileName;


                    // FolderName always ends in a separator so the file name can be appended
                    // directly, as the preview does.
                    ExportTask pdfTask = new ExportTask();
                    string folderName = SaveLocationTextBox.Text;
                    if (!folderName.EndsWith(@"\") && !folderName.EndsWith(@"/"))
                    {
                        folderName += @"\";
                    }
                    pdfTask.ViewIDList = ViewIDList;
                    pdfTask.FolderName = folderName;
                    pdfTask.ReceivedPDFExportOptions = options;
                    // Combined tasks always carry the clash choice, and upload is never requested
                    // on them.
                    pdfTask.RunClash = ExportToClashPDFCheckbox.IsChecked == true;
                    pdfTask.UploadToPCT = false;
                    taskList.Add(pdfTask);
                }
                else if (GroupByCollectionRadioButton.IsChecked == true)
                {
                    // Group by collection: each id goes to the group named after its sheet's
                    // collection. Views, and sheets outside any collection, share a blank group.
                    // Groups keep the order in which their first member appears, and ids keep
                    // their order within a group.
                    List<CollectionGroup> CollectionGroupsList = new List<CollectionGroup>();
                    foreach (var id in ViewIDList)
                    {
                        var e = MyDoc.GetElement(id);
                        if (e == null) continue;

                        string collectionNumber = string.Empty;
                        if (e is ViewSheet vs)
                        {
                            var collectionIdForThisCurrentSheet = vs.SheetCollectionId; 
                            collectionNumber = MyDoc.GetElement(collectionIdForThisCurrentSheet)?.Name ?? string.Empty;

                        }

                        // Find/create the group
                        CollectionGroup group = null;
                        foreach (var g in CollectionGroupsList)
                        {
                            if (g.Collection == collectionNumber)
                            {
                                group = g;
                                break;
                            }
                        }

                        if (group == null)
                        {
                            group = new CollectionGroup();
                            group.Collection = collectionNumber;
                            group.ViewIDList = new List<ElementId>(); 
                            CollectionGroupsList.Add(group);
                        }
                        group.ViewIDList.Add(id);
                    }

                    foreach (CollectionGroup cg in CollectionGroupsList)
                    {
                        string comboText = RasterQualityComboBox.Text;
                        string color = ColorsComboBox.Text;


                        // Options are rebuilt for each group from the same dialog values as the
                        // single-file case, so every group file gets identical print settings.
                        PDFExportOptions options = new Autodesk.Revit.DB.PDFExportOptions();
                        options.StopOnError = false;

                        options.AlwaysUseRaster = (bool)RasterRadioButton.IsChecked;
                        if (color == "Color")
                        { options.ColorDepth = ColorDepthType.Color; }
                        else if (color == "Grayscale")
                        { options.ColorDepth = ColorDepthType.GrayScale; }
                        else
                        { options.ColorDepth = ColorDepthType.BlackLine; }
                        options.ExportQuality = PDFExportQualityType.DPI600;
                        options.HideCropBoundaries = (bool)HideCropBoundariesCheckbox.IsChecked;
                        options.HideReferencePlane = (bool)HideRefPlanesCheckbox.IsChecked;
                        options.HideScopeBoxes = (bool)HideScopeBoxesCheckbox.IsChecked;
                        options.HideUnreferencedViewTags = (bool)HideUnreferencedViewTagsCheckbox.IsChecked;
                        options.MaskCoincidentLines = (bool)MaskRegionEdgesCheckbox.IsChecked;
                        options.OriginOffsetX = 0;
                        options.OriginOffsetY = 0;
                        options.PaperFormat = ExportPaperFormat.Default;
                        options.PaperOrientation = PageOrientationType.Auto;
                        options.PaperPlacement = PaperPlacementType.Center;
                        if (comboText == "Low") { options.RasterQuality = RasterQualityType.Low; }
                        else if (comboText == "Medium") { options.RasterQuality = RasterQualityType.Medium; }
                        else if (comboText == "Presentation") { options.RasterQuality = RasterQualityType.Presentation; }
                        else { options.RasterQuality = RasterQualityType.High; }
                        options.ReplaceHalftoneWithThinLines = (bool)ReplaceHalftoneCheckbox.IsChecked;
                        options.ViewLinksInBlue = (bool)LinksInBlueCheckbox.IsChecked;
                        options.ZoomPercentage = 100;
                        options.ZoomType = ZoomType.Zoom;
                        options.Combine = true;

                        // Here Collection carries the group's name and Letters stays blank. For
                        // Tower and collection Level 1, the default template gives "Tower - Level
                        // 1 - ", trimmed to Tower - Level 1. The blank group drops its token and
                        // yields Tower.
                        string template = CombinedCustomText.Text ?? string.Empty;

                        string sharedFileName = SharedFileNameTextBox.Text ?? string.Empty;

                        var values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
                        {
                            ["SharedFileName"] = sharedFileName,
                            ["Collection"] = cg.Collection ?? string.Empty,
                            ["Letters"] = string.Empty
                        };

                        // --- Cleaning & rebuilding logic
                        var rx = new Regex(@"\[(SharedFileName|Collection|Letters)\]", RegexOptions.Compiled);
                        var matches = rx.Matches(template);

                        var sb = new StringBuilder();
                        if (matches.Count == 0)
                        {
                            sb.Append(template);
                        }
                        else
                        {
                            // text before first token
                            int start0 = matches[0].Index;
                            if (start0 > 0) sb.Append(template.Substring(0, start0));

                            // process each token with its trailing text
                            for (int i = 0; i < matches.Count; i++)
                            {
                                var m = matches[i];
                                string key = m.Groups[1].Value;

                                int tokenEnd = m.Index + m.Length;
                                int nextStart = (i + 1 < matches.Count) ? matches[i + 1].Index : template.Length;
                                string between = (nextStart > tokenEnd) ? template.Substring(tokenEnd, nextStart - tokenEnd) : string.Empty;

                                // fetch value
                                string val = values.TryGetValue(key, out var v) ? v : string.Empty;

                                if (!string.IsNullOrWhiteSpace(val))
                                {
                                    sb.Append(val);
                                    sb.Append(between);
                                }
                                else
                                {
                                    // drop this token and the text right after it (its tail)
                                }
                            }
                        }

                        string result = sb.ToString();


                        // final tidy-up
                        if (result.EndsWith(" - ")) result = result.Substring(0, result.Length - 3);
                        if (result.EndsWith("-")) result = result.Substring(0, result.Length - 1);

                        if (!string.IsNullOrEmpty(FindTextBox.Text))
                        {
                            // Replace the FindTextBox text with the ReplaceWithTextBox text
                            result = result.Replace(FindTextBox.Text, ReplaceWithTextBox.Text ?? string.Empty, StringComparison.OrdinalIgnoreCase);
                        }

                        // multiple spaces → single
                        result = Regex.Replace(result, @"\s{2,}", " ").Trim();

                        // Windows-illegal characters
                        result = Regex.Replace(result, @"[\\/:*?""<>|]", "_");

                        // No trailing dots/spaces (Windows dislikes)
                        result = result.TrimEnd('.', ' ');

                        // guard against empty result
                        if (string.IsNullOrWhiteSpace(result)) result = "Untitled";

                        string fileName = result;

                        options.FileName = fileName;

                        ExportTask pdfTask = new ExportTask();
                        string folderName = SaveLocationTextBox.Text;
                        if (!folderName.EndsWith(@"\") && !folderName.EndsWith(@"/"))
                        {
                            folderName += @"\";
                        }
                        // Each group task holds only that group's ids.
                        pdfTask.ViewIDList = cg.ViewIDList;
                        pdfTask.FolderName = folderName;
                        pdfTask.ReceivedPDFExportOptions = options;
                        pdfTask.RunClash = ExportToClashPDFCheckbox.IsChecked == true;
                        pdfTask.UploadToPCT = false;
                        taskList.Add(pdfTask);
                    }
                }
                else if (GroupSheetsRadioButton.IsChecked == true)
                {
                    // Group by first characters: the key is the first N characters of a sheet's
                    // number, or of a view's name. N comes from the box and is cut to the text
                    // length. With N set to 2, A101 and A105 share group A1, A201 goes to A2, and
                    // a sheet numbered X stays X. Text in the box that does not parse as a number
                    // puts every id into one blank group.
                    List<CollectionGroup> CollectionGroupsList = new List<CollectionGroup>();

                    foreach (var id in ViewIDList)
                    {
                        var e = MyDoc.GetElement(id);
                        if (e == null) continue;

                        string collectionNumber = string.Empty;
                        if (e is ViewSheet vs)
                        {
                            string sheetNumber = vs.SheetNumber;
                            if (int.TryParse(GroupPDFByCharNumTextBox.Text, out int charCount))
                            {
                                if (charCount > sheetNumber.Length)
                                {
                                    charCount = sheetNumber.Length;
                                }
                                collectionNumber = sheetNumber.Substring(0, charCount) ?? string.Empty;
                            }
                        }
                        else if (e is View v)
                        {
                            string viewName = v.Name;
                            if (int.TryParse(GroupPDFByCharNumTextBox.Text, out int charCount))
                            {
                                if (charCount > viewName.Length)
                                {
                                    charCount = viewName.Length;
                                }
                                collectionNumber = viewName.Substring(0, charCount) ?? string.Empty;
                            }
                        }

                        // Find/create the group
                        CollectionGroup group = null;
                        foreach (var g in CollectionGroupsList)
                        {
                            if (g.Collection == collectionNumber)
                            {
                                group = g;
                                break;
                            }
                        }

                        if (group == null)
                        {
                            group = new CollectionGroup();
                            group.Collection = collectionNumber;
                            group.ViewIDList = new List<ElementId>(); 
                            CollectionGroupsList.Add(group);
                        }
                        group.ViewIDList.Add(id);
                    }

                    foreach (CollectionGroup cg in CollectionGroupsList)
                    {
                        string comboText = RasterQualityComboBox.Text;
                        string color = ColorsComboBox.Text;


                        // Each leading-character group gets its own options object with the same
                        // print settings.
                        PDFExportOptions options = new Autodesk.Revit.DB.PDFExportOptions();
                        options.StopOnError = false;

                        options.AlwaysUseRaster = (bool)RasterRadioButton.IsChecked;
                        if (color == "Color")
                        { options.ColorDepth = ColorDepthType.Color; }
                        else if (color == "Grayscale")
                        { options.ColorDepth = ColorDepthType.GrayScale; }
                        else
                        { options.ColorDepth = ColorDepthType.BlackLine; }
                        options.ExportQuality = PDFExportQualityType.DPI600;
                        options.HideCropBoundaries = (bool)HideCropBoundariesCheckbox.IsChecked;
                        options.HideReferencePlane = (bool)HideRefPlanesCheckbox.IsChecked;
                        options.HideScopeBoxes = (bool)HideScopeBoxesCheckbox.IsChecked;
                        options.HideUnreferencedViewTags = (bool)HideUnreferencedViewTagsCheckbox.IsChecked;
                        options.MaskCoincidentLines = (bool)MaskRegionEdgesCheckbox.IsChecked;
                        options.OriginOffsetX = 0;
                        options.OriginOffsetY = 0;
                        options.PaperFormat = ExportPaperFormat.Default;
                        options.PaperOrientation = PageOrientationType.Auto;
                        options.PaperPlacement = PaperPlacementType.Center;
                        if (comboText == "Low") { options.RasterQuality = RasterQualityType.Low; }
                        else if (comboText == "Medium") { options.RasterQuality = RasterQualityType.Medium; }
                        else if (comboText == "Presentation") { options.RasterQuality = RasterQualityType.Presentation; }
                        else { options.RasterQuality = RasterQualityType.High; }
                        options.ReplaceHalftoneWithThinLines = (bool)ReplaceHalftoneCheckbox.IsChecked;
                        options.ViewLinksInBlue = (bool)LinksInBlueCheckbox.IsChecked;
                        options.ZoomPercentage = 100;
                        options.ZoomType = ZoomType.Zoom;
                        options.Combine = true;

                        // Here the group key fills Letters and Collection stays blank, so group A1
                        // of Tower gives Tower - A1.
                        string template = CombinedCustomText.Text ?? string.Empty;

                        string sharedFileName = SharedFileNameTextBox.Text ?? string.Empty;

                        var values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
                        {
                            ["SharedFileName"] = sharedFileName,
                            ["Collection"] = string.Empty,
                            ["Letters"] = cg.Collection  ?? string.Empty
                        };

                        // --- Cleaning & rebuilding logic
                        var rx = new Regex(@"\[(SharedFileName|Collection|Letters)\]", RegexOptions.Compiled);
                        var matches = rx.Matches(template);

                        var sb = new StringBuilder();
                        if (matches.Count == 0)
                        {
                            sb.Append(template);
                        }
                        else
                        {
                            // text before first token
                            int start0 = matches[0].Index;
                            if (start0 > 0) sb.Append(template.Substring(0, start0));

                            // process each token with its trailing text
                            for (int i = 0; i < matches.Count; i++)
                            {
                                var m = matches[i];
                                string key = m.Groups[1].Value;

                                int tokenEnd = m.Index + m.Length;
                                int nextStart = (i + 1 < matches.Count) ? matches[i + 1].Index : template.Length;
                                string between = (nextStart > tokenEnd) ? template.Substring(tokenEnd, nextStart - tokenEnd) : string.Empty;

                                // fetch value
                                string val = values.TryGetValue(key, out var v) ? v : string.Empty;

                                if (!string.IsNullOrWhiteSpace(val))
                                {
                                    sb.Append(val);
                                    sb.Append(between);
                                }
                                else
                                {
                                    // drop this token and the text right after it (its tail)
                                }
                            }
                        }

                        string result = sb.ToString();


                        // final tidy-up
                        if (result.EndsWith(" - ")) result = result.Substring(0, result.Length - 3);
                        if (result.EndsWith("-")) result = result.Substring(0, result.Length - 1);

                        if (!string.IsNullOrEmpty(FindTextBox.Text))
                        {
                            // Replace the FindTextBox text with the ReplaceWithTextBox text
                            result = result.Replace(FindTextBox.Text, ReplaceWithTextBox.Text ?? string.Empty, StringComparison.OrdinalIgnoreCase);
                        }


                        // multiple spaces → single
                        result = Regex.Replace(result, @"\s{2,}", " ").Trim();

                        // Windows-illegal characters
                        result = Regex.Replace(result, @"[\\/:*?""<>|]", "_");

                        // No trailing dots/spaces (Windows dislikes)
                        result = result.TrimEnd('.', ' ');

                        // guard against empty result
                        if (string.IsNullOrWhiteSpace(result)) result = "Untitled";

                        string fileName = result;
                        options.FileName = fileName;

                        ExportTask pdfTask = new ExportTask();
                        string folderName = SaveLocationTextBox.Text;
                        if (!folderName.EndsWith(@"\") && !folderName.EndsWith(@"/"))
                        {
                            folderName += @"\";
                        }
                        pdfTask.ViewIDList = cg.ViewIDList;
                        pdfTask.FolderName = folderName;
                        pdfTask.ReceivedPDFExportOptions = options;
                        pdfTask.RunClash = ExportToClashPDFCheckbox.IsChecked == true;
                        pdfTask.UploadToPCT = false;
                        taskList.Add(pdfTask);
                    }
                }
            }

            // Individual files, and any upload, get one task per id. Ids whose element no longer
            // exists are skipped.
            if ((bool)IndividualFilesCheckBox.IsChecked || (bool)UploadToPCTCheckbox.IsChecked)
            {
                foreach (var id in ViewIDList)
                {
                    var vb = MyDoc.GetElement(id);
                    if (vb == null) continue;

                    string comboText = RasterQualityComboBox.Text;
                    string color = ColorsComboBox.Text;


                    // Each single-view task gets its own options object built from the same print
                    // settings as the combined tasks.
                    PDFExportOptions options = new Autodesk.Revit.DB.PDFExportOptions();
                    options.StopOnError = false;

                    options.AlwaysUseRaster = (bool)RasterRadioButton.IsChecked;
                    if (color == "Color")
                    { options.ColorDepth = ColorDepthType.Color; }
                    else if (color == "Grayscale")
                    { options.ColorDepth = ColorDepthType.GrayScale; }
                    else
                    { options.ColorDepth = ColorDepthType.BlackLine; }
                    options.ExportQuality = PDFExportQualityType.DPI600;
                    options.HideCropBoundaries = (bool)HideCropBoundariesCheckbox.IsChecked;
                    options.HideReferencePlane = (bool)HideRefPlanesCheckbox.IsChecked;
                    options.HideScopeBoxes = (bool)HideScopeBoxesCheckbox.IsChecked;
                    options.HideUnreferencedViewTags = (bool)HideUnreferencedViewTagsCheckbox.IsChecked;
                    options.MaskCoincidentLines = (bool)MaskRegionEdgesCheckbox.IsChecked;
                    options.OriginOffsetX = 0;
                    options.OriginOffsetY = 0;
                    options.PaperFormat = ExportPaperFormat.Default;
                    options.PaperOrientation = PageOrientationType.Auto;
                    options.PaperPlacement = PaperPlacementType.Center;
                    if (comboText == "Low") { options.RasterQuality = RasterQualityType.Low; }
                    else if (comboText == "Medium") { options.RasterQuality = RasterQualityType.Medium; }
                    else if (comboText == "Presentation") { options.RasterQuality = RasterQualityType.Presentation; }
                    else { options.RasterQuality = RasterQualityType.High; }
                    options.ReplaceHalftoneWithThinLines = (bool)ReplaceHalftoneCheckbox.IsChecked;
                    options.ViewLinksInBlue = (bool)LinksInBlueCheckbox.IsChecked;
                    options.ZoomPercentage = 100;
                    options.ZoomType = ZoomType.Zoom;
                    options.Combine = true;


                    // A SheetData is filled only to hold the template values. A sheet supplies its
                    // name, number and collection; a view supplies its name, its type name as the
                    // number, and an empty collection.
                    SheetData r = new SheetData();

                    var vs = vb as ViewSheet;
                    if (vs != null)
                    {
                        r.Name = vs.Name;

                        r.SheetNumber = vs.SheetNumber;

                        var col1 = vs.SheetCollectionId;
                        r.Collection = MyDoc.GetElement(col1)?.Name;
                    }
                    else
                    {
                        View v = vb as View;
                        r.Name = v.Name;
                        r.SheetNumber = v.ViewType.ToString();
                        r.Collection = "";
                    }

                    // The first pass finds every bracketed token, matching lazily so that [A] -
                    // [B] gives A and B. Each Parameter: token is resolved on this element the
                    // same way as the extra grid column: formatted value first, then raw value.
                    string template = IndividualCustomText.Text ?? string.Empty;

                    // 1) Gather all [Something] tokens
                    var rx = new Regex(@"\[(.*?)\]");
                    var matches = rx.Matches(template);

                    // 2) Build a dictionary of values for parameter tokens
                    //    Keys are token contents.
                    var paramValues = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

                    foreach (Match m in matches)
                    {
                        string token = m.Groups[1].Value;   // contents inside [ ]

                        // Parameter:
                        if (token.StartsWith("Parameter:", StringComparison.OrdinalIgnoreCase)) // e.g., [Parameter:SheetNumber]
                        {
                            string whole = token; // the entire token e.g. "Parameter:Sheet Number"
                            // Parameter:Drawn By looks up Drawn By. A missing parameter leaves the
                            // value empty, so the token is dropped.
                            string paramName = token.Substring("Parameter:".Length); // "Sheet Number"

                            string name = string.Empty;

                            if (vb != null)
                            {
                                var p = vb.LookupParameter(paramName);
                                if (p != null)
                                {
                                    name = p.AsValueString();
                                    if (string.IsNullOrEmpty(name))
                                    {
                                        switch (p.StorageType)
                                        {
                                            case StorageType.Integer: name = p.AsInteger().ToString(CultureInfo.CurrentCulture); break;
                                            case StorageType.Double: name = p.AsDouble().ToString(CultureInfo.CurrentCulture); break;
                                            case StorageType.String: name = p.AsString(); break;
                                            case StorageType.ElementId:
                                                var id2 = p.AsElementId();
                                                name = id2 != ElementId.InvalidElementId ? MyDoc.GetElement(id2)?.Name : string.Empty; break;
                                            default: name = string.Empty; break;
                                        }
                                    }
                                }
                            }
                            // Keyed by the full token text, which the second pass recovers by
                            // trimming the brackets.
                            paramValues[whole] = name; // keep the token contents (e.g. "Parameter:Sheet Number") as key
                        }

                    }

                    // 3) Assemble final values map for known top-level fields
                    //    These come from r.SheetNumber, r.Name, r.Collection, SharedFileNameTextBox.Text
                    var values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
                    {
                        ["SharedFileName"] = SharedFileNameTextBox.Text ?? string.Empty,
                        ["Collection"] = r.Collection ?? string.Empty,
                        ["SheetNumber"] = r.SheetNumber ?? string.Empty,
                        ["Name"] = r.Name ?? string.Empty
                    };
                    // also include resolved parameter values keyed by their token (e.g. "Parameter:Sheet Number")
                    foreach (var kv in paramValues)
                    {
                        // Resolved parameter tokens join the fixed fields, so the token pattern
                        // built next recognises exactly these names. The dictionary ignores case
                        // but the pattern does not, so [name] or [Letters] stays as literal text.
                        values[kv.Key] = kv.Value;
                    }

                    // ---- Cleaning & rebuilding logic (keeps suffix text meaningful & drops missing fields gracefully) ----
                    // Compile regex for tokens present in our "values" dictionary.
                    var tokenRegex = new Regex(
                        @"\[(?:" + string.Join("|", values.Keys.Select(Regex.Escape)) + @")\]",
                        RegexOptions.Compiled
                    );

                    // Uses the same keep-or-drop rule as the combined names. For a view Level 1 of
                    // type FloorPlan with the default template, the blank collection drops
                    // "[Collection] - " and the name becomes FloorPlan - Level 1.
                    var occurrences = tokenRegex.Matches(template);

                    var rebuilt = new StringBuilder();
                    if (occurrences.Count == 0)
                    {
                        // No tokens: just append the template as-is
                        rebuilt.Append(template);
                    }
                    else
                    {
                        // Prefix before first token
                        int firstStart = occurrences[0].Index;
                        if (firstStart > 0) rebuilt.Append(template.Substring(0, firstStart));

                        // Process each token and the text that follows until the next token
                        for (int i = 0; i < occurrences.Count; i++)
                        {
                            var m = occurrences[i];
                            // Trimming the brackets from the match gives the dictionary key, for
                            // example Parameter:Drawn By.
                            string tokenKey = m.Value.Trim('[', ']');

                            int tokenEnd = m.Index + m.Length;
                            int nextStart = (i + 1 < occurrences.Count) ? occurrences[i + 1].Index : template.Length;

                            string between = (nextStart > tokenEnd)
                                ? template.Substring(tokenEnd, nextStart - tokenEnd)
                                : string.Empty;

                            string val = values.TryGetValue(tokenKey, out var v) ? v : string.Empty;

                            if (!string.IsNullOrWhiteSpace(val))
                            {
                                rebuilt.Append(val);
                                rebuilt.Append(between); // keep separators only if we actually had a value
                            }
                            else
                            {
                                // Drop this token + the text that followed it (its tail)
                                // This avoids dangling " - " or " _ " when the value is missing.
                            }
                        }
                    }

                    string result = rebuilt.ToString();

                    // Final tidy-up (covers edge cases at the very end)
                    if (result.EndsWith(" - ")) result = result.Substring(0, result.Length - 3);
                    if (result.EndsWith("-")) result = result.Substring(0, result.Length - 1);

                    // Find/Replace if specified
                    if (!string.IsNullOrEmpty(FindTextBox.Text))
                    {
                        result = result.Replace(FindTextBox.Text, ReplaceWithTextBox.Text ?? string.Empty, StringComparison.OrdinalIgnoreCase);
                    }

                    // Collapse multiple spaces → single
                    result = Regex.Replace(result, @"\s{2,}", " ").Trim();

                    // Sanitize filename: invalid chars → underscore; avoid trailing dot/space
                    result = Regex.Replace(result, @"[\\/:*?""<>|]", "_");
                    result = result.TrimEnd('.', ' ');

                    // Safety net
                    if (string.IsNullOrWhiteSpace(result)) result = "Untitled";

                    string fileName = result;
                    options.FileName = fileName;

                    ExportTask pdfTask = new ExportTask();
                     
                    // Each individual task holds exactly one id.
                    List<ElementId> oneView = new List<ElementId>();
                    oneView.Add(id);

                    string folderName = SaveLocationTextBox.Text;
                    if (!folderName.EndsWith(@"\") && !folderName.EndsWith(@"/"))
                    {
                        folderName += @"\";
                    }
                    pdfTask.ViewIDList = oneView;
                    pdfTask.FolderName = folderName;
                    pdfTask.ReceivedPDFExportOptions = options;
                    // Clash output is requested on individual tasks only when no combined file is
                    // made, so with both outputs on, only the combined tasks carry it.
                    pdfTask.RunClash = ExportToClashPDFCheckbox.IsChecked == true && (bool)CombinedFileCheckBox.IsChecked != true;
                    // Upload is requested only on these one-view tasks. With Upload ticked, these
                    // tasks are created even when Individual PDFs is off.
                    pdfTask.UploadToPCT = (bool)UploadToPCTCheckbox.IsChecked == true;
                    taskList.Add(pdfTask);
                }
            }
            return taskList;
        }

        /// <summary>
        /// Closes without exporting or saving anything.
        /// </summary>
        private void CancelLabel_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Writes the current print settings as tab-separated fields in the order Loaded reads them
        /// back: raster index, colour index, vector flag, then links, reference planes,
        /// unreferenced tags, region edges, scope boxes, crop boundaries and halftone. Flags are
        /// written as True or False, which Convert.ToBoolean reads back, and the reader ignores the
        /// empty fields appended at the end. The folder is created first in case it does not exist.
        /// </summary>
        private void SaveAsDefaultsButton_Click(object sender, RoutedEventArgs e)
        {
            string temp_directory = MyDocsPath + @"\RFTools Files\";
            Directory.CreateDirectory(temp_directory);

            string inifile = temp_directory + "RFSettings.ini";
            string SharedParamsText = RasterQualityComboBox.SelectedIndex.ToString() + "\t" + ColorsComboBox.SelectedIndex.ToString() + "\t" + VectorRadioButton.IsChecked.ToString() + "\t" + LinksInBlueCheckbox.IsChecked.ToString() + "\t" + HideRefPlanesCheckbox.IsChecked.ToString() + "\t" + HideUnreferencedViewTagsCheckbox.IsChecked.ToString() + "\t" + MaskRegionEdgesCheckbox.IsChecked.ToString() + "\t" + HideScopeBoxesCheckbox.IsChecked.ToString() + "\t" + HideCropBoundariesCheckbox.IsChecked.ToString() + "\t" + ReplaceHalftoneCheckbox.IsChecked.ToString() + "\t" + "\t" + "\t" + "\t" + "\t";
            FileRoutines.WriteorCreateValueAndIni(inifile, "RFAutomatorPrintSettings", SharedParamsText);

            MessageBox.Show("Defaults saved to " + inifile, "Write Default Settings");
        }

        /// <summary>
        /// Clears the saved print settings, so Loaded finds an empty value and keeps the XAML
        /// defaults. It then sets the controls to those same defaults now: High quality, Color,
        /// vector processing and the XAML check states.
        /// </summary>
        private void ResetDefaultsLabel_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            string temp_directory = MyDocsPath + @"\RFTools Files\";
            Directory.CreateDirectory(temp_directory);

            string inifile = temp_directory + "RFSettings.ini";
            string SharedParamsText = "";
            FileRoutines.WriteorCreateValueAndIni(inifile, "RFAutomatorPrintSettings", SharedParamsText);

            RasterQualityComboBox.SelectedIndex = 2;
            ColorsComboBox.SelectedIndex = 0;
            VectorRadioButton.IsChecked = true;
            LinksInBlueCheckbox.IsChecked = true;
            HideRefPlanesCheckbox.IsChecked = true;
            HideUnreferencedViewTagsCheckbox.IsChecked = true;
            MaskRegionEdgesCheckbox.IsChecked = false;
            HideScopeBoxesCheckbox.IsChecked = true;
            HideCropBoundariesCheckbox.IsChecked = true;
            ReplaceHalftoneCheckbox.IsChecked = false;

            MessageBox.Show("Defaults have been reset.", "Reset Default Settings");
        }
    }
}

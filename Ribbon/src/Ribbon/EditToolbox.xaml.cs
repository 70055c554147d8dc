/*
 * Adds or edits one toolbox item on disk through a single dialog window. The constructor takes a
 * ToolboxEditItem, and SetInitialFieldValuesAndVisibility picks a layout from its ItemType and
 * fills the fields. The change handlers keep row visibility, the sample DLL signature and the
 * copy-or-link radios in step as the user types. On save, UpdateButton_Click renames the item
 * folder if its name changed, finds or names the settings text file, checks the required fields
 * and writes each key through FileRoutines.WriteorCreateValueAndIni, copying images or files into
 * the folder when asked. The title text in ItemTypeTitle doubles as the mode: save routing and the
 * edit-time radio defaults compare against its exact strings, while OriginalFolderName tells an
 * edit from an add.
 */
using Revit.GARRILOR;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;


namespace Ribbon
{
    public partial class EditToolbox : Window
    {
        /// <summary>
        /// Stays false through InitializeComponent, so the handlers that test it ignore Checked,
        /// SelectionChanged and TextChanged events raised while the markup applies its defaults.
        /// Only the item-taking constructor sets it true. A window built with the parameterless
        /// constructor therefore never runs the gated visibility or sample-signature logic.
        /// </summary>
        private bool DoneInitializing = false;
        /// <summary>
        /// The item handed to the constructor; its ItemType picks the layout, and its FolderPath
        /// and Path feed the parent folder box. It is null when the parameterless constructor is
        /// used, and the flag-gated handlers do not reach it then.
        /// </summary>
        private ToolboxEditItem GlobalReceivedToolboxEditItem;
        /// <summary>
        /// Empty for every New layout and for the toolbox; for a tab, panel, button or pulldown
        /// button it holds the item's folder name as loaded. Save compares it with the name box to
        /// choose between renaming an existing folder and refusing an existing one for an add.
        /// Delete uses it to find the folder, so the folder deleted is the one as loaded, not as
        /// retyped.
        /// </summary>
        private string OriginalFolderName = "";
        /// <summary>
        /// Public and empty unless a tab is saved with the secondary-folder radio chosen and a
        /// parent folder that differs from the received item's Path. In that case it holds that
        /// parent folder text, so it can be read from outside once the dialog is done.
        /// </summary>
        public string FolderPath2ToSet = "";

        /// <summary>
        /// Builds the controls only; with no item received and DoneInitializing left false, the
        /// window shows the markup defaults and the gated handlers stay inert.
        /// </summary>
        public EditToolbox()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Sets the flag and stores the item before filling the fields, so TextChanged and
        /// SelectionChanged handlers raised while SetInitialFieldValuesAndVisibility assigns values
        /// already see the received item and run their logic.
        /// </summary>
        public EditToolbox(ToolboxEditItem ReceivedToolboxEditItem)
        {
            InitializeComponent();
            DoneInitializing = true;
            GlobalReceivedToolboxEditItem = ReceivedToolboxEditItem;
            SetInitialFieldValuesAndVisibility();
        }

        /// <summary>
        /// Chooses one of nine layouts from the item's ItemType. The four New values are matched
        /// case-sensitively and fill only the parent folder, while toolbox, tab, panel, button and
        /// pulldownbutton are matched in lower case and load every stored setting. Each branch sets
        /// the title, which later drives save routing, and shows or hides whole rows. Hidden keeps
        /// each row's space in the StackPanel, so switching layouts does not shift the rows that
        /// stay. The image copy-or-link radios are set once after the branch.
        /// </summary>
        private void SetInitialFieldValuesAndVisibility()
        {
            //Hide DeleteLink to start
            DeleteLink.Visibility = System.Windows.Visibility.Hidden;

            //Set Textboxes and Visibility
            if (GlobalReceivedToolboxEditItem.ItemType == "NewTab")
            {
                // For the New values FolderPath is the folder the new item goes into, so it
                // becomes the editable parent folder and the folder name starts empty.
                // OriginalFolderName stays empty, which marks the later save as an add.
                Textbox_FolderLocation.Text = GlobalReceivedToolboxEditItem.FolderPath;

                // Only a new tab can choose between the toolbox folder and the secondary folder,
                // and tab layouts mark the label as required in red, matching the tab save check
                // that refuses an empty label.
                ItemTypeTitle.Text = "Add Tab";
                GridStoreInToolboxFolder.Visibility = System.Windows.Visibility.Visible;
                TextBlock_LabelTag.Text = "Label*:";
                TextBlock_LabelTag.Foreground = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(255, 0, 0));
                GridItemType.Visibility = System.Windows.Visibility.Hidden;
                GridLabel.Visibility = System.Windows.Visibility.Visible;
                GridMoveLabelToSide.Visibility = System.Windows.Visibility.Hidden;
                GridDescription.Visibility = System.Windows.Visibility.Hidden;
                GridImagePath.Visibility = System.Windows.Visibility.Hidden;
                GridImageWidth.Visibility = System.Windows.Visibility.Hidden;
                GridImageHeight.Visibility = System.Windows.Visibility.Hidden;
                ImageHorizontalAlignment.Visibility = System.Windows.Visibility.Hidden;
                GridBackroundColor.Visibility = System.Windows.Visibility.Visible;
                GridCornerRadius.Visibility = System.Windows.Visibility.Hidden;
                GridMinRevitYear.Visibility = System.Windows.Visibility.Visible;
                GridMaxRevitYear.Visibility = System.Windows.Visibility.Visible;
                GridStackVertical.Visibility = System.Windows.Visibility.Hidden;
                ActionsStack.Visibility = System.Windows.Visibility.Hidden;

            }
            else if (GlobalReceivedToolboxEditItem.ItemType == "NewPanel")
            {
                Textbox_FolderLocation.Text = GlobalReceivedToolboxEditItem.FolderPath;

                // A new panel gets the corner radius and stack-vertical rows that tabs lack, but
                // no required-label marking, since the panel save checks only the folder fields.
                ItemTypeTitle.Text = "Add Panel";
                GridStoreInToolboxFolder.Visibility = System.Windows.Visibility.Hidden;
                GridItemType.Visibility = System.Windows.Visibility.Hidden;
                GridLabel.Visibility = System.Windows.Visibility.Visible;
                GridMoveLabelToSide.Visibility = System.Windows.Visibility.Hidden;
                GridDescription.Visibility = System.Windows.Visibility.Hidden;
                GridImagePath.Visibility = System.Windows.Visibility.Hidden;
                GridImageWidth.Visibility = System.Windows.Visibility.Hidden;
                GridImageHeight.Visibility = System.Windows.Visibility.Hidden;
                ImageHorizontalAlignment.Visibility = System.Windows.Visibility.Hidden;
                GridBackroundColor.Visibility = System.Windows.Visibility.Visible;
                GridCornerRadius.Visibility = System.Windows.Visibility.Visible;
                GridMinRevitYear.Visibility = System.Windows.Visibility.Visible;
                GridMaxRevitYear.Visibility = System.Windows.Visibility.Visible;
                GridStackVertical.Visibility = System.Windows.Visibility.Visible;
                ActionsStack.Visibility = System.Windows.Visibility.Hidden;
            }
            else if (GlobalReceivedToolboxEditItem.ItemType == "NewButton")
            {
                Textbox_FolderLocation.Text = GlobalReceivedToolboxEditItem.FolderPath;

                // The generic Add Item layout is the only one that offers the Button or Pulldown
                // Button choice; the save reads that list's text to choose which settings file and
                // keys to write.
                ItemTypeTitle.Text = "Add Item";
                GridStoreInToolboxFolder.Visibility = System.Windows.Visibility.Hidden;
                // Selecting Button by its text makes an untouched item type save as a button;
                // picking Pulldown Button later hides the actions block through
                // ComboBox_ButtonItemType_SelectionChanged.
                ComboBox_ButtonItemType.Text = "Button";
                GridItemType.Visibility = System.Windows.Visibility.Visible;
                GridLabel.Visibility = System.Windows.Visibility.Visible;
                GridMoveLabelToSide.Visibility = System.Windows.Visibility.Visible;
                GridDescription.Visibility = System.Windows.Visibility.Visible;
                GridImagePath.Visibility = System.Windows.Visibility.Visible;
                GridImageWidth.Visibility = System.Windows.Visibility.Visible;
                GridImageHeight.Visibility = System.Windows.Visibility.Visible;
                ImageHorizontalAlignment.Visibility = System.Windows.Visibility.Hidden;
                GridBackroundColor.Visibility = System.Windows.Visibility.Visible;
                GridCornerRadius.Visibility = System.Windows.Visibility.Visible;
                GridMinRevitYear.Visibility = System.Windows.Visibility.Visible;
                GridMaxRevitYear.Visibility = System.Windows.Visibility.Visible;
                GridStackVertical.Visibility = System.Windows.Visibility.Hidden;
                // The event type starts blank, so the call below finds no selected event and hides
                // every action row until the user picks one.
                ComboBox_EventType.Text = "";
                ActionsStack.Visibility = System.Windows.Visibility.Visible;
                SetEventTypeFieldVisibility();
            }
            else if (GlobalReceivedToolboxEditItem.ItemType == "NewSubButton")
            {
                Textbox_FolderLocation.Text = GlobalReceivedToolboxEditItem.FolderPath;

                // A new sub-button always saves as a plain button, because the save matches the
                // Add Button title directly in its button branch, so no item type choice is shown.
                ItemTypeTitle.Text = "Add Button";
                GridStoreInToolboxFolder.Visibility = System.Windows.Visibility.Hidden;
                GridItemType.Visibility = System.Windows.Visibility.Hidden;
                GridLabel.Visibility = System.Windows.Visibility.Visible;
                GridMoveLabelToSide.Visibility = System.Windows.Visibility.Visible;
                GridDescription.Visibility = System.Windows.Visibility.Visible;
                GridImagePath.Visibility = System.Windows.Visibility.Visible;
                GridImageWidth.Visibility = System.Windows.Visibility.Visible;
                GridImageHeight.Visibility = System.Windows.Visibility.Visible;
                ImageHorizontalAlignment.Visibility = System.Windows.Visibility.Hidden;
                GridBackroundColor.Visibility = System.Windows.Visibility.Visible;
                GridCornerRadius.Visibility = System.Windows.Visibility.Visible;
                GridMinRevitYear.Visibility = System.Windows.Visibility.Visible;
                GridMaxRevitYear.Visibility = System.Windows.Visibility.Visible;
                GridStackVertical.Visibility = System.Windows.Visibility.Hidden;
                ActionsStack.Visibility = System.Windows.Visibility.Visible;
                SetEventTypeFieldVisibility();
            }
            else if (GlobalReceivedToolboxEditItem.ItemType.ToLower() == "toolbox")
            {
                // For the toolbox, FolderPath is the toolbox folder itself; it is shown read-only
                // as the parent folder, the folder name row is hidden, and the save writes
                // ToolboxSettings.txt straight into that folder.
                string ReceivedParentFolderPath = GlobalReceivedToolboxEditItem.FolderPath ?? string.Empty;
                // Trailing separators are trimmed so exactly one is added back when the image path
                // is made relative: C:\Tb\ and C:\Tb both give the parent C:\Tb\.
                string ReceivedFolderPathTrimmed = (ReceivedParentFolderPath).TrimEnd(Path.DirectorySeparatorChar);

                Textbox_FolderLocation.Text = GlobalReceivedToolboxEditItem.FolderPath;
                // Stored labels may hold real line breaks; they are shown as the two characters
                // backslash and n so the single-line box can display and edit them.
                Textbox_Label.Text = GlobalReceivedToolboxEditItem.Label?.Replace("\n", "\\n");
                Checkbox_MoveLabelToSide.IsChecked = GlobalReceivedToolboxEditItem.MoveLabelToSide;
                Textbox_Description.Text = GlobalReceivedToolboxEditItem.Description;
                // An image stored directly in the toolbox folder shows as its bare file name; any
                // other non-null path is passed through ConvertPathToSystemVariables inside
                // ConvertToRelativePath.
                Textbox_ImagePath.Text = ConvertToRelativePath(GlobalReceivedToolboxEditItem.ImagePath, ReceivedFolderPathTrimmed + Path.DirectorySeparatorChar);
                Textbox_ImageWidth.Text = GlobalReceivedToolboxEditItem.ImageWidth;
                Textbox_ImageHeight.Text = GlobalReceivedToolboxEditItem.ImageHeight;
                ComboBox_HorizontalAlignment.Text = GlobalReceivedToolboxEditItem.ImageHorizontalAlignment;
                Textbox_BackgroundColor.Text = GlobalReceivedToolboxEditItem.BackgroundColor;
                Textbox_CornerRadius.Text = GlobalReceivedToolboxEditItem.PanelCornerRadius;
                Textbox_MinRevitYear.Text = GlobalReceivedToolboxEditItem.MinRevitYear;
                Textbox_MaxRevitYear.Text = GlobalReceivedToolboxEditItem.MaxRevitYear;
                Checkbox_StackVertical.IsChecked = GlobalReceivedToolboxEditItem.StackVertical;

                // Once an item exists its parent folder cannot be edited here; grey text and label
                // mark the field read-only, and the save builds every path from this unchanged
                // parent.
                Textbox_FolderLocation.IsReadOnly = true;
                Textbox_FolderLocation.Foreground = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(85, 85, 85));
                ParentFolderLabel.Foreground = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(85, 85, 85));

                ItemTypeTitle.Text = "Edit Toolbox Settings";
                GridFolderName.Visibility = System.Windows.Visibility.Hidden;
                // The toolbox image is optional, so its label loses the red asterisk and red
                // colour the markup gives it.
                ImagePathLabel.Text = "Image Path:";
                ImagePathLabel.Foreground = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(0, 0, 0));
                GridStoreInToolboxFolder.Visibility = System.Windows.Visibility.Hidden;
                GridItemType.Visibility = System.Windows.Visibility.Hidden;
                GridLabel.Visibility = System.Windows.Visibility.Hidden;
                GridMoveLabelToSide.Visibility = System.Windows.Visibility.Hidden;
                GridDescription.Visibility = System.Windows.Visibility.Hidden;
                GridImagePath.Visibility = System.Windows.Visibility.Visible;
                GridImageWidth.Visibility = System.Windows.Visibility.Visible;
                GridImageHeight.Visibility = System.Windows.Visibility.Visible;
                // Only the toolbox layout shows the horizontal alignment row, and only the toolbox
                // save writes the ImageHorizontalAlignment key.
                ImageHorizontalAlignment.Visibility = System.Windows.Visibility.Visible;
                GridBackroundColor.Visibility = System.Windows.Visibility.Visible;
                GridCornerRadius.Visibility = System.Windows.Visibility.Hidden;
                GridMinRevitYear.Visibility = System.Windows.Visibility.Hidden;
                GridMaxRevitYear.Visibility = System.Windows.Visibility.Hidden;
                GridStackVertical.Visibility = System.Windows.Visibility.Hidden;
                ActionsStack.Visibility = System.Windows.Visibility.Hidden;
            }
            else if (GlobalReceivedToolboxEditItem.ItemType.ToLower() == "tab")
            {
                // Only existing items offer Delete; the link stays hidden for every New value and
                // for the toolbox.
                DeleteLink.Visibility = System.Windows.Visibility.Visible;

                //Get path info 
                string ReceivedParentFolderPath = GlobalReceivedToolboxEditItem.FolderPath ?? string.Empty;
                // The item's own folder is split into parent and name after trimming trailing
                // separators, because Path.GetFileName of a path ending in a separator is empty.
                // For example C:\Tb\Tab1\ becomes name Tab1 and parent C:\Tb.
                string ReceivedFolderPathTrimmed = (ReceivedParentFolderPath).TrimEnd(Path.DirectorySeparatorChar);

                Textbox_FolderName.Text = Path.GetFileName(ReceivedFolderPathTrimmed);
                // Remembering the loaded name lets the save detect a rename and lets Delete find
                // the folder even after the name box has been changed.
                OriginalFolderName = Textbox_FolderName.Text;
                Textbox_FolderLocation.Text = Path.GetDirectoryName(ReceivedFolderPathTrimmed);

                Textbox_Label.Text = GlobalReceivedToolboxEditItem.Label?.Replace("\n", "\\n");
                Checkbox_MoveLabelToSide.IsChecked = GlobalReceivedToolboxEditItem.MoveLabelToSide;
                Textbox_Description.Text = GlobalReceivedToolboxEditItem.Description;
                Textbox_ImagePath.Text = ConvertToRelativePath(GlobalReceivedToolboxEditItem.ImagePath, ReceivedFolderPathTrimmed + Path.DirectorySeparatorChar);
                Textbox_ImageWidth.Text = GlobalReceivedToolboxEditItem.ImageWidth;
                Textbox_ImageHeight.Text = GlobalReceivedToolboxEditItem.ImageHeight;
                Textbox_BackgroundColor.Text = GlobalReceivedToolboxEditItem.BackgroundColor;
                Textbox_CornerRadius.Text = GlobalReceivedToolboxEditItem.PanelCornerRadius;
                Textbox_MinRevitYear.Text = GlobalReceivedToolboxEditItem.MinRevitYear;
                Textbox_MaxRevitYear.Text = GlobalReceivedToolboxEditItem.MaxRevitYear;
                Checkbox_StackVertical.IsChecked = GlobalReceivedToolboxEditItem.StackVertical;
                Textbox_FolderLocation.IsReadOnly = true;
                Textbox_FolderLocation.Foreground = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(85, 85, 85));
                ParentFolderLabel.Foreground = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(85, 85, 85));

                // Tabs show only label, background colour and the Revit year range, the same keys
                // the tab save writes.
                ItemTypeTitle.Text = "Edit Tab Settings";
                GridStoreInToolboxFolder.Visibility = System.Windows.Visibility.Hidden;
                TextBlock_LabelTag.Text = "Label*:";
                TextBlock_LabelTag.Foreground = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(255, 0, 0));
                GridItemType.Visibility = System.Windows.Visibility.Hidden;
                GridLabel.Visibility = System.Windows.Visibility.Visible;
                GridMoveLabelToSide.Visibility = System.Windows.Visibility.Hidden;
                GridDescription.Visibility = System.Windows.Visibility.Hidden;
                GridImagePath.Visibility = System.Windows.Visibility.Hidden;
                GridImageWidth.Visibility = System.Windows.Visibility.Hidden;
                GridImageHeight.Visibility = System.Windows.Visibility.Hidden;
                ImageHorizontalAlignment.Visibility = System.Windows.Visibility.Hidden;
                GridBackroundColor.Visibility = System.Windows.Visibility.Visible;
                GridCornerRadius.Visibility = System.Windows.Visibility.Hidden;
                GridMinRevitYear.Visibility = System.Windows.Visibility.Visible;
                GridMaxRevitYear.Visibility = System.Windows.Visibility.Visible;
                GridStackVertical.Visibility = System.Windows.Visibility.Hidden;
                ActionsStack.Visibility = System.Windows.Visibility.Hidden;
            }
            else if (GlobalReceivedToolboxEditItem.ItemType.ToLower() == "panel")
            {
                // Panel editing mirrors the tab loading steps but shows the corner radius and
                // stack-vertical rows and drops the required-label marking, matching the panel
                // save.
                DeleteLink.Visibility = System.Windows.Visibility.Visible;

                //Get path info 
                string ReceivedParentFolderPath = GlobalReceivedToolboxEditItem.FolderPath ?? string.Empty;
                string ReceivedFolderPathTrimmed = (ReceivedParentFolderPath).TrimEnd(Path.DirectorySeparatorChar);

                Textbox_FolderName.Text = Path.GetFileName(ReceivedFolderPathTrimmed);
                OriginalFolderName = Textbox_FolderName.Text;
                Textbox_FolderLocation.Text = Path.GetDirectoryName(ReceivedFolderPathTrimmed);

                Textbox_Label.Text = GlobalReceivedToolboxEditItem.Label?.Replace("\n", "\\n");
                Checkbox_MoveLabelToSide.IsChecked = GlobalReceivedToolboxEditItem.MoveLabelToSide;
                Textbox_Description.Text = GlobalReceivedToolboxEditItem.Description;
                Textbox_ImagePath.Text = ConvertToRelativePath(GlobalReceivedToolboxEditItem.ImagePath, ReceivedFolderPathTrimmed + Path.DirectorySeparatorChar);
                Textbox_ImageWidth.Text = GlobalReceivedToolboxEditItem.ImageWidth;
                Textbox_ImageHeight.Text = GlobalReceivedToolboxEditItem.ImageHeight;
                Textbox_BackgroundColor.Text = GlobalReceivedToolboxEditItem.BackgroundColor;
                Textbox_CornerRadius.Text = GlobalReceivedToolboxEditItem.PanelCornerRadius;
                Textbox_MinRevitYear.Text = GlobalReceivedToolboxEditItem.MinRevitYear;
                Textbox_MaxRevitYear.Text = GlobalReceivedToolboxEditItem.MaxRevitYear;
                Checkbox_StackVertical.IsChecked = GlobalReceivedToolboxEditItem.StackVertical;
                Textbox_FolderLocation.IsReadOnly = true;
                Textbox_FolderLocation.Foreground = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(85, 85, 85));
                ParentFolderLabel.Foreground = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(85, 85, 85));

                ItemTypeTitle.Text = "Edit Panel Settings";
                GridStoreInToolboxFolder.Visibility = System.Windows.Visibility.Hidden;
                GridItemType.Visibility = System.Windows.Visibility.Hidden;
                GridLabel.Visibility = System.Windows.Visibility.Visible;
                GridMoveLabelToSide.Visibility = System.Windows.Visibility.Hidden;
                GridDescription.Visibility = System.Windows.Visibility.Hidden;
                GridImagePath.Visibility = System.Windows.Visibility.Hidden;
                GridImageWidth.Visibility = System.Windows.Visibility.Hidden;
                GridImageHeight.Visibility = System.Windows.Visibility.Hidden;
                ImageHorizontalAlignment.Visibility = System.Windows.Visibility.Hidden;
                GridBackroundColor.Visibility = System.Windows.Visibility.Visible;
                GridCornerRadius.Visibility = System.Windows.Visibility.Visible;
                GridMinRevitYear.Visibility = System.Windows.Visibility.Visible;
                GridMaxRevitYear.Visibility = System.Windows.Visibility.Visible;
                GridStackVertical.Visibility = System.Windows.Visibility.Visible;
                ActionsStack.Visibility = System.Windows.Visibility.Hidden;
            }
            else if (GlobalReceivedToolboxEditItem.ItemType.ToLower() == "button")
            {
                DeleteLink.Visibility = System.Windows.Visibility.Visible;

                //Get path info 
                string ReceivedParentFolderPath = GlobalReceivedToolboxEditItem.FolderPath ?? string.Empty;
                string ReceivedFolderPathTrimmed = (ReceivedParentFolderPath).TrimEnd(Path.DirectorySeparatorChar);

                Textbox_FolderName.Text = Path.GetFileName(ReceivedFolderPathTrimmed);
                OriginalFolderName = Textbox_FolderName.Text;
                Textbox_FolderLocation.Text = Path.GetDirectoryName(ReceivedFolderPathTrimmed);

                Textbox_Label.Text = GlobalReceivedToolboxEditItem.Label?.Replace("\n", "\\n");
                Checkbox_MoveLabelToSide.IsChecked = GlobalReceivedToolboxEditItem.MoveLabelToSide;
                Textbox_Description.Text = GlobalReceivedToolboxEditItem.Description;
                Textbox_ImagePath.Text = ConvertToRelativePath(GlobalReceivedToolboxEditItem.ImagePath, ReceivedFolderPathTrimmed + Path.DirectorySeparatorChar);
                Textbox_ImageWidth.Text = GlobalReceivedToolboxEditItem.ImageWidth;
                Textbox_ImageHeight.Text = GlobalReceivedToolboxEditItem.ImageHeight;
                // Buttons read ButtonBackgroundColor and ButtonCornerRadius into the same boxes
                // that tabs and panels fill from BackgroundColor and PanelCornerRadius; the save
                // writes each back under the key family it came from.
                Textbox_BackgroundColor.Text = GlobalReceivedToolboxEditItem.ButtonBackgroundColor;
                Textbox_CornerRadius.Text = GlobalReceivedToolboxEditItem.ButtonCornerRadius;
                Textbox_MinRevitYear.Text = GlobalReceivedToolboxEditItem.MinRevitYear;
                Textbox_MaxRevitYear.Text = GlobalReceivedToolboxEditItem.MaxRevitYear;
                Checkbox_StackVertical.IsChecked = GlobalReceivedToolboxEditItem.StackVertical;
                // The stored event type is applied first so the relative-path decision below can
                // read it back from ComboBox_EventType.Text.
                ComboBox_EventType.Text = GlobalReceivedToolboxEditItem.EventType;
                // Path is one stored value read three ways: raw into the path box, as the tool
                // name for RFTool, and, further down, as the MEP system category.
                Textbox_Path.Text = GlobalReceivedToolboxEditItem.Path;
                ComboBox_RFTool.Text = GlobalReceivedToolboxEditItem.Path ?? "";

                // ApplyTempViewTemplate stores a view template name in Path, not a file, so it is
                // kept as stored; for every other event type the path is made relative to the item
                // folder and passed through the system-variable conversion.
                if (ComboBox_EventType.Text != "ApplyTempViewTemplate") Textbox_Path.Text = ConvertToRelativePath(GlobalReceivedToolboxEditItem.Path, ReceivedFolderPathTrimmed + Path.DirectorySeparatorChar);
                Textbox_FamilyTypeName.Text = GlobalReceivedToolboxEditItem.FamilyTypeName;
                Textbox_DLLClassName.Text = GlobalReceivedToolboxEditItem.DLLClassName;
                Textbox_DLLFunctionName.Text = GlobalReceivedToolboxEditItem.DLLFunctionName;
                Checkbox_IncludeArgumentUIApplication.IsChecked = GlobalReceivedToolboxEditItem.DLLIncludeArgumentUIApplication;
                Checkbox_DLLIncludeArgumentString.IsChecked = GlobalReceivedToolboxEditItem.DLLIncludeArgumentString;
                Textbox_DLLArgumentString.Text = GlobalReceivedToolboxEditItem.DLLArgumentString;
                // MEP items store Path as [System] followed by the category, which the save writes
                // back the same way; removing the prefix turns [System]Duct into Duct so the
                // category list can match it.
                ComboBox_SystemCategory.Text = (GlobalReceivedToolboxEditItem.Path ?? "").Replace("[System]", "");
                Textbox_SystemType.Text = GlobalReceivedToolboxEditItem.SystemType;
                Textbox_SystemOffset.Text = GlobalReceivedToolboxEditItem.SystemOffset;
                Textbox_SystemWidth.Text = GlobalReceivedToolboxEditItem.SystemWidth;
                Textbox_SystemHeight.Text = GlobalReceivedToolboxEditItem.SystemHeight;
                Textbox_SystemDiameter.Text = GlobalReceivedToolboxEditItem.SystemDiameter;
                Textbox_SystemFamilyName.Text = GlobalReceivedToolboxEditItem.SystemFamilyName;

                // Same read-only parent folder treatment as tabs and panels, so the save rebuilds
                // the item folder from this unchanged parent and the possibly renamed folder name.
                Textbox_FolderLocation.IsReadOnly = true;
                Textbox_FolderLocation.Foreground = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(85, 85, 85));
                ParentFolderLabel.Foreground = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(85, 85, 85));

                ItemTypeTitle.Text = "Edit Button Settings";
                GridStoreInToolboxFolder.Visibility = System.Windows.Visibility.Hidden;
                GridItemType.Visibility = System.Windows.Visibility.Hidden;
                GridLabel.Visibility = System.Windows.Visibility.Visible;
                GridMoveLabelToSide.Visibility = System.Windows.Visibility.Visible;
                GridDescription.Visibility = System.Windows.Visibility.Visible;
                GridImagePath.Visibility = System.Windows.Visibility.Visible;
                GridImageWidth.Visibility = System.Windows.Visibility.Visible;
                GridImageHeight.Visibility = System.Windows.Visibility.Visible;
                ImageHorizontalAlignment.Visibility = System.Windows.Visibility.Hidden;
                GridBackroundColor.Visibility = System.Windows.Visibility.Visible;
                GridCornerRadius.Visibility = System.Windows.Visibility.Visible;
                GridMinRevitYear.Visibility = System.Windows.Visibility.Visible;
                GridMaxRevitYear.Visibility = System.Windows.Visibility.Visible;
                GridStackVertical.Visibility = System.Windows.Visibility.Hidden;
                ActionsStack.Visibility = System.Windows.Visibility.Visible;
                // Runs only after every value is loaded, so its checks read the final event type
                // selection and path text and the path radios start in the right state.
                SetEventTypeFieldVisibility();
            }
            else if (GlobalReceivedToolboxEditItem.ItemType.ToLower() == "pulldownbutton")
            {
                // A pulldown button loads the shared display fields only; its actions block stays
                // hidden because the pulldown save writes no event or path keys.
                DeleteLink.Visibility = System.Windows.Visibility.Visible;

                //Get path info 
                string ReceivedParentFolderPath = GlobalReceivedToolboxEditItem.FolderPath ?? string.Empty;
                string ReceivedFolderPathTrimmed = (ReceivedParentFolderPath).TrimEnd(Path.DirectorySeparatorChar);

                Textbox_FolderName.Text = Path.GetFileName(ReceivedFolderPathTrimmed);
                OriginalFolderName = Textbox_FolderName.Text;
                Textbox_FolderLocation.Text = Path.GetDirectoryName(ReceivedFolderPathTrimmed);

                Textbox_Label.Text = GlobalReceivedToolboxEditItem.Label?.Replace("\n", "\\n");
                Checkbox_MoveLabelToSide.IsChecked = GlobalReceivedToolboxEditItem.MoveLabelToSide;
                Textbox_Description.Text = GlobalReceivedToolboxEditItem.Description;
                Textbox_ImagePath.Text = ConvertToRelativePath(GlobalReceivedToolboxEditItem.ImagePath, ReceivedFolderPathTrimmed + Path.DirectorySeparatorChar);
                Textbox_ImageWidth.Text = GlobalReceivedToolboxEditItem.ImageWidth;
                Textbox_ImageHeight.Text = GlobalReceivedToolboxEditItem.ImageHeight;
                Textbox_BackgroundColor.Text = GlobalReceivedToolboxEditItem.ButtonBackgroundColor;
                Textbox_CornerRadius.Text = GlobalReceivedToolboxEditItem.ButtonCornerRadius;
                Textbox_MinRevitYear.Text = GlobalReceivedToolboxEditItem.MinRevitYear;
                Textbox_MaxRevitYear.Text = GlobalReceivedToolboxEditItem.MaxRevitYear;
                Checkbox_StackVertical.IsChecked = GlobalReceivedToolboxEditItem.StackVertical;
                Textbox_FolderLocation.IsReadOnly = true;
                Textbox_FolderLocation.Foreground = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(85, 85, 85));
                ParentFolderLabel.Foreground = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromRgb(85, 85, 85));

                ItemTypeTitle.Text = "Edit Pulldown Button Settings";
                GridStoreInToolboxFolder.Visibility = System.Windows.Visibility.Hidden;
                GridItemType.Visibility = System.Windows.Visibility.Hidden;
                GridLabel.Visibility = System.Windows.Visibility.Visible;
                GridMoveLabelToSide.Visibility = System.Windows.Visibility.Visible;
                GridDescription.Visibility = System.Windows.Visibility.Visible;
                GridImagePath.Visibility = System.Windows.Visibility.Visible;
                GridImageWidth.Visibility = System.Windows.Visibility.Visible;
                GridImageHeight.Visibility = System.Windows.Visibility.Visible;
                ImageHorizontalAlignment.Visibility = System.Windows.Visibility.Hidden;
                GridBackroundColor.Visibility = System.Windows.Visibility.Visible;
                GridCornerRadius.Visibility = System.Windows.Visibility.Visible;
                GridMinRevitYear.Visibility = System.Windows.Visibility.Visible;
                GridMaxRevitYear.Visibility = System.Windows.Visibility.Visible;
                GridStackVertical.Visibility = System.Windows.Visibility.Hidden;
                ActionsStack.Visibility = System.Windows.Visibility.Hidden;
            }

            // Runs once after any layout: in edit mode a rooted image path, or one starting with
            // %, preselects Link to Original so re-saving an existing item does not copy its image
            // unless the user switches to Copy.
            SetImagePathRadioVisibility();

        }

        /// <summary>
        /// Shortens a path to a bare file name when the file lies directly in ParentPath, which
        /// must end with a separator; the match ignores case. For example with parent c:\tb\tab1\,
        /// c:\tb\tab1\icon.png gives icon.png, while c:\tb\tab1\img\icon.png leaves the remainder
        /// img\icon.png, which still holds a separator, so the full path is kept. Every non-null
        /// result then goes through FileRoutines.ConvertPathToSystemVariables.
        /// </summary>
        private string ConvertToRelativePath(string ReceivedPath, string ParentPath)
        {
            // A null path, such as a missing setting, yields an empty box and skips the conversion
            // call.
            if (ReceivedPath == null) return "";
            if (ReceivedPath.ToLower().Contains(ParentPath.ToLower()))
            {
                string potentialRelativePath = ReceivedPath.ToLower().Replace(ParentPath.ToLower(), "");
                // Only files directly in the folder are shortened; a remainder with a separator
                // points into a subfolder, and the original path is kept.
                if (!potentialRelativePath.Contains(Path.DirectorySeparatorChar))
                {
                    ReceivedPath = potentialRelativePath;
                }
            }
            ReceivedPath = FileRoutines.ConvertPathToSystemVariables(ReceivedPath);

            return ReceivedPath;
        }

        #region Event Handlers
        /// <summary>
        /// With SizeToContent set to Height the window would grow with its rows; capping it at the
        /// primary screen height makes the ScrollViewer scroll instead of the window running off
        /// screen.
        /// </summary>
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            this.MaxHeight = SystemParameters.PrimaryScreenHeight;
        }


        /// <summary>
        /// Switches the parent folder box to the received item's Path; together with its partner
        /// below, the two radios swap the box between Path and FolderPath, replacing anything typed
        /// there.
        /// </summary>
        private void Radio_StoreInFolder2_Checked(object sender, RoutedEventArgs e)
        {
            if (DoneInitializing)
            {
                if (Radio_StoreInFolder2.IsChecked ?? false)
                {
                    Textbox_FolderLocation.Text = GlobalReceivedToolboxEditItem.Path;
                }
            }
        }

        /// <summary>
        /// Restores the parent folder box to the received FolderPath; the flag check keeps it inert
        /// until the item has been received.
        /// </summary>
        private void Radio_StoreInFolder1_Checked(object sender, RoutedEventArgs e)
        {
            if (DoneInitializing)
            {
                if (Radio_StoreInFolder1.IsChecked ?? false)
                {
                    Textbox_FolderLocation.Text = GlobalReceivedToolboxEditItem.FolderPath;
                }
            }
        }
        /// <summary>
        /// Reacts to the Add Item type list. ComboBoxItem.ToString includes its content, so the
        /// Pulldown Button entry is recognised by Contains("Pulldown"). A pulldown hides the
        /// actions block, matching the pulldown save, which writes no event fields; a button shows
        /// it again and recomputes the action rows for the current event type.
        /// </summary>
        private void ComboBox_ButtonItemType_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (DoneInitializing)
            {
                if (ComboBox_ButtonItemType.SelectedItem.ToString().Contains("Pulldown"))
                {
                    ActionsStack.Visibility = System.Windows.Visibility.Hidden;
                }
                else
                {

                    ActionsStack.Visibility = System.Windows.Visibility.Visible;
                    SetEventTypeFieldVisibility();
                }


            }
        }
        /// <summary>
        /// Shows exactly the action rows the selected event type needs and relabels the shared
        /// rows, since one path box and one name box serve several event types. The choice comes
        /// from the selected item's content, so nothing selected gives an empty string and hides
        /// every row. Values in hidden rows are not cleared and are still written on save. It ends
        /// by recomputing the path copy-or-link radios, whose rule depends on the event type.
        /// </summary>
        private void SetEventTypeFieldVisibility()
        {
            string EventTypeText = ((ComboBox_EventType.SelectedItem as ComboBoxItem)?.Content?.ToString() ?? "");

            // The browse button starts hidden and only the file-based types below, LoadFamilyType,
            // RunCSCode, ExecuteDLL and InsertGroup, show it again; the other types take a name or
            // address typed by hand.
            PathButton.Visibility = System.Windows.Visibility.Hidden;

            if (EventTypeText == "")
            {
                GridPath.Visibility = System.Windows.Visibility.Hidden;
                GridRFToolSelector.Visibility = System.Windows.Visibility.Hidden;
                GridFamilyTypeName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLClassName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLFunctionName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLIncludeArgumentUIApplication.Visibility = System.Windows.Visibility.Hidden;
                GridIncludeArgumentString.Visibility = System.Windows.Visibility.Hidden;
                GridArgumentString.Visibility = System.Windows.Visibility.Hidden;
                GridDLLExampleFormat.Visibility = System.Windows.Visibility.Hidden;
                GridSystemCategory.Visibility = System.Windows.Visibility.Hidden;
                GridSystemType.Visibility = System.Windows.Visibility.Hidden;
                GridSystemOffset.Visibility = System.Windows.Visibility.Hidden;
                GridSystemWidth.Visibility = System.Windows.Visibility.Hidden;
                GridSystemHeight.Visibility = System.Windows.Visibility.Hidden;
                GridSystemDiameter.Visibility = System.Windows.Visibility.Hidden;
                GridSystemFamilyName.Visibility = System.Windows.Visibility.Hidden;
            }
            else if (EventTypeText == "RFTool")
            {
                GridPath.Visibility = System.Windows.Visibility.Hidden;
                GridRFToolSelector.Visibility = System.Windows.Visibility.Visible;
                GridFamilyTypeName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLClassName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLFunctionName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLIncludeArgumentUIApplication.Visibility = System.Windows.Visibility.Hidden;
                GridIncludeArgumentString.Visibility = System.Windows.Visibility.Hidden;
                GridArgumentString.Visibility = System.Windows.Visibility.Hidden;
                GridDLLExampleFormat.Visibility = System.Windows.Visibility.Hidden;
                GridSystemCategory.Visibility = System.Windows.Visibility.Hidden;
                GridSystemType.Visibility = System.Windows.Visibility.Hidden;
                GridSystemOffset.Visibility = System.Windows.Visibility.Hidden;
                GridSystemWidth.Visibility = System.Windows.Visibility.Hidden;
                GridSystemHeight.Visibility = System.Windows.Visibility.Hidden;
                GridSystemDiameter.Visibility = System.Windows.Visibility.Hidden;
                GridSystemFamilyName.Visibility = System.Windows.Visibility.Hidden;

            }
            else if (EventTypeText == "LoadFamilyType")
            {
                PathButton.Visibility = System.Windows.Visibility.Visible;
                GridPath.Visibility = System.Windows.Visibility.Visible;
                // The same path and name rows serve several types, so each type that shows them
                // sets its own label text; here they ask for a family file and a type name.
                PathLabel.Text = "Family .rfa Path*:";
                FamilyTypeNameLabel.Text = "Family Type Name*:";
                GridRFToolSelector.Visibility = System.Windows.Visibility.Hidden;
                GridFamilyTypeName.Visibility = System.Windows.Visibility.Visible;
                GridDLLClassName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLFunctionName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLIncludeArgumentUIApplication.Visibility = System.Windows.Visibility.Hidden;
                GridIncludeArgumentString.Visibility = System.Windows.Visibility.Hidden;
                GridArgumentString.Visibility = System.Windows.Visibility.Hidden;
                GridDLLExampleFormat.Visibility = System.Windows.Visibility.Hidden;
                GridSystemCategory.Visibility = System.Windows.Visibility.Hidden;
                GridSystemType.Visibility = System.Windows.Visibility.Hidden;
                GridSystemOffset.Visibility = System.Windows.Visibility.Hidden;
                GridSystemWidth.Visibility = System.Windows.Visibility.Hidden;
                GridSystemHeight.Visibility = System.Windows.Visibility.Hidden;
                GridSystemDiameter.Visibility = System.Windows.Visibility.Hidden;
                GridSystemFamilyName.Visibility = System.Windows.Visibility.Hidden;
            }
            else if (EventTypeText == "MEPSystemType")
            {
                // MEP items need no file: at save time Path is built from the system category, and
                // the type name row holds the name to use.
                GridPath.Visibility = System.Windows.Visibility.Hidden;
                GridRFToolSelector.Visibility = System.Windows.Visibility.Hidden;
                GridFamilyTypeName.Visibility = System.Windows.Visibility.Visible;
                GridDLLClassName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLFunctionName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLIncludeArgumentUIApplication.Visibility = System.Windows.Visibility.Hidden;
                GridIncludeArgumentString.Visibility = System.Windows.Visibility.Hidden;
                GridArgumentString.Visibility = System.Windows.Visibility.Hidden;
                GridDLLExampleFormat.Visibility = System.Windows.Visibility.Hidden;
                GridSystemCategory.Visibility = System.Windows.Visibility.Visible;
                GridSystemOffset.Visibility = System.Windows.Visibility.Visible;
                GridSystemWidth.Visibility = System.Windows.Visibility.Visible;
                GridSystemHeight.Visibility = System.Windows.Visibility.Visible;
                GridSystemDiameter.Visibility = System.Windows.Visibility.Visible;
                GridSystemFamilyName.Visibility = System.Windows.Visibility.Visible;

                // The system type row appears only for Duct and Pipe; changing the category reruns
                // this method through ComboBox_SystemCategory_SelectionChanged so the row follows
                // the choice.
                string SelectedSystemCategory = ((ComboBox_SystemCategory.SelectedItem as ComboBoxItem)?.Content?.ToString() ?? "");
                if (SelectedSystemCategory == "Duct" || SelectedSystemCategory == "Pipe")
                    GridSystemType.Visibility = System.Windows.Visibility.Visible;
                else
                    GridSystemType.Visibility = System.Windows.Visibility.Hidden;
            }
            else if (EventTypeText == "ApplyTempViewTemplate")
            {
                // The path box holds a view template name here, and the browse button stays hidden
                // since no file is picked; this type also gets no copy-or-link radios.
                GridPath.Visibility = System.Windows.Visibility.Visible;
                PathLabel.Text = "View Template Name*:";
                GridRFToolSelector.Visibility = System.Windows.Visibility.Hidden;
                GridFamilyTypeName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLClassName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLFunctionName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLIncludeArgumentUIApplication.Visibility = System.Windows.Visibility.Hidden;
                GridIncludeArgumentString.Visibility = System.Windows.Visibility.Hidden;
                GridArgumentString.Visibility = System.Windows.Visibility.Hidden;
                GridDLLExampleFormat.Visibility = System.Windows.Visibility.Hidden;
                GridSystemCategory.Visibility = System.Windows.Visibility.Hidden;
                GridSystemType.Visibility = System.Windows.Visibility.Hidden;
                GridSystemOffset.Visibility = System.Windows.Visibility.Hidden;
                GridSystemWidth.Visibility = System.Windows.Visibility.Hidden;
                GridSystemHeight.Visibility = System.Windows.Visibility.Hidden;
                GridSystemDiameter.Visibility = System.Windows.Visibility.Hidden;
                GridSystemFamilyName.Visibility = System.Windows.Visibility.Hidden;
            }
            else if (EventTypeText == "Link")
            {
                // Link takes a folder or address typed by hand; it gets no copy-or-link radios, so
                // the save stores the text as typed.
                GridPath.Visibility = System.Windows.Visibility.Visible;
                PathLabel.Text = "Folder or URL Path*:";
                GridRFToolSelector.Visibility = System.Windows.Visibility.Hidden;
                GridFamilyTypeName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLClassName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLFunctionName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLIncludeArgumentUIApplication.Visibility = System.Windows.Visibility.Hidden;
                GridIncludeArgumentString.Visibility = System.Windows.Visibility.Hidden;
                GridArgumentString.Visibility = System.Windows.Visibility.Hidden;
                GridDLLExampleFormat.Visibility = System.Windows.Visibility.Hidden;
                GridSystemCategory.Visibility = System.Windows.Visibility.Hidden;
                GridSystemType.Visibility = System.Windows.Visibility.Hidden;
                GridSystemOffset.Visibility = System.Windows.Visibility.Hidden;
                GridSystemWidth.Visibility = System.Windows.Visibility.Hidden;
                GridSystemHeight.Visibility = System.Windows.Visibility.Hidden;
                GridSystemDiameter.Visibility = System.Windows.Visibility.Hidden;
                GridSystemFamilyName.Visibility = System.Windows.Visibility.Hidden;
            }
            else if (EventTypeText == "RunCSCode")
            {
                // A code file can be browsed and, when its path is rooted or starts with %, copied
                // into the item folder on save.
                PathButton.Visibility = System.Windows.Visibility.Visible;
                GridPath.Visibility = System.Windows.Visibility.Visible;
                PathLabel.Text = ".cs File Path*:";
                GridRFToolSelector.Visibility = System.Windows.Visibility.Hidden;
                GridFamilyTypeName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLClassName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLFunctionName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLIncludeArgumentUIApplication.Visibility = System.Windows.Visibility.Hidden;
                GridIncludeArgumentString.Visibility = System.Windows.Visibility.Hidden;
                GridArgumentString.Visibility = System.Windows.Visibility.Hidden;
                GridDLLExampleFormat.Visibility = System.Windows.Visibility.Hidden;
                GridSystemCategory.Visibility = System.Windows.Visibility.Hidden;
                GridSystemType.Visibility = System.Windows.Visibility.Hidden;
                GridSystemOffset.Visibility = System.Windows.Visibility.Hidden;
                GridSystemWidth.Visibility = System.Windows.Visibility.Hidden;
                GridSystemHeight.Visibility = System.Windows.Visibility.Hidden;
                GridSystemDiameter.Visibility = System.Windows.Visibility.Hidden;
                GridSystemFamilyName.Visibility = System.Windows.Visibility.Hidden;
            }
            else if (EventTypeText == "ExecuteDLL")
            {
                // Shows the class, function and argument rows plus a sample signature built from
                // them.
                PathButton.Visibility = System.Windows.Visibility.Visible;
                GridPath.Visibility = System.Windows.Visibility.Visible;
                PathLabel.Text = ".dll File Path*:";
                GridRFToolSelector.Visibility = System.Windows.Visibility.Hidden;
                GridFamilyTypeName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLClassName.Visibility = System.Windows.Visibility.Visible;
                GridDLLFunctionName.Visibility = System.Windows.Visibility.Visible;
                GridDLLIncludeArgumentUIApplication.Visibility = System.Windows.Visibility.Visible;
                GridIncludeArgumentString.Visibility = System.Windows.Visibility.Visible;
                GridArgumentString.Visibility = System.Windows.Visibility.Visible;
                GridDLLExampleFormat.Visibility = System.Windows.Visibility.Visible;
                GridSystemCategory.Visibility = System.Windows.Visibility.Hidden;
                GridSystemType.Visibility = System.Windows.Visibility.Hidden;
                GridSystemOffset.Visibility = System.Windows.Visibility.Hidden;
                GridSystemWidth.Visibility = System.Windows.Visibility.Hidden;
                GridSystemHeight.Visibility = System.Windows.Visibility.Hidden;
                GridSystemDiameter.Visibility = System.Windows.Visibility.Hidden;
                GridSystemFamilyName.Visibility = System.Windows.Visibility.Hidden;

                // Refreshed here because the sample is otherwise rebuilt only on edits and clicks,
                // so values loaded before the rows became visible still show in it.
                UpdateDLLExampleFormatText();
            }
            else if (EventTypeText == "InsertGroup")
            {
                // Reuses the path row for the source model and the type name row for the group
                // name, which the save stores under the FamilyTypeName key. InsertGroup is not
                // among the types given copy-or-link radios, so its path is written as typed.
                PathButton.Visibility = System.Windows.Visibility.Visible;
                GridPath.Visibility = System.Windows.Visibility.Visible;
                PathLabel.Text = "Source .rvt Path*:";
                FamilyTypeNameLabel.Text = "Group Name*:";
                GridRFToolSelector.Visibility = System.Windows.Visibility.Hidden;
                GridFamilyTypeName.Visibility = System.Windows.Visibility.Visible;
                GridDLLClassName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLFunctionName.Visibility = System.Windows.Visibility.Hidden;
                GridDLLIncludeArgumentUIApplication.Visibility = System.Windows.Visibility.Hidden;
                GridIncludeArgumentString.Visibility = System.Windows.Visibility.Hidden;
                GridArgumentString.Visibility = System.Windows.Visibility.Hidden;
                GridDLLExampleFormat.Visibility = System.Windows.Visibility.Hidden;
                GridSystemCategory.Visibility = System.Windows.Visibility.Hidden;
                GridSystemType.Visibility = System.Windows.Visibility.Hidden;
                GridSystemOffset.Visibility = System.Windows.Visibility.Hidden;
                GridSystemWidth.Visibility = System.Windows.Visibility.Hidden;
                GridSystemHeight.Visibility = System.Windows.Visibility.Hidden;
                GridSystemDiameter.Visibility = System.Windows.Visibility.Hidden;
                GridSystemFamilyName.Visibility = System.Windows.Visibility.Hidden;
            }
            SetPathRadioVisibility();

        }
        /// <summary>
        /// Builds a sample class and method declaration from the class and function boxes and the
        /// two argument checkboxes, splitting the class name at its last dot into namespace and
        /// class. For MyTools.Ribbon.Runner with function Go and both boxes ticked it shows
        /// namespace MyTools.Ribbon, class Runner and Go(string message, UIApplication
        /// MyUIApplication). With no dot the namespace line is left out. When both arguments are
        /// chosen the string comes first.
        /// </summary>
        private void UpdateDLLExampleFormatText()
        {
            // The checkbox click handlers call in without their own flag check, so this guard
            // leaves the sample untouched before the item is received.
            if (!DoneInitializing) return;
            string NamespaceString = "";
            string ClassString = Textbox_DLLClassName.Text;
            if (Textbox_DLLClassName.Text.Contains("."))
            {
                int LastDotIndex = Textbox_DLLClassName.Text.LastIndexOf('.');
                NamespaceString = Textbox_DLLClassName.Text.Substring(0, LastDotIndex);
                ClassString = Textbox_DLLClassName.Text.Substring(LastDotIndex + 1);
            }

            string ExampleFormatText = "Example DLL Class/Function Definition:\n";
            if (!string.IsNullOrEmpty(NamespaceString)) ExampleFormatText += ("    namespace " + NamespaceString + " {\n");
            ExampleFormatText += ("        public class " + ClassString + " {\n            public void " + Textbox_DLLFunctionName.Text + "(");
            if (Checkbox_DLLIncludeArgumentString.IsChecked.GetValueOrDefault() && Checkbox_IncludeArgumentUIApplication.IsChecked.GetValueOrDefault())
            {
                ExampleFormatText += ("string message, UIApplication MyUIApplication) {");
                Textblock_ExampleDLLSyntax.Text = ExampleFormatText;
            }
            else if (Checkbox_DLLIncludeArgumentString.IsChecked.GetValueOrDefault())
            {
                ExampleFormatText += ("string message) {");
                Textblock_ExampleDLLSyntax.Text = ExampleFormatText;
            }
            else if (Checkbox_IncludeArgumentUIApplication.IsChecked.GetValueOrDefault())
            {
                ExampleFormatText += ("UIApplication MyUIApplication) {");
                Textblock_ExampleDLLSyntax.Text = ExampleFormatText;
            }
            else
            {
                ExampleFormatText += (") {");
                Textblock_ExampleDLLSyntax.Text = ExampleFormatText;
            }
        }

        /// <summary>
        /// Recomputes the action rows on each new selection once the item is loaded.
        /// </summary>
        private void ComboBox_EventType_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (DoneInitializing)
            {
                SetEventTypeFieldVisibility();
            }

        }

        /// <summary>
        /// The category decides whether the system type row shows, so a category change reruns the
        /// whole action-row method.
        /// </summary>
        private void ComboBox_SystemCategory_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (DoneInitializing)
            {
                SetEventTypeFieldVisibility();
            }
        }

        /// <summary>
        /// Shows the copy-or-link choice only for an image path that points outside the folder:
        /// after system-variable conversion, a rooted path or one starting with % counts as
        /// outside, while a bare file name such as icon.png does not. Unlike the setup pass, it
        /// does not change which radio is checked, so the user's choice survives further typing.
        /// </summary>
        private void Textbox_ImagePath_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (DoneInitializing)
            {
                Radio_ImageCopyToToolbox.Visibility = System.Windows.Visibility.Hidden;
                Radio_ImageLinkToOrig.Visibility = System.Windows.Visibility.Hidden;
                if (!string.IsNullOrEmpty(Textbox_ImagePath.Text))
                {
                    string ConvertedImagePath = Revit.GARRILOR.FileRoutines.ConvertPathToSystemVariables(Textbox_ImagePath.Text);
                    if (Path.IsPathRooted(ConvertedImagePath) || ConvertedImagePath.StartsWith("%"))
                    {
                        Radio_ImageCopyToToolbox.Visibility = System.Windows.Visibility.Visible;
                        Radio_ImageLinkToOrig.Visibility = System.Windows.Visibility.Visible;
                    }
                    else
                    {
                        Radio_ImageCopyToToolbox.Visibility = System.Windows.Visibility.Hidden;
                        Radio_ImageLinkToOrig.Visibility = System.Windows.Visibility.Hidden;
                    }
                }
            }
        }

        /// <summary>
        /// Any path edit reruns the radio rule, which depends on both the path and the event type.
        /// </summary>
        private void Textbox_Path_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (DoneInitializing)
            {
                SetPathRadioVisibility();
            }
        }

        /// <summary>
        /// Hides both path radios, then shows them only for LoadFamilyType, RunCSCode and
        /// ExecuteDLL when the path, after system-variable conversion, is rooted or starts with %.
        /// The save copies a file only when Copy to Toolbox is checked and visible, so hiding the
        /// radios turns copying off. In edit mode showing them also checks Link to Original, so
        /// reopening an item with an absolute path does not copy by default; a new item keeps the
        /// Copy default from the markup.
        /// </summary>
        private void SetPathRadioVisibility()
        {
            Radio_PathCopyToToolbox.Visibility = System.Windows.Visibility.Hidden;
            Radio_PathLinkToOrig.Visibility = System.Windows.Visibility.Hidden;

            string EventTypeText = ((ComboBox_EventType.SelectedItem as ComboBoxItem)?.Content?.ToString() ?? "");

            if (EventTypeText == "LoadFamilyType" || EventTypeText == "RunCSCode" || EventTypeText == "ExecuteDLL")
            {
                if (!string.IsNullOrEmpty(Textbox_Path.Text))
                {
                    string ConvertedPath = Revit.GARRILOR.FileRoutines.ConvertPathToSystemVariables(Textbox_Path.Text);
                    if (Path.IsPathRooted(ConvertedPath) || ConvertedPath.StartsWith("%"))
                    {
                        // The mode test reads the title text: every edit title contains Edit and
                        // no add title does, so renaming a title can change this default.
                        if (ItemTypeTitle.Text.Contains("Edit")) Radio_PathLinkToOrig.IsChecked = true;
                        Radio_PathCopyToToolbox.Visibility = System.Windows.Visibility.Visible;
                        Radio_PathLinkToOrig.Visibility = System.Windows.Visibility.Visible;
                    }
                    else
                    {
                        Radio_PathCopyToToolbox.Visibility = System.Windows.Visibility.Hidden;
                        Radio_PathLinkToOrig.Visibility = System.Windows.Visibility.Hidden;
                    }
                }
            }
        }
        /// <summary>
        /// Same rule as the path radios, applied to the image path and without an event-type
        /// condition; it runs at the end of setup, while later typing goes through
        /// Textbox_ImagePath_TextChanged.
        /// </summary>
        private void SetImagePathRadioVisibility()
        {
            Radio_ImageCopyToToolbox.Visibility = System.Windows.Visibility.Hidden;
            Radio_ImageLinkToOrig.Visibility = System.Windows.Visibility.Hidden;

            if (!string.IsNullOrEmpty(Textbox_ImagePath.Text))
            {
                string ConvertedImagePath = Revit.GARRILOR.FileRoutines.ConvertPathToSystemVariables(Textbox_ImagePath.Text);
                if (Path.IsPathRooted(ConvertedImagePath) || ConvertedImagePath.StartsWith("%"))
                {
                    if (ItemTypeTitle.Text.Contains("Edit")) Radio_ImageLinkToOrig.IsChecked = true;
                    Radio_ImageCopyToToolbox.Visibility = System.Windows.Visibility.Visible;
                    Radio_ImageLinkToOrig.Visibility = System.Windows.Visibility.Visible;
                }
                else
                {
                    Radio_ImageCopyToToolbox.Visibility = System.Windows.Visibility.Hidden;
                    Radio_ImageLinkToOrig.Visibility = System.Windows.Visibility.Hidden;
                }
            }
        }
        /// <summary>
        /// Opens a Windows Forms file dialog filtered by event type and puts the choice in the path
        /// box, relative to the item folder built from the current parent and name boxes. A file
        /// picked from directly inside that folder becomes its bare name, which also hides the copy
        /// radios, while a file elsewhere keeps its full converted path. Cancelling leaves the box
        /// unchanged.
        /// </summary>
        private void PathButton_Click(object sender, RoutedEventArgs e)
        {
            string selectedFilePath = string.Empty;
            string filter = "All Files (*.*)|*.*";
            string EventTypeText = ((ComboBox_EventType.SelectedItem as ComboBoxItem)?.Content?.ToString() ?? "");

            if (EventTypeText == "LoadFamilyType")
            {
                filter = "Family Files (*.rfa)|*.rfa";
            }
            else if (EventTypeText == "RunCSCode")
            {
                filter = "C# Files (*.cs)|*.cs";
            }
            else if (EventTypeText == "ExecuteDLL")
            {
                filter = "DLL Files (*.dll)|*.dll";
            }
            else if (EventTypeText == "InsertGroup")
            {
                // Group sources may be project or template model files, so both extensions are
                // offered.
                filter = "Revit Model (*.rvt;*.rte)|*.rvt;*.rte";
            }

            System.Windows.Forms.OpenFileDialog openFileDialog = new System.Windows.Forms.OpenFileDialog
            {
                Title = "Select a file",
                Filter = filter
            };

            if (openFileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                selectedFilePath = openFileDialog.FileName;
                string ReceivedParentFolderPath = GlobalReceivedToolboxEditItem.FolderPath ?? string.Empty;
                string ReceivedFolderPathTrimmed = (ReceivedParentFolderPath).TrimEnd(Path.DirectorySeparatorChar);

                // The item folder is rebuilt from the boxes, not from the received item, so the
                // current name box text is used even before a rename is saved.
                selectedFilePath = ConvertToRelativePath(selectedFilePath, Textbox_FolderLocation.Text + Path.DirectorySeparatorChar + Textbox_FolderName.Text + Path.DirectorySeparatorChar);
                Textbox_Path.Text = selectedFilePath;
            }
        }
        /// <summary>
        /// Same flow as the path browser with a fixed image filter; setting the image box raises
        /// its TextChanged handler, which shows or hides the copy-or-link radios for the new value.
        /// </summary>
        private void ImagePathButton_Click(object sender, RoutedEventArgs e)
        {
            string selectedFilePath = string.Empty;
            string filter = "Image Files (*.jpg;*.png;*.bmp;*.ico)|*.jpg;*.png;*.bmp;*.ico";

            System.Windows.Forms.OpenFileDialog openFileDialog = new System.Windows.Forms.OpenFileDialog
            {
                Title = "Select a file",
                Filter = filter
            };

            if (openFileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                selectedFilePath = openFileDialog.FileName;
                string ReceivedParentFolderPath = GlobalReceivedToolboxEditItem.FolderPath ?? string.Empty;
                string ReceivedFolderPathTrimmed = (ReceivedParentFolderPath).TrimEnd(Path.DirectorySeparatorChar);

                selectedFilePath = ConvertToRelativePath(selectedFilePath, Textbox_FolderLocation.Text + Path.DirectorySeparatorChar + Textbox_FolderName.Text + Path.DirectorySeparatorChar);
                Textbox_ImagePath.Text = selectedFilePath;
            }
        }
        /// <summary>
        /// Keeps the sample signature in step with the class name as the user types.
        /// </summary>
        private void Textbox_DLLClassName_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (!DoneInitializing) return;
            UpdateDLLExampleFormatText();
        }

        private void Textbox_DLLFunctionName_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (!DoneInitializing) return;
            UpdateDLLExampleFormatText();
        }

        /// <summary>
        /// Click is raised by user clicks, not by setting IsChecked in code, so loading the stored
        /// checkbox state does not come through here; the sample is refreshed from
        /// SetEventTypeFieldVisibility instead.
        /// </summary>
        private void Checkbox_IncludeArgumentUIApplication_Click(object sender, RoutedEventArgs e)
        {
            UpdateDLLExampleFormatText();
        }

        private void Checkbox_DLLIncludeArgumentString_Click(object sender, RoutedEventArgs e)
        {
            UpdateDLLExampleFormatText();
        }

        /// <summary>
        /// Cancel closes without writing anything; a folder rename happens only on save.
        /// </summary>
        private void TextBlock_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Saves in a fixed order: rename the folder if an existing item's name changed, refuse an
        /// add into an existing folder, find the settings file in the target folder, then validate
        /// and write keys for the branch picked by the exact title text. A title string that
        /// matches no branch here writes nothing and leaves the window open. The window closes only
        /// after the last key of a branch is written; failed checks and caught errors keep it open.
        /// </summary>
        private void UpdateButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // For an edited item, a changed name moves the folder before anything is written,
                // so the settings lookup below finds the file in the renamed folder. If the new
                // name is taken, or the move throws, the user is told, the name box is set back
                // and the save goes on in the original folder.
                if (OriginalFolderName != "" && OriginalFolderName != Textbox_FolderName.Text)
                {
                    try
                    {
                        string OldFolderPath = Textbox_FolderLocation.Text + Path.DirectorySeparatorChar + OriginalFolderName;
                        string NewFolderPath = Textbox_FolderLocation.Text + Path.DirectorySeparatorChar + Textbox_FolderName.Text;
                        if (Directory.Exists(NewFolderPath))
                        {
                            MessageBox.Show("The chosen folder name already exists and cannot be used.  Folder will not be renamed.", "Folder Already Exists");
                            Textbox_FolderName.Text = OriginalFolderName;
                        }
                        else
                        {
                            // A missing old folder is not treated as an error: nothing is moved,
                            // and the write steps below create the new folder.
                            if (Directory.Exists(OldFolderPath))
                            {
                                Directory.Move(OldFolderPath, NewFolderPath);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        MessageBox.Show("Error in Renaming Folder.  Try again later, or try renaming the folder in Windows Explorer.\n\n" + ex.Message, "Error in Renaming Folder");
                        Textbox_FolderName.Text = OriginalFolderName;
                    }

                }
                // For an add OriginalFolderName is empty, so this stops the save before anything
                // is created when the chosen folder already exists. The toolbox layout also leaves
                // the name box empty, and the inequality test skips it.
                if (OriginalFolderName == "" && OriginalFolderName != Textbox_FolderName.Text)
                {
                    string ExistingPath = Textbox_FolderLocation.Text + Path.DirectorySeparatorChar + Textbox_FolderName.Text;
                    if (Directory.Exists(ExistingPath))
                    {
                        MessageBox.Show("The chosen folder name already exists and cannot be used.  Specify a different folder name.", "Folder Already Exists");
                        return;
                    }
                }
                // The target folder is parent plus name; for an add it may not exist yet, in which
                // case no settings file is found and each branch names a new one.
                string FolderPath = Textbox_FolderLocation.Text + Path.DirectorySeparatorChar + Textbox_FolderName.Text;
                string FilePath = "";
                //Work out FilePath
                if (Directory.Exists(FolderPath))
                {
                    //look for file containing settings.txt
                    foreach (string FoundPath in Directory.EnumerateFiles(FolderPath))
                    {
                        // The first file whose full path contains settings.txt in any case is
                        // taken, so a TabSettings.txt or ButtonSettings.txt already in the folder
                        // is reused rather than a second file being made.
                        bool IsSettingsFile = FoundPath.ToLower().Contains("settings.txt");
                        if (IsSettingsFile)
                        {
                            FilePath = FoundPath;
                            break;
                        }
                    }
                }
                // Tabs need parent, name and label; the label check is why the tab layouts show
                // that label in red.
                if (ItemTypeTitle.Text == "Add Tab" || ItemTypeTitle.Text == "Edit Tab Settings")//Edit or add tab
                {
                    //Error Checking
                    if (!string.IsNullOrEmpty(Textbox_FolderLocation.Text) && !string.IsNullOrEmpty(Textbox_FolderName.Text)
                        && !string.IsNullOrEmpty(Textbox_Label.Text))
                    {
                        // With the secondary-folder radio chosen the parent box holds the received
                        // Path unless the user retyped it; only a differing value is recorded in
                        // FolderPath2ToSet.
                        if (Radio_StoreInFolder2.IsChecked ?? false)
                            {
                            // Comparing against the received Path means a value equal to it leaves
                            // FolderPath2ToSet empty.
                            if (Textbox_FolderLocation.Text != GlobalReceivedToolboxEditItem.Path)
                            {
                                FolderPath2ToSet = Textbox_FolderLocation.Text;
                            }
                        }


                        //Set FilePath if blank and settings txt file wasn't found.
                        if (FilePath == "") FilePath = FolderPath + Path.DirectorySeparatorChar + "TabSettings.txt";


                        //Write out Settings
                        Directory.CreateDirectory(FolderPath);
                        // Directory.CreateDirectory does nothing for an existing folder, so the
                        // same steps serve add and edit; each key is then written by its own call
                        // into the found or default settings file.
                        FileRoutines.WriteorCreateValueAndIni(FilePath, "ItemType", "Tab");
                        FileRoutines.WriteorCreateValueAndIni(FilePath, "Label", Textbox_Label.Text);
                        FileRoutines.WriteorCreateValueAndIni(FilePath, "BackgroundColor", Textbox_BackgroundColor.Text ?? "");
                        FileRoutines.WriteorCreateValueAndIni(FilePath, "MinRevitYear", Textbox_MinRevitYear.Text ?? "");
                        FileRoutines.WriteorCreateValueAndIni(FilePath, "MaxRevitYear", Textbox_MaxRevitYear.Text ?? "");

                        this.Close();
                    }
                    else
                    {
                        MessageBox.Show("Please provide all required values.", "Missing Information");
                    }
                }
                else if (ItemTypeTitle.Text == "Add Panel" || ItemTypeTitle.Text == "Edit Panel Settings")//Edit or add panel
                {
                    //Error Checking
                    if (!string.IsNullOrEmpty(Textbox_FolderLocation.Text) && !string.IsNullOrEmpty(Textbox_FolderName.Text))
                    {
                        //Set FilePath if blank and settings txt file wasn't found.
                        if (FilePath == "") FilePath = FolderPath + Path.DirectorySeparatorChar + "PanelSettings.txt";


                        //Write out Settings
                        Directory.CreateDirectory(FolderPath);
                        // Panels require only the folder fields; Stack Vertical is written as the
                        // text True or False, the form every checkbox uses here.
                        FileRoutines.WriteorCreateValueAndIni(FilePath, "ItemType", "Panel");
                        FileRoutines.WriteorCreateValueAndIni(FilePath, "Label", Textbox_Label.Text);
                        FileRoutines.WriteorCreateValueAndIni(FilePath, "BackgroundColor", Textbox_BackgroundColor.Text ?? "");
                        FileRoutines.WriteorCreateValueAndIni(FilePath, "PanelCornerRadius", Textbox_CornerRadius.Text ?? "");
                        FileRoutines.WriteorCreateValueAndIni(FilePath, "MinRevitYear", Textbox_MinRevitYear.Text ?? "");
                        FileRoutines.WriteorCreateValueAndIni(FilePath, "MaxRevitYear", Textbox_MaxRevitYear.Text ?? "");
                        if (Checkbox_StackVertical.IsChecked ?? false)
                        {
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "StackVertical", "True");
                        }
                        else
                        {
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "StackVertical", "False");
                        }


                        this.Close();
                    }
                    else
                    {
                        MessageBox.Show("Please provide all required values.", "Missing Information");
                    }
                }
                else if (ItemTypeTitle.Text == "Add Item" || ItemTypeTitle.Text == "Add Button" || ItemTypeTitle.Text == "Edit Button Settings" || ItemTypeTitle.Text == "Edit Pulldown Button Settings")
                {
                    // Add Item follows the type list, Add Button is always a button, and Edit
                    // Button Settings is a button; Edit Pulldown Button Settings never sets the
                    // type list, so its empty text sends it to the pulldown branch below.
                    if ((ComboBox_ButtonItemType.Text == "Button") || (ItemTypeTitle.Text == "Add Button") || (ItemTypeTitle.Text == "Edit Button Settings"))
                    {
                        //Error Checking
                        if (!string.IsNullOrEmpty(Textbox_FolderLocation.Text) && !string.IsNullOrEmpty(Textbox_FolderName.Text))
                        {
                            // Each event type has its own required fields, checked in the same
                            // terms as the rows SetEventTypeFieldVisibility shows; the first
                            // missing value stops the save before the settings file is touched.
                            string EventTypeText = ((ComboBox_EventType.SelectedItem as ComboBoxItem)?.Content?.ToString() ?? "");
                            PathButton.Visibility = System.Windows.Visibility.Hidden;

                            if (EventTypeText == "")
                            {
                                MessageBox.Show("Please provide all required values.", "Missing Information");
                                return;
                            }
                            else if (EventTypeText == "RFTool" && string.IsNullOrEmpty(ComboBox_RFTool.Text))
                            {
                                MessageBox.Show("Please provide all required values.", "Missing Information");
                                return;
                            }
                            else if (EventTypeText == "LoadFamilyType" && (string.IsNullOrEmpty(Textbox_Path.Text) || string.IsNullOrEmpty(Textbox_FamilyTypeName.Text)))
                            {
                                MessageBox.Show("Please provide all required values.", "Missing Information");
                                return;
                            }
                            else if (EventTypeText == "InsertGroup" && (string.IsNullOrEmpty(Textbox_Path.Text) || string.IsNullOrEmpty(Textbox_FamilyTypeName.Text)))
                            {
                                MessageBox.Show("Please provide all required values.", "Missing Information");
                                return;
                            }
                            else if (EventTypeText == "MEPSystemType" && (string.IsNullOrEmpty(Textbox_FamilyTypeName.Text) || string.IsNullOrEmpty(ComboBox_SystemCategory.Text) || string.IsNullOrEmpty(Textbox_SystemFamilyName.Text)))
                            {
                                MessageBox.Show("Please provide all required values.", "Missing Information");
                                return;
                            }
                            else if (EventTypeText == "ApplyTempViewTemplate" && string.IsNullOrEmpty(Textbox_Path.Text))
                            {
                                MessageBox.Show("Please provide all required values.", "Missing Information");
                                return;
                            }
                            else if (EventTypeText == "Link" && string.IsNullOrEmpty(Textbox_Path.Text))
                            {
                                MessageBox.Show("Please provide all required values.", "Missing Information");
                                return;
                            }
                            else if (EventTypeText == "RunCSCode" && string.IsNullOrEmpty(Textbox_Path.Text))
                            {
                                MessageBox.Show("Please provide all required values.", "Missing Information");
                                return;
                            }
                            else if (EventTypeText == "ExecuteDLL" && (string.IsNullOrEmpty(Textbox_Path.Text) || string.IsNullOrEmpty(Textbox_DLLClassName.Text) || string.IsNullOrEmpty(Textbox_DLLFunctionName.Text)))
                            {
                                MessageBox.Show("Please provide all required values.", "Missing Information");
                                return;
                            }

                            //Set FilePath if blank and settings txt file wasn't found.
                            if (FilePath == "") FilePath = FolderPath + Path.DirectorySeparatorChar + "ButtonSettings.txt";

                            //Write out Settings
                            Directory.CreateDirectory(FolderPath);

                            // Every key is written whatever the event type, including fields whose
                            // rows are hidden, so values entered under another event type stay in
                            // the file.
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "ItemType", "Button");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "Label", Textbox_Label.Text);
                            // Checkbox states are written as the text True or False; an
                            // indeterminate state counts as False.
                            if (Checkbox_MoveLabelToSide.IsChecked ?? false)
                            {
                                FileRoutines.WriteorCreateValueAndIni(FilePath, "MoveLabelToSide", "True");
                            }
                            else
                            {
                                FileRoutines.WriteorCreateValueAndIni(FilePath, "MoveLabelToSide", "False");
                            }
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "Description", Textbox_Description.Text ?? "");
                            // The image is copied only when Copy to Toolbox is both checked and
                            // visible, and it is visible only for a rooted path or one starting
                            // with %. The copy overwrites a same-named file in the item folder,
                            // and it is skipped when source and target are the same file ignoring
                            // case, such as when re-saving an image already there.
                            if ((Radio_ImageCopyToToolbox.IsChecked ?? false) && Radio_ImageCopyToToolbox.Visibility == System.Windows.Visibility.Visible)
                            {
                                string NewImagePath = FolderPath + Path.DirectorySeparatorChar + Path.GetFileName(Textbox_ImagePath.Text);
                                string OriginalImagePath = Revit.GARRILOR.FileRoutines.ConvertPathFromSystemVariables(Textbox_ImagePath.Text);
                                try
                                {
                                    // A copy error is shown in a message and the remaining keys
                                    // are still written.
                                    if (OriginalImagePath.ToLower() != NewImagePath.ToLower()) File.Copy(OriginalImagePath, NewImagePath, true);
                                }
                                catch (Exception ex)
                                {
                                    MessageBox.Show(ex.Message, "Error in Copying Image");
                                }
                                // After a copy only the bare file name is stored, so it resolves
                                // against the item folder; otherwise the image box text is stored
                                // as typed.
                                FileRoutines.WriteorCreateValueAndIni(FilePath, "ImagePath", Path.GetFileName(Textbox_ImagePath.Text));
                            }
                            else
                            {
                                FileRoutines.WriteorCreateValueAndIni(FilePath, "ImagePath", Textbox_ImagePath.Text ?? "");
                            }
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "ImageWidth", Textbox_ImageWidth.Text ?? "");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "ImageHeight", Textbox_ImageHeight.Text ?? "");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "ButtonBackgroundColor", Textbox_BackgroundColor.Text ?? "");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "ButtonCornerRadius", Textbox_CornerRadius.Text ?? "");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "MinRevitYear", Textbox_MinRevitYear.Text ?? "");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "MaxRevitYear", Textbox_MaxRevitYear.Text ?? "");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "EventType", ComboBox_EventType.Text ?? "");
                            // Path depends on the event type: MEP items store [System] plus the
                            // category, RFTool stores the tool text, a copied file stores its bare
                            // name, and anything else stores the box text as typed, including view
                            // template names and links.
                            if (EventTypeText == "MEPSystemType")
                            {
                                // Choosing Pipe stores [System]Pipe, which the edit setup turns
                                // back into Pipe for the category list.
                                FileRoutines.WriteorCreateValueAndIni(FilePath, "Path", "[System]" + ComboBox_SystemCategory.Text);
                            }
                            else if (EventTypeText == "RFTool")
                            {
                                FileRoutines.WriteorCreateValueAndIni(FilePath, "Path", ComboBox_RFTool.Text ?? "");
                            }
                            else if ((Radio_PathCopyToToolbox.IsChecked ?? false) && Radio_PathCopyToToolbox.Visibility == System.Windows.Visibility.Visible)                            {
                                // Same copy rule as the image: the file goes into the item folder
                                // under its own name and only that name is stored.
                                string NewPath = FolderPath + Path.DirectorySeparatorChar + Path.GetFileName(Textbox_Path.Text);
                                string OriginalPath = Revit.GARRILOR.FileRoutines.ConvertPathFromSystemVariables(Textbox_Path.Text);
                                try
                                {
                                    if (OriginalPath.ToLower() != NewPath.ToLower()) File.Copy(OriginalPath, NewPath, true);
                                }
                                catch (Exception ex)
                                {
                                    MessageBox.Show(ex.Message, "Error in Copying File");
                                }
                                FileRoutines.WriteorCreateValueAndIni(FilePath, "Path", Path.GetFileName(Textbox_Path.Text));
                            }
                            else
                            {
                                FileRoutines.WriteorCreateValueAndIni(FilePath, "Path", Textbox_Path.Text ?? "");
                            }
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "FamilyTypeName", Textbox_FamilyTypeName.Text ?? "");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "DLLClassName", Textbox_DLLClassName.Text ?? "");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "DLLFunctionName", Textbox_DLLFunctionName.Text ?? "");
                            if (Checkbox_DLLIncludeArgumentString.IsChecked ?? false)
                            {
                                FileRoutines.WriteorCreateValueAndIni(FilePath, "DLLIncludeArgumentString", "True");
                            }
                            else
                            {
                                FileRoutines.WriteorCreateValueAndIni(FilePath, "DLLIncludeArgumentString", "False");
                            }
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "DLLArgumentString", Textbox_DLLArgumentString.Text ?? "");
                            if (Checkbox_IncludeArgumentUIApplication.IsChecked ?? false)
                            {
                                FileRoutines.WriteorCreateValueAndIni(FilePath, "DLLIncludeArgumentUIApplication", "True");
                            }
                            else
                            {
                                FileRoutines.WriteorCreateValueAndIni(FilePath, "DLLIncludeArgumentUIApplication", "False");
                            }
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "SystemFamilyName", Textbox_SystemFamilyName.Text ?? "");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "SystemType", Textbox_SystemType.Text ?? "");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "SystemOffset", Textbox_SystemOffset.Text ?? "");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "SystemWidth", Textbox_SystemWidth.Text ?? "");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "SystemHeight", Textbox_SystemHeight.Text ?? "");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "SystemDiameter", Textbox_SystemDiameter.Text ?? "");

                            // Closing after the last key means an exception during the writes
                            // leaves the dialog open with the outer error message.
                            this.Close();
                        }
                        else
                        {
                            MessageBox.Show("Please provide all required values.", "Missing Information");
                        }
                    }
                    else
                    {
                        //Error Checking
                        if (!string.IsNullOrEmpty(Textbox_FolderLocation.Text) && !string.IsNullOrEmpty(Textbox_FolderName.Text))
                        {
                            //Set FilePath if blank and settings txt file wasn't found.
                            if (FilePath == "") FilePath = FolderPath + Path.DirectorySeparatorChar + "PulldownButtonSettings.txt";

                            //Write out Settings
                            Directory.CreateDirectory(FolderPath);

                            // Pulldown buttons store display fields only; no event or path keys
                            // are written, matching the hidden actions block.
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "ItemType", "PulldownButton");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "Label", Textbox_Label.Text);
                            if (Checkbox_MoveLabelToSide.IsChecked ?? false)
                            {
                                FileRoutines.WriteorCreateValueAndIni(FilePath, "MoveLabelToSide", "True");
                            }
                            else
                            {
                                FileRoutines.WriteorCreateValueAndIni(FilePath, "MoveLabelToSide", "False");
                            }
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "Description", Textbox_Description.Text ?? "");
                            if ((Radio_ImageCopyToToolbox.IsChecked ?? false) && Radio_ImageCopyToToolbox.Visibility == System.Windows.Visibility.Visible)
                            {
                                string NewImagePath = FolderPath + Path.DirectorySeparatorChar + Path.GetFileName(Textbox_ImagePath.Text);
                                string OriginalImagePath = Revit.GARRILOR.FileRoutines.ConvertPathFromSystemVariables(Textbox_ImagePath.Text);
                                try
                                {
                                    if (OriginalImagePath.ToLower() != NewImagePath.ToLower()) File.Copy(OriginalImagePath, NewImagePath, true);
                                }
                                catch (Exception ex)
                                {
                                    MessageBox.Show(ex.Message, "Error in Copying Image");
                                }
                                // As for buttons, a copied image is stored by bare file name,
                                // resolved against the pulldown's own folder.
                                FileRoutines.WriteorCreateValueAndIni(FilePath, "ImagePath", Path.GetFileName(Textbox_ImagePath.Text));
                            }
                            else
                            {
                                FileRoutines.WriteorCreateValueAndIni(FilePath, "ImagePath", Textbox_ImagePath.Text ?? "");
                            }
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "ImageWidth", Textbox_ImageWidth.Text ?? "");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "ImageHeight", Textbox_ImageHeight.Text ?? "");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "ButtonBackgroundColor", Textbox_BackgroundColor.Text ?? "");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "ButtonCornerRadius", Textbox_CornerRadius.Text ?? "");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "MinRevitYear", Textbox_MinRevitYear.Text ?? "");
                            FileRoutines.WriteorCreateValueAndIni(FilePath, "MaxRevitYear", Textbox_MaxRevitYear.Text ?? "");

                            this.Close();
                        }
                        else
                        {
                            MessageBox.Show("Please provide all required values.", "Missing Information");
                        }
                    }


                }
                else if (ItemTypeTitle.Text == "Edit Toolbox Settings")
                {
                    // The toolbox save ignores the settings lookup above and always writes
                    // ToolboxSettings.txt in the folder held by the parent folder box, which for
                    // this layout is the toolbox folder itself.
                    if (!string.IsNullOrEmpty(Textbox_FolderLocation.Text))
                    {
                        string ToolboxSettingsFolderPath = Textbox_FolderLocation.Text;

                        //Write out Settings
                        Directory.CreateDirectory(ToolboxSettingsFolderPath);
                        FileRoutines.WriteorCreateValueAndIni(ToolboxSettingsFolderPath + Path.DirectorySeparatorChar + "ToolboxSettings.txt", "ItemType", "Toolbox");

                        // The image copy follows the same checked-and-visible rule as the button
                        // branches, with the toolbox folder as target.
                        if ((Radio_ImageCopyToToolbox.IsChecked ?? false) && Radio_ImageCopyToToolbox.Visibility == System.Windows.Visibility.Visible)
                        {
                            string NewImagePath = ToolboxSettingsFolderPath + Path.DirectorySeparatorChar + Path.GetFileName(Textbox_ImagePath.Text);
                            string OriginalImagePath = Revit.GARRILOR.FileRoutines.ConvertPathFromSystemVariables(Textbox_ImagePath.Text);
                            try
                            {
                                if (OriginalImagePath.ToLower() != NewImagePath.ToLower()) File.Copy(OriginalImagePath, NewImagePath, true);
                            }
                            catch (Exception ex)
                            {
                                MessageBox.Show(ex.Message, "Error in Copying Image");
                            }
                            FileRoutines.WriteorCreateValueAndIni(ToolboxSettingsFolderPath + Path.DirectorySeparatorChar + "ToolboxSettings.txt", "ImagePath", Path.GetFileName(Textbox_ImagePath.Text));
                        }
                        else
                        {
                            FileRoutines.WriteorCreateValueAndIni(ToolboxSettingsFolderPath + Path.DirectorySeparatorChar + "ToolboxSettings.txt", "ImagePath", Textbox_ImagePath.Text ?? "");
                        }
                        FileRoutines.WriteorCreateValueAndIni(ToolboxSettingsFolderPath + Path.DirectorySeparatorChar + "ToolboxSettings.txt", "ImageWidth", Textbox_ImageWidth.Text ?? "");
                        FileRoutines.WriteorCreateValueAndIni(ToolboxSettingsFolderPath + Path.DirectorySeparatorChar + "ToolboxSettings.txt", "ImageHeight", Textbox_ImageHeight.Text ?? "");
                        // Alignment is stored as the list text, so no selection writes an empty
                        // value.
                        FileRoutines.WriteorCreateValueAndIni(ToolboxSettingsFolderPath + Path.DirectorySeparatorChar + "ToolboxSettings.txt", "ImageHorizontalAlignment", ComboBox_HorizontalAlignment.Text ?? "");
                        FileRoutines.WriteorCreateValueAndIni(ToolboxSettingsFolderPath + Path.DirectorySeparatorChar + "ToolboxSettings.txt", "BackgroundColor", Textbox_BackgroundColor.Text ?? "");

                        this.Close();
                    }
                    else
                    {
                        MessageBox.Show("Please provide all required values.", "Missing Information");
                    }

                }

                

            }
            catch (Exception ex)
            {
                // Any exception not handled inside a branch, such as from creating the folder or
                // writing a key, is shown here and the window stays open.
                MessageBox.Show(ex.Message, "Error in Editing Toolbox");
            }            
        }

        /// <summary>
        /// Deletes the item's folder and everything under it after a Yes/No warning. The path uses
        /// OriginalFolderName, so it removes the folder as loaded even if the name box was edited.
        /// The window closes after a successful delete and after an error, but stays open when the
        /// folder is not found.
        /// </summary>
        private void DeleteLink_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            var Result = MessageBox.Show("WARNING! You are about to delete this item and any items that are contained in it. \n\n Are you sure you want to delete this item?", "Delete Confirmation", MessageBoxButton.YesNo, MessageBoxImage.Warning);
            if (Result == MessageBoxResult.Yes)
            {
                try
                {
                    string FolderPath = Textbox_FolderLocation.Text + Path.DirectorySeparatorChar + OriginalFolderName;
                    if (Directory.Exists(FolderPath))
                    {
                        // The true argument deletes recursively, so every child panel, button and
                        // file in the folder goes with it.
                        Directory.Delete(FolderPath, true);
                        this.Close();
                    }
                    
                }
                catch (Exception arg)
                {
                    // Access-denied messages get a hint about file locks on cloud-synced folders;
                    // any other error suggests deleting the item in the file explorer.
                    if (arg.Message.Contains("is denied"))
                    {
                        MessageBox.Show(arg.Message + "\n\nIf this is a folder on Microsoft OneDrive, you may need to delete it in Windows Explorer due to Microsoft OneDrive file locks.", "Error in Deleting Item");
                    }
                    else
                    {
                        MessageBox.Show(arg.Message + "\n\nTry deleting the item in Windows Explorer.", "Error in Deleting Item");
                    }
                    this.Close();

                }
            }

        }
        #endregion

    }

}

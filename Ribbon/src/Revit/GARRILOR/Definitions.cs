/*
 * Plain property classes describe a toolbar as a tree. A tab holds a list of panels, a panel holds
 * a list of buttons, and a button can hold further buttons of its own type, so nesting has no
 * fixed depth. ToolboxEditItem repeats every button property and adds the panel-only and
 * toolbox-only ones, so one object can carry the fields of any level. No class has a constructor,
 * defaults or logic: every reference property, lists included, starts as null. Sizes, colours,
 * radii and years are kept as unparsed strings that each reader must convert and check itself.
 */
using System.Collections.Generic;

namespace Revit.GARRILOR
{
    /// <summary>
    /// Unlike the other definitions this has no child list and no year range; it carries only image
    /// layout and background settings.
    /// </summary>
    public class ToolboxDefinition
    {
        public string ItemType { get; set; }
        public string ImagePath { get; set; }
        public string ImageWidth { get; set; }
        public string ImageHeight { get; set; }
        public string ImageHorizontalAlignment { get; set; }
        public string BackgroundColor { get; set; }
    }
    public class TabDefinition
    {
        public string ItemType { get; set; }
        public string Label { get; set; }
        public string BackgroundColor { get; set; }
        /// <summary>
        /// Starts as null rather than empty, so code walking the tree must check it before
        /// iterating.
        /// </summary>
        public List<PanelDefinition> Panels { get; set; }
        public string MinRevitYear { get; set; }
        public string MaxRevitYear { get; set; }
        public string FolderPath { get; set; }
    }
    public class PanelDefinition
    {
        public string ItemType { get; set; }
        public string Label { get; set; }
        public string BackgroundColor { get; set; }
        public string PanelCornerRadius { get; set; }
        public List<ButtonDefinition> Buttons { get; set; }
        public string MinRevitYear { get; set; }
        public string MaxRevitYear { get; set; }
        /// <summary>
        /// Nullable, so an absent value stays distinct from an explicit false.
        /// </summary>
        public bool? StackVertical { get; set; }
        public string FolderPath { get; set; }
    }
    public class ButtonDefinition
    {
        public string ItemType { get; set; }
        public string EventType { get; set; }
        public string Label { get; set; }
        public bool? MoveLabelToSide { get; set; }
        public string Description { get; set; }
        public string ImagePath { get; set; }
        public string ImageWidth { get; set; }
        public string ImageHeight { get; set; }
        public string ButtonBackgroundColor { get; set; }
        public string ButtonCornerRadius { get; set; }
        public string Path { get; set; }
        public string FamilyTypeName { get; set; }
        public string DLLClassName { get; set; }
        public string DLLFunctionName { get; set; }
        public bool? DLLIncludeArgumentUIApplication { get; set; }
        /// <summary>
        /// Nothing here ties this flag to DLLArgumentString; the string can be set while the flag
        /// is null or false.
        /// </summary>
        public bool? DLLIncludeArgumentString { get; set; }
        public string DLLArgumentString { get; set; }
        public string SystemFamilyName { get; set; }
        public string SystemType { get; set; }
        public string SystemOffset { get; set; }
        public string SystemWidth { get; set; }
        public string SystemHeight { get; set; }
        public string SystemDiameter { get; set; }
        public string MinRevitYear { get; set; }
        public string MaxRevitYear { get; set; }

        /// <summary>
        /// Typed as the enclosing class, so each sub-button can itself hold sub-buttons.
        /// </summary>
        public List<ButtonDefinition> SubButtons { get; set; }

        public string FolderPath { get; set; }
    }
    public class ToolboxEditItem
    {
        public string ItemType { get; set; }
        public string EventType { get; set; }
        public string Label { get; set; }
        public bool? MoveLabelToSide { get; set; }
        public string Description { get; set; }
        public string ImagePath { get; set; }
        public string ImageWidth { get; set; }
        public string ImageHeight { get; set; }
        public string ButtonBackgroundColor { get; set; }
        public string ButtonCornerRadius { get; set; }
        public string Path { get; set; }
        public string FamilyTypeName { get; set; }
        public string DLLClassName { get; set; }
        public string DLLFunctionName { get; set; }
        public bool? DLLIncludeArgumentUIApplication { get; set; }
        public bool? DLLIncludeArgumentString { get; set; }
        public string DLLArgumentString { get; set; }
        public string SystemFamilyName { get; set; }
        public string SystemType { get; set; }
        public string SystemOffset { get; set; }
        public string SystemWidth { get; set; }
        public string SystemHeight { get; set; }
        public string SystemDiameter { get; set; }
        public string MinRevitYear { get; set; }
        public string MaxRevitYear { get; set; }

        /// <summary>
        /// Sub-items are held as ButtonDefinition, not as ToolboxEditItem, so they keep only button
        /// fields.
        /// </summary>
        public List<ButtonDefinition> SubButtons { get; set; }

        /// <summary>
        /// From here on the fields come from panels and the toolbox. BackgroundColor is separate
        /// from ButtonBackgroundColor above, and PanelCornerRadius is separate from
        /// ButtonCornerRadius.
        /// </summary>
        public string BackgroundColor { get; set; }
        public string PanelCornerRadius { get; set; }
        public bool? StackVertical { get; set; }
        public string ImageHorizontalAlignment { get; set; }

        public string FolderPath { get; set; }
    }
}

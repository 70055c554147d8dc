/*
 * Creates one short, hidden MEP curve (a duct, pipe, conduit or cable tray) from text inputs and
 * then starts an interactive drawing session from it. DrawCustomSystem parses the offset and size
 * strings and resolves a level from the active view. It then branches on the category name. Each
 * branch looks up the element type by family and type name, creates the element inside one
 * transaction, sets its system type and size parameters, and hides it in the active view. After
 * the commit it selects the element, registers a new SystemCreationCleanupUpdater bound to that
 * element's id, and posts a command that runs once control returns to Revit.
 */
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Electrical;
using Autodesk.Revit.DB.Mechanical;
using Autodesk.Revit.DB.Plumbing;
using Autodesk.Revit.UI;
using System;
using System.Collections.Generic;
using System.Windows;

namespace Revit.GARRILOR
{
    /// <summary>
    /// Holds no fields, so each call to DrawCustomSystem works only on its arguments and the
    /// document.
    /// </summary>
    public class DrawMEPSystems
    {

        /// <summary>
        /// Sizes are read as inches and the offset is added directly to a level elevation in feet,
        /// Revit's internal unit. Nothing is returned: failures surface as message boxes, and a
        /// CategoryName matching none of the four branches makes the call do nothing after the
        /// level lookup.
        /// </summary>
        public void DrawCustomSystem(Document Mydoc, string CategoryName, string FamilyName, string TypeName, string SystemTypeName, string OffsetHeightText, string WidthText, string HeightText, string DiameterText, UIApplication UiApp)
        {
            double offsetheight;
            double width;
            double height;
            double diameter;


            // An empty string becomes 0. Any other text goes through double.Parse with the current
            // culture, so a non-numeric entry throws FormatException and a null throws
            // ArgumentNullException before any element is created.
            if (OffsetHeightText == "") { offsetheight = 0; } else { offsetheight = double.Parse(OffsetHeightText); }
            if (WidthText == "") { width = 0; } else { width = double.Parse(WidthText); }
            if (HeightText == "") { height = 0; } else { height = double.Parse(HeightText); }
            if (DiameterText == "") { diameter = 0; } else { diameter = double.Parse(DiameterText); }

            // GenLevel is null for views not tied to a level, such as 3D views, which is why a
            // fallback follows.
            Level CurrentLevel = Mydoc.ActiveView.GenLevel;

            ElementId CurrentLevel_ElementId = null;
            if (CurrentLevel != null)
            {
                CurrentLevel_ElementId = CurrentLevel.Id;
            }
            else
            {
                // Takes whatever level the collector yields first, not necessarily the lowest. If
                // the document has no levels, both CurrentLevel and its id stay null.
                IList<Element> levselements = new FilteredElementCollector(Mydoc).OfCategory(BuiltInCategory.OST_Levels).WhereElementIsNotElementType().ToElements();
                foreach (Level lvl in levselements)
                {
                    CurrentLevel_ElementId = lvl.Id;
                    CurrentLevel = lvl;
                    break;
                }
            }
            
            


            // Category names are compared after ToLower, so "Duct" and "DUCT" both match. The four
            // branches are exclusive and repeat the same sequence: create, size, hide, select,
            // register the updater, post the command.
            if (CategoryName.ToLower() == "duct")
            {
                // The system type given to Duct.Create starts as the first mechanical system type
                // found and is replaced by the first one classified SupplyAir. If there are no
                // mechanical system types, it stays null and the branch ends at the message below.
                IList<Element> colalias = new FilteredElementCollector(Mydoc).OfClass(typeof(MechanicalSystemType)).ToElements();
                ElementId SystemType_Element_Id = null;
                foreach (MechanicalSystemType sysalias in colalias)
                {
                    if (SystemType_Element_Id == null) { SystemType_Element_Id = sysalias.Id; }
                    if(sysalias.SystemClassification == MEPSystemClassification.SupplyAir)
                    {
                        SystemType_Element_Id = sysalias.Id;
                        break;
                    }
                }
                

                // Looks for a duct type whose family name and type name both match
                // case-insensitively. The first match wins and any later duplicates are ignored.
                IList<Element> colduct = new FilteredElementCollector(Mydoc).OfCategory(BuiltInCategory.OST_DuctCurves).OfClass(typeof(ElementType)).ToElements();
                ElementId CurveType_Element_Id = null;
                foreach (ElementType ductype in colduct)
                {
                    if (ductype.FamilyName.ToLower() == FamilyName.ToLower() && ductype.Name.ToLower() == TypeName.ToLower())
                    {
                        CurveType_Element_Id = ductype.Id;
                        break;
                    }
                }

                if (SystemType_Element_Id != null && CurveType_Element_Id != null)
                {

                    // One transaction covers creation, parameter changes and hiding, so they
                    // commit together as a single undo step.
                    Transaction transaction = new Transaction(Mydoc, "Setting System Template");
                    transaction.Start();

                    // The duct runs 3 feet along X at (-1000, -1000). Both ends sit at the level's
                    // project elevation plus the offset, so the segment is horizontal. For
                    // example, a level at 10 ft with OffsetHeightText "9" gives z = 19 at each
                    // end.
                    Duct newduct = Duct.Create(Mydoc, SystemType_Element_Id, CurveType_Element_Id, CurrentLevel_ElementId, new XYZ(-1000, -1000, CurrentLevel.ProjectElevation + offsetheight), new XYZ(-997, -1000, CurrentLevel.ProjectElevation + offsetheight));


                    // Picks the OST_DuctSystem type whose name equals SystemTypeName, ignoring
                    // case. If none matches, the first type found is used instead. Setting the
                    // parameter below replaces the SupplyAir-based system type used at creation.
                    IList<Element> colcurvesyls = new FilteredElementCollector(Mydoc).OfCategory(BuiltInCategory.OST_DuctSystem).WhereElementIsElementType().ToElements();
                    ElementId NamedSystemType_Id = null;
                    foreach (Element systemType in colcurvesyls)
                    {
                        if (NamedSystemType_Id == null)
                        {
                            NamedSystemType_Id = systemType.Id;
                        }
                        if (systemType.Name.ToLower() == SystemTypeName.ToLower())
                        {
                            NamedSystemType_Id = systemType.Id;
                            break;
                        }
                    }
                    Parameter D = newduct.get_Parameter(BuiltInParameter.RBS_DUCT_SYSTEM_TYPE_PARAM);
                    D.Set(NamedSystemType_Id);

                    // Each size is divided by 12 to turn inches into feet, so WidthText "24"
                    // becomes 2.0. A size is written only if get_Parameter returns that parameter
                    // on the new duct, and an empty size string writes 0.
                    Parameter width_param = newduct.get_Parameter(BuiltInParameter.RBS_CURVE_WIDTH_PARAM);
                    if (width_param != null) { width_param.Set(width / 12); }
                    Parameter height_param = newduct.get_Parameter(BuiltInParameter.RBS_CURVE_HEIGHT_PARAM);
                    if (height_param != null) { height_param.Set(height / 12); }
                    Parameter diameter_param = newduct.get_Parameter(BuiltInParameter.RBS_CURVE_DIAMETER_PARAM);
                    if (diameter_param != null) { diameter_param.Set(diameter / 12); }

                    // Any exception from checkout or hiding is caught and shown. The transaction
                    // below still commits, so the new element is kept even when it could not be
                    // hidden.
                    try
                    {
                        ICollection<ElementId> activeViewIds = new List<ElementId>();
                        activeViewIds.Add(Mydoc.ActiveView.Id);

                        ICollection<ElementId> checkoutelements = new List<ElementId>();
                        bool checkout = true;
                        // In a workshared model the active view is checked out first. Hiding goes
                        // ahead only if the checkout returns at least one id and does not throw.
                        // In a non-workshared model, checkout stays true and hiding always runs.
                        if (Mydoc.IsWorkshared)
                        {
                            //Workshared
                            try
                            {
                                checkoutelements = WorksharingUtils.CheckoutElements(Mydoc, activeViewIds);
                                if (checkoutelements.Count < 1) { checkout = false; }
                            }
                            catch (System.Exception)
                            {
                                checkout = false;
                            }
                        }
                        if (checkout == true)
                        {
                            ICollection<ElementId> newElementIds = new List<ElementId>();
                            newElementIds.Add(newduct.Id);
                            // Hides the new duct only in the active view; other views still show
                            // it.
                            Mydoc.ActiveView.HideElements(newElementIds);
                        }
                        else
                        {
                        }

                    }
                    catch (System.Exception ex)
                    {
                        MessageBox.Show(ex.ToString(), "System Creation");
                    }


                    // Selection and updater registration below run after this commit and work on
                    // the committed element.
                    transaction.Commit();

                    //Select The New Duct
                    IList<ElementId> newSelection = new List<ElementId>();
                    newSelection.Add(newduct.Id);
                    // Replaces the current selection with just the new duct, so it is selected
                    // when the posted command starts.
                    UiApp.ActiveUIDocument.Selection.SetElementIds(newSelection);

                    //We Need To Perform Event Registering
                    UpdaterId SUP_UPDATE = new UpdaterId(UiApp.ActiveAddInId, new Guid("AA43510F-4C06-42d4-97C1-D1B4EB593EFF"));
                    // Removes any updater already registered under this id before a new updater is
                    // registered.
                    if (UpdaterRegistry.IsUpdaterRegistered(SUP_UPDATE))
                        UpdaterRegistry.UnregisterUpdater(SUP_UPDATE);

                    // The updater receives the add-in id and the id of the element just created.
                    SystemCreationCleanupUpdater cleanupUpdater = new SystemCreationCleanupUpdater(UiApp.ActiveAddInId, newduct.Id);
                    
                    // The true argument registers the updater as optional, so opening a document
                    // where the updater is not loaded produces no warning.
                    UpdaterRegistry.RegisterUpdater(cleanupUpdater, true);
                    // The true argument inverts the filter, so it matches every element that is
                    // not an ElementType, meaning instances rather than types.
                    ElementClassFilter classFilter = new ElementClassFilter(typeof(ElementType), true);
                    
                    // Now trigger the Updater
                    UpdaterRegistry.AddTrigger(cleanupUpdater.GetUpdaterId(),
                    classFilter, Element.GetChangeTypeElementAddition());

                    // Adds a second trigger for any change to those elements. Together with the
                    // addition trigger, the updater runs when instances are added or modified.
                    UpdaterRegistry.AddTrigger(cleanupUpdater.GetUpdaterId(), classFilter,
                    Element.GetChangeTypeAny());

                    // PostCommand only queues the command. It runs after this method and the
                    // calling command return, so no code here sees its effect.
                    UiApp.PostCommand(RevitCommandId.LookupPostableCommandId(PostableCommand.CreateSimilar));



                }
                else
                {
                    // Reached when there were no mechanical system types or no duct type matched
                    // FamilyName and TypeName. Nothing has been created.
                    MessageBox.Show("System type not found for: " + TypeName, "System Creation");
                }
            }
            else if (CategoryName.ToLower() == "pipe")
            {
                // Follows the duct branch step by step. DomesticColdWater is the preferred piping
                // system classification, with the first piping system type as the fallback.
                IList<Element> colalias = new FilteredElementCollector(Mydoc).OfClass(typeof(PipingSystemType)).ToElements();
                ElementId SystemType_Element_Id = null;
                foreach (PipingSystemType sysalias in colalias)
                {
                    if (SystemType_Element_Id == null) { SystemType_Element_Id = sysalias.Id; }
                    if (sysalias.SystemClassification == MEPSystemClassification.DomesticColdWater)
                    {
                        SystemType_Element_Id = sysalias.Id;
                        break;
                    }
                }


                // Pipe types are matched the same way: family and type name, case-insensitive,
                // first match wins.
                IList<Element> colpipe = new FilteredElementCollector(Mydoc).OfCategory(BuiltInCategory.OST_PipeCurves).OfClass(typeof(ElementType)).ToElements();
                ElementId CurveType_Element_Id = null;
                foreach (ElementType pipetype in colpipe)
                {
                    if (pipetype.FamilyName.ToLower() == FamilyName.ToLower() && pipetype.Name.ToLower() == TypeName.ToLower())
                    {
                        CurveType_Element_Id = pipetype.Id;
                        break;
                    }
                }

                if (SystemType_Element_Id != null && CurveType_Element_Id != null)
                {

                    Transaction transaction = new Transaction(Mydoc, "Setting System Template");
                    transaction.Start();

                    // It is created with the same 3-foot horizontal segment at level elevation
                    // plus offset.
                    Pipe newpipe = Pipe.Create(Mydoc, SystemType_Element_Id, CurveType_Element_Id, CurrentLevel_ElementId, new XYZ(-1000, -1000, CurrentLevel.ProjectElevation + offsetheight), new XYZ(-997, -1000, CurrentLevel.ProjectElevation + offsetheight));


                    // As with ducts, the type named SystemTypeName is used, or else the first
                    // OST_PipingSystem type; it replaces the DomesticColdWater-based type used at
                    // creation.
                    IList<Element> colcurvesyls = new FilteredElementCollector(Mydoc).OfCategory(BuiltInCategory.OST_PipingSystem).WhereElementIsElementType().ToElements();
                    ElementId NamedSystemType_Id = null;
                    foreach (Element systemType in colcurvesyls)
                    {
                        if (NamedSystemType_Id == null)
                        {
                            NamedSystemType_Id = systemType.Id;
                        }
                        if (systemType.Name.ToLower() == SystemTypeName.ToLower())
                        {
                            NamedSystemType_Id = systemType.Id;
                            break;
                        }
                    }
                    Parameter D = newpipe.get_Parameter(BuiltInParameter.RBS_PIPING_SYSTEM_TYPE_PARAM);
                    D.Set(NamedSystemType_Id);

                    // Pipes take only a diameter, so the width and height inputs are parsed but
                    // unused here. DiameterText "6" gives 0.5 ft.
                    Parameter diameter_param = newpipe.get_Parameter(BuiltInParameter.RBS_PIPE_DIAMETER_PARAM);
                    if (diameter_param != null) { diameter_param.Set(diameter / 12); }

                    // Checkout, hiding and error handling follow the duct branch.
                    try
                    {
                        ICollection<ElementId> activeViewIds = new List<ElementId>();
                        activeViewIds.Add(Mydoc.ActiveView.Id);

                        ICollection<ElementId> checkoutelements = new List<ElementId>();
                        bool checkout = true;
                        if (Mydoc.IsWorkshared)
                        {
                            //Workshared
                            try
                            {
                                checkoutelements = WorksharingUtils.CheckoutElements(Mydoc, activeViewIds);
                                if (checkoutelements.Count < 1) { checkout = false; }
                            }
                            catch (System.Exception)
                            {
                                checkout = false;
                            }
                        }
                            if (checkout == true)
                        {
                            ICollection<ElementId> newElementIds = new List<ElementId>();
                            newElementIds.Add(newpipe.Id);
                            Mydoc.ActiveView.HideElements(newElementIds);
                        }
                        else
                        {
                        }

                    }
                    catch (System.Exception ex)
                    {
                        MessageBox.Show(ex.ToString(), "System Creation");
                    }


                    // Commits creation, sizing and hiding even if the hiding step above threw.
                    transaction.Commit();

                    //Select The New Pipe
                    IList<ElementId> newSelection = new List<ElementId>();
                    newSelection.Add(newpipe.Id);
                    UiApp.ActiveUIDocument.Selection.SetElementIds(newSelection);

                    //We Need To Perform Event Registering
                    UpdaterId SUP_UPDATE = new UpdaterId(UiApp.ActiveAddInId, new Guid("AA43510F-4C06-42d4-97C1-D1B4EB593EFF"));
                    if (UpdaterRegistry.IsUpdaterRegistered(SUP_UPDATE))
                        UpdaterRegistry.UnregisterUpdater(SUP_UPDATE);

                    // The cleanup updater is bound to the new pipe's id.
                    SystemCreationCleanupUpdater cleanupUpdater = new SystemCreationCleanupUpdater(UiApp.ActiveAddInId, newpipe.Id);
                    
                    UpdaterRegistry.RegisterUpdater(cleanupUpdater, true);
                    ElementClassFilter classFilter = new ElementClassFilter(typeof(ElementType), true);
                    
                    // Now trigger the Updater
                    UpdaterRegistry.AddTrigger(cleanupUpdater.GetUpdaterId(),
                    classFilter, Element.GetChangeTypeElementAddition());

                    UpdaterRegistry.AddTrigger(cleanupUpdater.GetUpdaterId(), classFilter,
                    Element.GetChangeTypeAny());

                    // Posts the same CreateSimilar command the duct branch uses. It runs after
                    // this method returns.
                    UiApp.PostCommand(RevitCommandId.LookupPostableCommandId(PostableCommand.CreateSimilar));


                }
                else
                {
                    // Reached when there were no piping system types or no pipe type matched.
                    // Nothing has been created.
                    MessageBox.Show("System type not found for: " + TypeName, "System Creation");
                }
            }
            else if (CategoryName.ToLower() == "conduit")
            {
                // Conduit needs no system type, so only the type lookup by family and type name
                // decides whether anything is created.
                IList<Element> colcon = new FilteredElementCollector(Mydoc).OfCategory(BuiltInCategory.OST_Conduit).OfClass(typeof(ElementType)).ToElements();
                ElementId CurveType_Element_Id = null;
                foreach (ElementType contype in colcon)
                {
                    if (contype.FamilyName.ToLower() == FamilyName.ToLower() && contype.Name.ToLower() == TypeName.ToLower())
                    {
                        CurveType_Element_Id = contype.Id;
                        break;
                    }
                }

                if (CurveType_Element_Id != null)
                {

                    Transaction transaction = new Transaction(Mydoc, "Setting System Template");
                    transaction.Start();

                    // Conduit.Create takes the type, the two end points and then the level. This
                    // differs from the Duct.Create and Pipe.Create argument order, and there is no
                    // system type argument.
                    Conduit newconduit = Conduit.Create(Mydoc, CurveType_Element_Id, new XYZ(-1000, -1000, CurrentLevel.ProjectElevation + offsetheight), new XYZ(-997, -1000, CurrentLevel.ProjectElevation + offsetheight), CurrentLevel_ElementId);

                    // Only the diameter is set, so width and height are unused here. DiameterText
                    // "1" gives about 0.0833 ft.
                    Parameter diameter_param = newconduit.get_Parameter(BuiltInParameter.RBS_CONDUIT_DIAMETER_PARAM);
                    if (diameter_param != null) { diameter_param.Set(diameter / 12); }

                    try
                    {
                        ICollection<ElementId> activeViewIds = new List<ElementId>();
                        activeViewIds.Add(Mydoc.ActiveView.Id);

                        ICollection<ElementId> checkoutelements = new List<ElementId>();
                        bool checkout = true;
                        // Same workshared checkout rule as the other branches: hiding is skipped
                        // when the view checkout returns nothing or throws.
                        if (Mydoc.IsWorkshared)
                        {
                            //Workshared
                            try
                            {
                                checkoutelements = WorksharingUtils.CheckoutElements(Mydoc, activeViewIds);
                                if (checkoutelements.Count < 1) { checkout = false; }
                            }
                            catch (System.Exception)
                            {
                                checkout = false;
                            }
                        }
                        if (checkout == true)
                        {
                            ICollection<ElementId> newElementIds = new List<ElementId>();
                            newElementIds.Add(newconduit.Id);
                            Mydoc.ActiveView.HideElements(newElementIds);
                        }
                        else
                        {
                        }

                    }
                    catch (System.Exception ex)
                    {
                        MessageBox.Show(ex.ToString(), "System Creation");
                    }


                    transaction.Commit();

                    //Select The New Conduit
                    IList<ElementId> newSelection = new List<ElementId>();
                    newSelection.Add(newconduit.Id);
                    // Selects only the new conduit before the updater is registered.
                    UiApp.ActiveUIDocument.Selection.SetElementIds(newSelection);

                    //We Need To Perform Event Registering
                    UpdaterId SUP_UPDATE = new UpdaterId(UiApp.ActiveAddInId, new Guid("AA43510F-4C06-42d4-97C1-D1B4EB593EFF"));
                    if (UpdaterRegistry.IsUpdaterRegistered(SUP_UPDATE))
                        UpdaterRegistry.UnregisterUpdater(SUP_UPDATE);

                    // The cleanup updater is bound to the new conduit's id.
                    SystemCreationCleanupUpdater cleanupUpdater = new SystemCreationCleanupUpdater(UiApp.ActiveAddInId, newconduit.Id);
                    
                    UpdaterRegistry.RegisterUpdater(cleanupUpdater, true);
                    ElementClassFilter classFilter = new ElementClassFilter(typeof(ElementType), true);
                    
                    // Now trigger the Updater
                    UpdaterRegistry.AddTrigger(cleanupUpdater.GetUpdaterId(),
                    classFilter, Element.GetChangeTypeElementAddition());

                    UpdaterRegistry.AddTrigger(cleanupUpdater.GetUpdaterId(), classFilter,
                    Element.GetChangeTypeAny());

                    UiApp.PostCommand(RevitCommandId.LookupPostableCommandId(PostableCommand.CreateSimilar));


                }
                else
                {
                    // Reached when no conduit type matched FamilyName and TypeName. Nothing has
                    // been created.
                    MessageBox.Show("System type not found for: " + TypeName, "System Creation");
                }
            }
            else if (CategoryName.ToLower() == "cable tray")
            {
                // Cable tray types are found the same way as conduit types and likewise need no
                // system type.
                IList<Element> colcon = new FilteredElementCollector(Mydoc).OfCategory(BuiltInCategory.OST_CableTray).OfClass(typeof(ElementType)).ToElements();
                ElementId CurveType_Element_Id = null;
                foreach (ElementType contype in colcon)
                {
                    if (contype.FamilyName.ToLower() == FamilyName.ToLower() && contype.Name.ToLower() == TypeName.ToLower())
                    {
                        CurveType_Element_Id = contype.Id;
                        break;
                    }
                }

                if (CurveType_Element_Id != null)
                {

                    Transaction transaction = new Transaction(Mydoc, "Setting System Template");
                    transaction.Start();

                    // Uses the same placement as the other branches. The fully qualified name
                    // refers to the Electrical CableTray class.
                    Autodesk.Revit.DB.Electrical.CableTray newcabletray = Autodesk.Revit.DB.Electrical.CableTray.Create(Mydoc, CurveType_Element_Id, new XYZ(-1000, -1000, CurrentLevel.ProjectElevation + offsetheight), new XYZ(-997, -1000, CurrentLevel.ProjectElevation + offsetheight), CurrentLevel_ElementId);

                    // Cable trays take width and height, each divided by 12. WidthText "12" and
                    // HeightText "4" give 1.0 and about 0.333 ft. The diameter input is unused
                    // here.
                    Parameter width_param = newcabletray.get_Parameter(BuiltInParameter.RBS_CABLETRAY_WIDTH_PARAM);
                    if (width_param != null) { width_param.Set(width / 12); }
                    Parameter height_param = newcabletray.get_Parameter(BuiltInParameter.RBS_CABLETRAY_HEIGHT_PARAM);
                    if (height_param != null) { height_param.Set(height / 12); }

                    try
                    {
                        ICollection<ElementId> activeViewIds = new List<ElementId>();
                        activeViewIds.Add(Mydoc.ActiveView.Id);

                        ICollection<ElementId> checkoutelements = new List<ElementId>();
                        bool checkout = true;
                        // Same workshared checkout rule: in a workshared model, hiding only runs
                        // after the active view is checked out successfully.
                        if (Mydoc.IsWorkshared)
                        {
                            //Workshared
                            try
                            {
                                checkoutelements = WorksharingUtils.CheckoutElements(Mydoc, activeViewIds);
                                if (checkoutelements.Count < 1) { checkout = false; }
                            }
                            catch (System.Exception)
                            {
                                checkout = false;
                            }
                        }
                        if (checkout == true)
                        {
                            ICollection<ElementId> newElementIds = new List<ElementId>();
                            newElementIds.Add(newcabletray.Id);
                            Mydoc.ActiveView.HideElements(newElementIds);
                        }
                        else
                        {
                        }

                    }
                    catch (System.Exception ex)
                    {
                        MessageBox.Show(ex.ToString(), "System Creation");
                    }


                    // Commits creation, sizing and hiding together, even if hiding failed.
                    transaction.Commit();

                    //Select The New Cable Tray
                    IList<ElementId> newSelection = new List<ElementId>();
                    newSelection.Add(newcabletray.Id);
                    UiApp.ActiveUIDocument.Selection.SetElementIds(newSelection);

                    //We Need To Perform Event Registering
                    UpdaterId SUP_UPDATE = new UpdaterId(UiApp.ActiveAddInId, new Guid("AA43510F-4C06-42d4-97C1-D1B4EB593EFF"));
                    if (UpdaterRegistry.IsUpdaterRegistered(SUP_UPDATE))
                        UpdaterRegistry.UnregisterUpdater(SUP_UPDATE);

                    // The cleanup updater is bound to the new cable tray's id, after any updater
                    // under the earlier id was removed.
                    SystemCreationCleanupUpdater cleanupUpdater = new SystemCreationCleanupUpdater(UiApp.ActiveAddInId, newcabletray.Id);
                    
                    UpdaterRegistry.RegisterUpdater(cleanupUpdater, true);
                    ElementClassFilter classFilter = new ElementClassFilter(typeof(ElementType), true);
                    
                    // Now trigger the Updater
                    UpdaterRegistry.AddTrigger(cleanupUpdater.GetUpdaterId(),
                    classFilter, Element.GetChangeTypeElementAddition());

                    UpdaterRegistry.AddTrigger(cleanupUpdater.GetUpdaterId(), classFilter,
                    Element.GetChangeTypeAny());

                    // Queues the same postable command as the other branches.
                    UiApp.PostCommand(RevitCommandId.LookupPostableCommandId(PostableCommand.CreateSimilar));


                }
                else
                {
                    // Reached when no cable tray type matched. Nothing has been created. A
                    // CategoryName matching none of the four branches falls past all of them
                    // without any message.
                    MessageBox.Show("System type not found for: " + TypeName, "System Creation");
                }
            }
        }


    }
}

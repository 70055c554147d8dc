/*
 * Runs toolbar button actions inside the modelling tool's API context, choosing the action from
 * the event type string stored in ReceivedRFCustomToolboxEventData. The caller fills that object
 * and raises the external event, and Execute then stores the UIApplication in GlobalUIApp, swaps
 * version tokens in the path and dispatches to one action method. Each action reads its settings
 * from the same shared object, and some overwrite them: Execute rewrites Path, and the RFTool
 * action rewrites the library fields before loading a companion library. Model changes happen
 * inside transactions that each action opens and commits. Placement prompts and posted commands
 * run only after a commit.
 */
using System;
using System.Runtime.InteropServices;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using System.Windows.Forms;
using System.Collections.Generic;
using System.IO;
using Autodesk.Revit.UI.Events;
using System.Linq;
using System.Diagnostics;
using System.Reflection;

namespace Revit.GARRILOR
{
    /// <summary>
    /// Revit calls Execute when the external event is raised, and GetName supplies the event's
    /// name. All actions are public and read GlobalUIApp, so they assume Execute has already stored
    /// the application.
    /// </summary>
    public class RFCustomToolboxEventHandler : IExternalEventHandler
    {
        private const int SW_MINIMIZE = 6;
        private const int SW_MAXIMIZE = 3;
        private const int SW_RESTORE = 9;

        
        /// <summary>
        /// Set at the start of every Execute call. An action called directly, without going through
        /// Execute, sees the application from the previous call, or null if Execute has never run.
        /// </summary>
        private UIApplication GlobalUIApp;


        /// <summary>
        /// Win32 call from user32 that changes a window's show state.
        /// </summary>
        [DllImport("user32.dll")]
        static extern bool ShowWindow(IntPtr hWnd, int nCmdShow);

        /// <summary>
        /// Win32 call that sets a window's position and size in one step. The family-type action
        /// uses it to resize the main window and then restore its size.
        /// </summary>
        [DllImport("user32.dll")]
        static extern bool MoveWindow(IntPtr hWnd, int X, int Y, int nWidth, int nHeight, bool bRepaint);

        /// <summary>
        /// Fills RECT with the window's screen edges. It returns false on failure, and the resize
        /// is then skipped.
        /// </summary>
        [DllImport("user32.dll")]
        static extern bool GetWindowRect(IntPtr hWnd, out RECT lpRect);

        /// <summary>
        /// Settings for the button being run: event type, path, type names, system values and
        /// library call details. They are written by the caller and read by every action. Execute
        /// and RFTool overwrite some fields, so the changes remain in this object after the call.
        /// </summary>
        public ButtonDefinition ReceivedRFCustomToolboxEventData = new ButtonDefinition();

        public RFCustomToolboxEventHandler()
        {

        }

        /// <summary>
        /// main function that runs commands based on event type
        /// </summary>
        /// <param name="uiapp"></param>
        public void Execute(UIApplication uiapp)
        {
           
            // Stored before dispatch because the action methods take no parameters and all reach
            // the application through this field.
            GlobalUIApp = uiapp;


            try
            {
                // VersionNumber is the host's version string. The short form is its last two
                // characters, so for a version string V, [YYYY] and [YEAR] become V and [YY]
                // becomes V's final two characters.
                string versionNumber = uiapp.Application.VersionNumber;
                // Substring throws if the version string is shorter than two characters. The empty
                // catch below swallows that, and the path is then left unchanged.
                string versionNumberShort = versionNumber.Substring(versionNumber.Length - 2);

                //convert path variables [YYYY], [YEAR], or [YY] to the current Revit version
                if (ReceivedRFCustomToolboxEventData?.Path is string testPath && testPath.Length>0)
                {
                    // The replacements run in a fixed order and ignore case. [YYYY] goes first, so
                    // its inner "YY" is never matched by the later [YY] replacement:
                    // "Lib\[yyyy]\x.rfa" becomes "Lib\V\x.rfa" rather than "Lib\[YYV]...".
                    testPath = testPath.Replace("[YYYY]", versionNumber, StringComparison.InvariantCultureIgnoreCase).Replace("[YEAR]", versionNumber, StringComparison.InvariantCultureIgnoreCase).Replace("[YY]", versionNumberShort, StringComparison.InvariantCultureIgnoreCase);
                    // Written back into the shared object, so later actions and any later reuse of
                    // this object see the substituted path, with no tokens left.
                    ReceivedRFCustomToolboxEventData.Path = testPath;
                }
            }
            catch { }

            // The event type is compared in lower case, so "InsertGroup" and "insertgroup" match
            // the same case. Any other value matches no case, and Execute returns without doing
            // anything.
            switch (ReceivedRFCustomToolboxEventData.EventType.ToLower())
            {
                case "loadfamilytype":
                    RFCustomToolboxAction_LoadFamilyType();
                    break;

                case "insertgroup":
                    RFCustomToolboxAction_InsertGroup();
                    break;

                case "applytempviewtemplate":
                    RFCustomToolboxAction_ApplyTempViewTemplate();
                    break;

                case "link":
                    RFCustomToolboxAction_Link();
                    break;

                case "mepsystemtype":
                    RFCustomToolboxAction_MEPSystemType();
                    break;

                case "runcscode":
                    RFCustomToolboxAction_RunCSCode();
                    break;

                case "executedll":
                    RFCustomToolboxAction_ExecuteDLL();
                    break;

                case "rftool":
                    RFCustomToolboxAction_RFTool();
                    break;


            }


        }

        public void RFCustomToolboxAction_LoadFamilyType()
        {
            // With no open document there is nothing to load into, and the whole action is skipped
            // silently.
            if (GlobalUIApp.ActiveUIDocument is not  null)
            {
                Document thedoc = GlobalUIApp.ActiveUIDocument.Document;
                UIDocument theUidoc = GlobalUIApp.ActiveUIDocument;
                Autodesk.Revit.ApplicationServices.Application theApp = GlobalUIApp.Application;
             
                // The family name is taken from the file name. Path "C:\Lib\Chair.rfa" gives
                // "Chair.rfa", and removing ".rfa" leaves "Chair" to compare with
                // FamilySymbol.FamilyName. The type must also match FamilyTypeName exactly.
                string MyFamilyName = Path.GetFileName(ReceivedRFCustomToolboxEventData.Path);

                // Convert Collector to List to find by type and family name
                List<FamilySymbol> fsNoPLists = new FilteredElementCollector(thedoc)
                      .OfClass(typeof(FamilySymbol))
                      .Where(elem => elem.Name == ReceivedRFCustomToolboxEventData.FamilyTypeName && ((FamilySymbol)elem).FamilyName == MyFamilyName.Replace(".rfa", ""))
                      .Cast<FamilySymbol>()
                      .ToList();


                // If several symbols match, the first one found is used. If none match, it is
                // null, and loading from the path is tried below.
                FamilySymbol myFS = fsNoPLists.FirstOrDefault();

                try
                {
                    // If an exception is thrown before any Commit, leaving the using block
                    // disposes the transaction without committing. The transaction then rolls
                    // back, and the outer catch reports the error.
                    using (var t = new Transaction(thedoc, "Load Family Type"))
                    {
                        t.Start();

                        // The whole family is loaded only when the type is not already in the
                        // model. Then the same name filter runs again, so myFS is non-null only if
                        // the loaded family has the expected family and type names.
                        if (myFS == null)
                        {

                            Family ff;
                            thedoc.LoadFamily(ReceivedRFCustomToolboxEventData.Path, new LoadFamilyOption(), out ff);
                            myFS  = new FilteredElementCollector(thedoc)
                      .OfClass(typeof(FamilySymbol))
                      .Where(elem => elem.Name == ReceivedRFCustomToolboxEventData.FamilyTypeName && ((FamilySymbol)elem).FamilyName == MyFamilyName.Replace(".rfa", ""))
                      .Cast<FamilySymbol>()
                      .FirstOrDefault();
                        }

                        // if a family already is loaded with another name, then this is necessary
                        if (myFS == null)
                        {
                            // Loads just the named type from the file. The out value is then
                            // replaced by a fresh query with the same filter, so only a symbol
                            // whose family name equals the file name is kept.
                            thedoc.LoadFamilySymbol(ReceivedRFCustomToolboxEventData.Path, ReceivedRFCustomToolboxEventData.FamilyTypeName, new LoadFamilyOption(), out myFS);

                            myFS = new FilteredElementCollector(thedoc)
                      .OfClass(typeof(FamilySymbol))
                      .Where(elem => elem.Name == ReceivedRFCustomToolboxEventData.FamilyTypeName && ((FamilySymbol)elem).FamilyName == MyFamilyName.Replace(".rfa", ""))
                      .Cast<FamilySymbol>()
                      .FirstOrDefault();
                        }

                        // Past this point the symbol exists in the model. The category name
                        // decides how placement is started.
                        if (myFS != null)
                        {
                            // Detail items and generic annotations go straight to an interactive
                            // placement prompt. The commit must come first because the placement
                            // prompt cannot run inside an open transaction.
                            if (myFS.Category.Name == "Detail Items" || myFS.Category.Name == "Generic Annotations")
                            {
                                //save transaction before running PromptForFamilyInstancePlacement
                                t.Commit();
                                // Errors from the prompt are swallowed, so cancelling placement
                                // ends the action with the type still loaded.
                                try
                                {
                                    PromptForFamilyInstancePlacementOptions mySettings = new PromptForFamilyInstancePlacementOptions();
                                    theUidoc.PromptForFamilyInstancePlacement(myFS, mySettings);
                                }
                                catch (System.Exception)
                                {
                                }
                            }
                            else
                            {
                                // Makes this type the category's default type, which the placement
                                // command posted below uses.
                                thedoc.SetDefaultFamilyTypeId(myFS.Category.Id, myFS.Id);

                          

                                // Categories whose name contains "Tag" take the tag branch. There
                                // the arrowhead may be changed and placement is prompted, instead
                                // of a posted command being used.
                                if (!myFS.Category.Name.Contains("Tag"))
                                {

                                    // A symbol must be active before it can be placed. After
                                    // Activate, Regenerate updates the model so the type is ready
                                    // before the commit.
                                    if (!myFS.IsActive)
                                    {
                                        myFS.Activate();
                                      
                                        thedoc.Regenerate();
                                

                                        // The window is shrunk by 100 pixels and then restored.
                                        // With Top 0 and Bottom 1040 the height goes from 1040 to
                                        // 940 and back to 1040, while the position and width stay
                                        // the same. A repaint is requested each time.
                                        IntPtr mainWindowHandle = GlobalUIApp.MainWindowHandle;


                                        // A zero handle means there is no main window to resize,
                                        // and the resize step is skipped.
                                        if (!mainWindowHandle.Equals(IntPtr.Zero))
                                        {
                                            // Get current window dimensions
                                            if (GetWindowRect(mainWindowHandle, out RECT rect))
                                            {
                                                // Update height to be 100 pixels shorter
                                                int newHeight = (rect.Bottom - rect.Top) - 100;

                                              

                                                // Keep the window in the same position, only change height
                                                MoveWindow(mainWindowHandle,
                                                          rect.Left,
                                                          rect.Top,
                                                          rect.Right - rect.Left,
                                                          newHeight,
                                                          true);

                                                // Restore the original size
                                                MoveWindow(mainWindowHandle,
                                                          rect.Left,
                                                          rect.Top,
                                                          rect.Right - rect.Left,
                                                          rect.Bottom - rect.Top,
                                                          true);
                                            }
                                        }
                                    }
                                    // The commit comes before PostCommand. The posted command runs
                                    // only after this handler returns, so the activated type and
                                    // the default type must already be saved.
                                    t.Commit();

                                    try
                                    {
                                        // The command is looked up by the category's display name.
                                        // A name missing from PostableCommandLookup makes the
                                        // indexer throw, the catch swallows it, and no placement
                                        // tool starts, although the type stays loaded and set as
                                        // default.
                                        GlobalUIApp.PostCommand(RevitCommandId.LookupPostableCommandId(PostableCommandLookup[myFS.Category.Name]));
                                    }
                                    catch (System.Exception)
                                    {
                                    }

                                }
                                else
                                {
                                    //change arrowhead type of tags.  this example is for standard view setup
                                    if (LeaderArrowheadID(myFS.Name) != null)
                                        myFS.get_Parameter(BuiltInParameter.LEADER_ARROWHEAD).Set(LeaderArrowheadID(myFS.Name));



                                    // The arrowhead change is saved here. The placement prompt
                                    // that follows needs the transaction to be closed.
                                    t.Commit();

                                    try
                                    {
                                        theUidoc.PromptForFamilyInstancePlacement(myFS, new PromptForFamilyInstancePlacementOptions());
                                    }
                                    catch (System.Exception)
                                    {
                                    }
                                }
                                }
                        }
                        else
                        {
                            // The commit keeps whatever LoadFamily or LoadFamilySymbol may have
                            // added, even though no type with the expected names was found.
                            t.Commit();
                            TaskDialog.Show("Revit", "Could not load " + ReceivedRFCustomToolboxEventData.Path);
                         
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    // Reports any exception thrown while loading, activating or changing the type,
                    // with the full exception text.
                    TaskDialog.Show("Revit", "Could not Place " + ReceivedRFCustomToolboxEventData.Path + "\n" + ex.ToString());
                }
            }
        }

        /// <summary>
        /// Works in two phases. The first transaction copies the group type (and its first attached
        /// detail group type) from a source model, unless a type with that name is already loaded.
        /// The second transaction places that group at a point the user picks.
        /// </summary>
        public void RFCustomToolboxAction_InsertGroup()
        {
            if (GlobalUIApp.ActiveUIDocument is not null)
            {
                Document thedoc = GlobalUIApp.ActiveUIDocument.Document;
                UIDocument theUidoc = GlobalUIApp.ActiveUIDocument;
                Autodesk.Revit.ApplicationServices.Application theApp = GlobalUIApp.Application;

                // For this action, Path is the source model file and FamilyTypeName holds the
                // group type name.
                string GroupPath = ReceivedRFCustomToolboxEventData.Path;
                string GroupTypeName = ReceivedRFCustomToolboxEventData.FamilyTypeName;
                // A model opened only for copying, closed again once the copy is committed.
                Document openedSourceDoc = null;


                using (var t = new Transaction(thedoc, "Load Group"))
                {
                    t.Start();


                    try
                    {
                        // The check in this model ignores case. The search in the source model
                        // further down compares names exactly.
                        GroupType myGroupType = new FilteredElementCollector(thedoc)
                              .OfClass(typeof(GroupType))
                              .Cast<GroupType>().FirstOrDefault(groupType => groupType.Name.Equals(GroupTypeName, StringComparison.InvariantCultureIgnoreCase));

                        // Copying is skipped when the group type already exists here, and
                        // placement then uses the existing type.
                        if (myGroupType is null)
                        {

                            // The return leaves the whole method, so no placement is tried. The
                            // transaction is disposed without a commit and rolls back, which
                            // changes nothing because nothing was modified yet.
                            if (!File.Exists(GroupPath))
                            {
                                TaskDialog.Show("Missing file", "Could not locate .rvt file: " + GroupPath);
                                return;
                            }

                            List<string> failed_Paths = new List<string>();  // list used to track revit beahvior

                            // An open document whose PathName equals the file path exactly is
                            // reused, so a model the user already has open is not opened a second
                            // time. The comparison is a plain string match.
                            Document sourceDoc = null;
                            // See current open documents to evaluate if model is already opened
                            foreach (Document document in theApp.Documents)
                            {
                                if (GroupPath == document.PathName)
                                {
                                    sourceDoc = document;
                                }
                            }

                            // If file exists in the defined path, executes the operation
                            if (sourceDoc is null && File.Exists(GroupPath))
                            {
                                // If file is already in the current attempts with exception
                                if (failed_Paths.Contains(GroupPath))
                                {
                                }
                                else
                                {
                                    // Opening the file can fail, for example on an unreadable or
                                    // incompatible model. The error is shown, sourceDoc stays
                                    // null, and the "Could not open" dialog follows.
                                    try
                                    {
                                        // open a particular document
                                        int openCount = theApp.Documents.Size;
                                        sourceDoc = theApp.OpenDocumentFile(GroupPath);
                                        // A model already open under another spelling of its path comes back as it is and stays open.
                                        if (theApp.Documents.Size > openCount) { openedSourceDoc = sourceDoc; }
                                    }
                                    catch (System.Exception ex)
                                    {
                                        //if error returned, put on failed list so we don't recheck
                                        failed_Paths.Add(GroupPath);

                                        MessageBox.Show("The following document failed to load: "
                                                                    + GroupPath + Environment.NewLine + ex.Message,
                                                        "Load Failed", MessageBoxButtons.OK,
                                                        MessageBoxIcon.Error);
                                    }
                                }
                            }

                            // The source model is searched only after it has been resolved, either
                            // from the open documents or by opening it.
                            if (sourceDoc is not null)
                            {
                                GroupType myGroup = null;
                                FilteredElementCollector collector = new FilteredElementCollector(sourceDoc).OfClass(typeof(GroupType));

                                foreach (Element element in collector)
                                {
                                    GroupType group = element as GroupType;
                                    string groupName = element.Name;


                                    // The first group type whose name exactly matches is used, and
                                    // the loop stops there.
                                    if (groupName == GroupTypeName)
                                    {
                                        myGroup = group;
                                        break;
                                    }

                                }

                                if (myGroup is not null)
                                {
                                    // MyCopyHandler decides what happens when copied types have
                                    // the same names as types already in this model.
                                    CopyPasteOptions mySettings = new CopyPasteOptions();
                                    mySettings.SetDuplicateTypeNamesHandler(new MyCopyHandler());
                                    List<ElementId> eList = new List<ElementId>();


                                    // The model group type is always copied. Only the first
                                    // available attached detail group type goes with it. If there
                                    // is none, details stays InvalidElementId and only the model
                                    // group is copied.
                                    eList.Add(myGroup.Id);

                                    ElementId details = ElementId.InvalidElementId;
                                    foreach (ElementId foundID in myGroup.GetAvailableAttachedDetailGroupTypeIds())
                                    {
                                        details = foundID;
                                        break;
                                    }

                                    if (details != ElementId.InvalidElementId)
                                    {
                                        eList.Add(details);
                                    }


                                    // The identity transform copies the types without moving them.
                                    // These are types, so no instance is placed yet.
                                    Transform sourceTransform = Transform.Identity;
                                    ElementTransformUtils.CopyElements(sourceDoc, eList, thedoc, sourceTransform, mySettings);
                                }
                                else
                                {
                                    TaskDialog.Show("Revit", "Could not find group " + GroupTypeName + " in source model " + ReceivedRFCustomToolboxEventData.Path);
                                }
                            }
                            else
                            {
                                TaskDialog.Show("Revit", "Could not open source model " + ReceivedRFCustomToolboxEventData.Path);
                            }
                        }
                    }
                    catch (System.Exception ex)
                    {
                        TaskDialog.Show("Revit", "Could not load group " + GroupTypeName + " from Model: " + ReceivedRFCustomToolboxEventData.Path + "\n" + ex.ToString());
                    }

                    // The commit runs whether or not the copy succeeded, because errors are caught
                    // inside the try. A failed copy therefore commits nothing new, and the lookup
                    // below reports that the group is missing.
                    t.Commit();
                }

                // Closed without saving, whether or not the copy succeeded.
                if (openedSourceDoc != null)
                {
                    openedSourceDoc.Close(false);
                }


                // Looks the group up again by name, ignoring case, so the step works both for a
                // type copied just now and for one that was already loaded.
                GroupType myG = new FilteredElementCollector(thedoc)
                      .OfClass(typeof(GroupType))
                      .Cast<GroupType>().FirstOrDefault(groupType => groupType.Name.Equals(GroupTypeName, StringComparison.InvariantCultureIgnoreCase));

                if (myG != null)
                {
                    // A second transaction is used so that the copied types were committed before
                    // the user is asked to pick a point.
                    using (var t = new Transaction(thedoc, "Load Group"))
                    {
                        t.Start();
                        try
                        {
                            try
                            {
                                // The user picks a point in the active view, and the group's
                                // origin is placed there.
                                XYZ sourcePoint = theUidoc.Selection.PickPoint("Pick insertion point.");

                                // Creates one group instance of the type at the picked point.
                                Autodesk.Revit.DB.Group myPlacedG = thedoc.Create.PlaceGroup(sourcePoint, myG);

                               

                                try
                                {
                                    // Turns on every attached detail group in the active view. Any
                                    // failure, such as a view that cannot show detail groups, is
                                    // ignored and the model group stays placed.
                                    myPlacedG.ShowAllAttachedDetailGroups(thedoc.ActiveView);
                                }
                                catch { }
                            }
                            catch (Autodesk.Revit.Exceptions.OperationCanceledException)
                            {
                                TaskDialog.Show("User Cancelled", "User cancelled.");
                            }


                        }
                        catch (System.Exception ex)
                        {
                            // Errors while placing are shown with full text. The commit after this
                            // still runs and keeps anything already created.
                            TaskDialog.Show("Revit", "Could not place group " + GroupTypeName + "\n" + ex.ToString());
                        }

                        t.Commit();

                    }
                }
                else
                {
                    TaskDialog.Show("Group Error", "Could not find loaded group: " + GroupTypeName);
                }
            }
            
        }


        /// <summary>
        /// Switches temporary view properties on or off in the active view. For this action the
        /// button's Path holds the name of a plan view template, so repeated presses alternate
        /// between the template and the normal view settings.
        /// </summary>
        public void RFCustomToolboxAction_ApplyTempViewTemplate()
        {
            Document thedoc = GlobalUIApp.ActiveUIDocument.Document;

            Autodesk.Revit.DB.View openView = thedoc.ActiveView;

            // Stays null unless a plan view template with a matching name is found. That null
            // check is what separates "apply" from the "not found" message.
            ElementId viewTemplateId = null;
            FilteredElementCollector collectorV = new FilteredElementCollector(thedoc);
            // OfClass adds its filter to collectorV itself. The ToElements result is discarded,
            // but the collector keeps the ViewPlan filter for the loop below.
            collectorV.OfClass(typeof(ViewPlan)).ToElements();

            // A null Path becomes an empty string so that the lower-case comparison cannot throw.
            // No template has an empty name, so the "not found" message appears.
            string ViewTemplateName = ReceivedRFCustomToolboxEventData.Path ?? "";

            foreach (ViewPlan viewPlan in collectorV)
            {
                // The comparison ignores case and considers only templates. When several match,
                // the last one found is used, because the loop does not stop early.
                if (viewPlan.IsTemplate == true && viewPlan.Name.ToLower() == ViewTemplateName.ToLower())
                {
                    viewTemplateId = viewPlan.Id;
                }
            }

            if (null != viewTemplateId)
            {

                // set the visibility graphic settings for the view
                try
                {
                    // Sheets are rejected with a message. Other views that cannot use temporary
                    // modes fall through both branches, and nothing happens.
                    if (openView.ViewType == ViewType.DrawingSheet)
                    {
                        TaskDialog.Show("Activate a View", "A sheet is active.  Activate a view and try again.");

                    }

                    else
                        if (openView.CanUseTemporaryVisibilityModes())
                    {
                        using (Transaction t = new Transaction(thedoc, "Apply Temporary View Template"))
                        {
                            t.Start();

                            // Acts as a toggle. If temporary view properties are off, they are
                            // turned on with the template. If they are already on, they are turned
                            // off, whichever template enabled them.
                            if (openView.IsInTemporaryViewMode(TemporaryViewMode.TemporaryViewProperties) == false)
                            {
                                openView.EnableTemporaryViewPropertiesMode(viewTemplateId);
                            }
                            else
                            {
                                openView.DisableTemporaryViewMode(TemporaryViewMode.TemporaryViewProperties);
                            }
                            t.Commit();
                        }
                    }
                }
                catch (Exception ex)
                {
                    TaskDialog.Show("Revit", ex.ToString());
                }
            }
            else // template isn't found
            {
                TaskDialog.Show("Revit", "Cannot find View Template: " + ViewTemplateName);
            }
        }

        public void RFCustomToolboxAction_Link()
        {

            // Correct URL passed in and try again to ease user error
            if (ReceivedRFCustomToolboxEventData.Path.ToLower().StartsWith("www."))
            {
                ReceivedRFCustomToolboxEventData.Path = "https://" + ReceivedRFCustomToolboxEventData.Path;
                
            }

            // Try to create URI, if URL discovered open in default browser
            // Otherwise try to file explorer
            if (Uri.TryCreate(ReceivedRFCustomToolboxEventData.Path, UriKind.Absolute, out Uri webLink))
            {
                // Shell execution opens the URI with its registered handler. A drive path such as
                // "C:\Folder" or a UNC path also parses as an absolute file URI and is opened this
                // way.
                Process myP = System.Diagnostics.Process.Start(new ProcessStartInfo(webLink.ToString()) { UseShellExecute = true });

            }
            else
            {

                // This branch receives text that does not parse as an absolute URI. It is first
                // passed through FileRoutines.ConvertPathFromSystemVariables and then given to
                // Explorer as its argument.
                string myPath = ReceivedRFCustomToolboxEventData.Path;
                myPath = FileRoutines.ConvertPathFromSystemVariables(myPath);
                Process explorer = Process.Start("explorer.exe", myPath);

                
            }

            
        }

        /// <summary>
        /// Passes the button's system settings to DrawMEPSystems.DrawCustomSystem. That method does
        /// the drawing in the active document and gets the UI application for any interaction with
        /// the user.
        /// </summary>
        public void RFCustomToolboxAction_MEPSystemType()
        {
            DrawMEPSystems drawMEPSystems = new DrawMEPSystems();
            // The "[System]" token is removed from the path before the call. A null path stays
            // null because of the null-conditional operator.
            drawMEPSystems.DrawCustomSystem(GlobalUIApp.ActiveUIDocument.Document,
                                       ReceivedRFCustomToolboxEventData.Path?.Replace("[System]",""),
                                       ReceivedRFCustomToolboxEventData.SystemFamilyName,
                                       ReceivedRFCustomToolboxEventData.FamilyTypeName,
                                       ReceivedRFCustomToolboxEventData.SystemType,
                                       ReceivedRFCustomToolboxEventData.SystemOffset,
                                       ReceivedRFCustomToolboxEventData.SystemWidth,
                                       ReceivedRFCustomToolboxEventData.SystemHeight,
                                       ReceivedRFCustomToolboxEventData.SystemDiameter,
                                       GlobalUIApp);
        }

        /// <summary>
        /// Reads the whole file at Path as C# source and gives it to CompilerRunner together with
        /// the UI application. A missing file or any thrown exception is reported in a WPF message
        /// box.
        /// </summary>
        public void RFCustomToolboxAction_RunCSCode()
        {
            
            
            if (!File.Exists(ReceivedRFCustomToolboxEventData.Path))
            {
                System.Windows.MessageBox.Show("Unable to find file: " + ReceivedRFCustomToolboxEventData.Path, "Missing File");

            }
            else
            {
                // The exception's Message is all that is shown, so compile or runtime errors reach
                // the user as a single line.
                try
                {
                    // Call the function with a single string of C# code
                    string resultComp = CompilerRunner.CompileAndRunCSharpCode(File.ReadAllText(ReceivedRFCustomToolboxEventData.Path), GlobalUIApp);
                }
                catch (System.Exception crossEx)
                {
                    
                    System.Windows.MessageBox.Show(crossEx.Message, "Error in C# Code");
                }

            }

        }

        /// <summary>
        /// Loads the library at Path, creates DLLClassName by its full type name and calls
        /// DLLFunctionName by reflection. The two DLLInclude flags choose which of four argument
        /// lists is passed.
        /// </summary>
        public void RFCustomToolboxAction_ExecuteDLL()
        {
            
            
            if (File.Exists(ReceivedRFCustomToolboxEventData.Path))
            {
                try
                {
                    // Both framework strings are only for the user's information. The current one
                    // appears in the message shown when the class cannot be created.
                    string dllTargetFramework = GetTargetFramework(ReceivedRFCustomToolboxEventData.Path);
                    string currentRevitFramework = GetCurrentFramework();

                    // LoadFrom loads the library into the running process. It stays loaded after
                    // this call returns.
                    Assembly myDLL = Assembly.LoadFrom(ReceivedRFCustomToolboxEventData.Path);
                    if (myDLL != null)
                    {
                        // Create an instance of the type
                        object obj = myDLL.CreateInstance(ReceivedRFCustomToolboxEventData.DLLClassName);

                        // Assembly.CreateInstance returns null when no public type has that full
                        // name, so a wrong or unqualified class name ends up in the message below
                        // rather than throwing.
                        if (obj != null)
                        {
                            object[] args = new object[] { GlobalUIApp, ReceivedRFCustomToolboxEventData.DLLArgumentString ?? "" };

                            // With both flags set, the method must accept (string, UIApplication)
                            // in that order. A null DLLArgumentString is passed as null here, not
                            // as an empty string.
                            if (ReceivedRFCustomToolboxEventData.DLLIncludeArgumentString == true && ReceivedRFCustomToolboxEventData.DLLIncludeArgumentUIApplication == true)
                            {
                                obj.GetType().InvokeMember(ReceivedRFCustomToolboxEventData.DLLFunctionName, System.Reflection.BindingFlags.InvokeMethod, null, obj, new object[] { ReceivedRFCustomToolboxEventData.DLLArgumentString, GlobalUIApp });
                            }
                            else if (ReceivedRFCustomToolboxEventData.DLLIncludeArgumentString == true)
                            {
                                // The string-only form passes DLLArgumentString as the single
                                // argument.
                                obj.GetType().InvokeMember(ReceivedRFCustomToolboxEventData.DLLFunctionName, System.Reflection.BindingFlags.InvokeMethod, null, obj, new object[] { ReceivedRFCustomToolboxEventData.DLLArgumentString });
                            }
                            else if (ReceivedRFCustomToolboxEventData.DLLIncludeArgumentUIApplication == true)
                            {
                                // The UIApplication-only form passes GlobalUIApp as the single
                                // argument.
                                obj.GetType().InvokeMember(ReceivedRFCustomToolboxEventData.DLLFunctionName, System.Reflection.BindingFlags.InvokeMethod, null, obj, new object[] { GlobalUIApp });
                            }
                            else
                            {
                                // A null argument array calls a parameterless method. If the
                                // method's name or parameters do not match, InvokeMember throws
                                // and the catch below shows the message.
                                obj.GetType().InvokeMember(ReceivedRFCustomToolboxEventData.DLLFunctionName, System.Reflection.BindingFlags.InvokeMethod, null, obj, null);
                            }
                        }
                        else
                        {
                            System.Windows.MessageBox.Show("Unable to load Class Name: " + ReceivedRFCustomToolboxEventData.DLLClassName+"\n\nVerify that the class name is correct and that the .dll file was compiled in a version that is compatible with the .NET framework used by this version of Revit: "+currentRevitFramework, "Unable To Load DLL Class Name");
                        }

                    }
                    else
                    {
                        System.Windows.MessageBox.Show("Unable to load DLL at path: " + ReceivedRFCustomToolboxEventData.Path, "Unable To Load DLL");
                    }


                }
                catch (System.Exception crossEx)
                {
                
                    // Load failures, missing methods and exceptions thrown by the invoked method
                    // all end here, and only the exception's Message is shown.
                    System.Windows.MessageBox.Show(crossEx.Message, "Error in Loading DLL");
                }

            }
            else
            {
                System.Windows.MessageBox.Show("Unable to locate file: " + ReceivedRFCustomToolboxEventData.Path, "Missing File");
            }

        }

        /// <summary>
        /// Returns the FrameworkName string from the library's TargetFrameworkAttribute, which is
        /// the first constructor argument. It returns "Unknown" when the attribute is absent or
        /// when the library cannot be read.
        /// </summary>
        private static string GetTargetFramework(string path)
        {
            try
            {
                // Load the assembly for reflection-only access
                var assembly = Assembly.ReflectionOnlyLoadFrom(path);

                // Get the TargetFrameworkAttribute
                var attributes = CustomAttributeData.GetCustomAttributes(assembly);
                foreach (var attr in attributes)
                {
                    // The first TargetFrameworkAttribute found decides the result. The library is
                    // only inspected here.
                    if (attr.AttributeType == typeof(System.Runtime.Versioning.TargetFrameworkAttribute))
                    {
                        // FrameworkName value will be the first constructor argument
                        var frameworkName = attr.ConstructorArguments[0];
                        return frameworkName.Value.ToString();
                    }
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine("Error reading target framework: " + ex.Message);
            }

            // Reached both when no attribute is found and after an error, so callers cannot tell
            // the two cases apart.
            return "Unknown";
        }


        /// <summary>
        /// Returns the same attribute string for this add-in's own assembly, so the message can
        /// name the framework that libraries must be compatible with. It returns "Unknown" when the
        /// attribute cannot be read.
        /// </summary>
        private static string GetCurrentFramework()
        {
            try
            {
                var assembly = Assembly.GetExecutingAssembly();

                // Get the TargetFrameworkAttribute
                var attributes = CustomAttributeData.GetCustomAttributes(assembly);
                foreach (var attr in attributes)
                {
                    if (attr.AttributeType == typeof(System.Runtime.Versioning.TargetFrameworkAttribute))
                    {
                        // FrameworkName value will be the first constructor argument
                        var frameworkName = attr.ConstructorArguments[0];
                        return frameworkName.Value.ToString();
                    }
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine("Error reading current framework: " + ex.Message);
            }

            return "Unknown";
        }

        


        /// <summary>
        /// Runs one of the tools held in companion libraries. Path names the tool. The switch sets
        /// the class, the library and sometimes the argument string, and then the tool's
        /// ExecuteCustomToolbox method is called with (argument string, UIApplication).
        /// </summary>
        public void RFCustomToolboxAction_RFTool()
        {

            // Default library for tools whose case does not set useDLL. Only a few tools use
            // ParameterXfmr.dll or Ribbon.dll.
            string useDLL = "Addins.dll";

            // all Revit events from this app will have this tool as the handler and will use a string value in the toolbar configuration to determine which function to call
            ReceivedRFCustomToolboxEventData.DLLFunctionName = "ExecuteCustomToolbox";
            // Both flags are set so that the settings in the shared object always describe the
            // two-argument call made below, even though this method invokes the library itself.
            ReceivedRFCustomToolboxEventData.DLLIncludeArgumentString = true;
            ReceivedRFCustomToolboxEventData.DLLArgumentString = "RFProjectsRFCustomToolbox";
            ReceivedRFCustomToolboxEventData.DLLIncludeArgumentUIApplication = true;


            // Tool keys are compared in lower case. For a key that matches no case, DLLClassName
            // keeps the value it already held in the shared object.
            switch (ReceivedRFCustomToolboxEventData.Path?.ToLower())
            {

                case "parametertransformer":
                    useDLL = "ParameterXfmr.dll";
                  
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.parametermodifier";
                                        
                    break;
                
                case "3dsectionsdrawbox":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.Create3DViews"; 
                    // The tools in Create3DViews share one class, and the argument string tells it
                    // which mode to run, replacing the default argument.
                    ReceivedRFCustomToolboxEventData.DLLArgumentString = "DrawBox"; 
                    break;

                case "3dsectionsdrawboxshowcutplane":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.Create3DViews"; 
                    ReceivedRFCustomToolboxEventData.DLLArgumentString = "DrawBox - ShowCutPlane"; 
                    break;

                case "3dsectionscurrentlevel":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.Create3DViews"; 
                    ReceivedRFCustomToolboxEventData.DLLArgumentString = "LevelOnly"; 
                    break;

                case "3dsectionscurrentlevelceiling":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.Create3DViews";
                    ReceivedRFCustomToolboxEventData.DLLArgumentString = "Ceiling";
                    break;

                case "3dsectionsalllevels":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.Create3DViews"; 
                    // An empty argument here means that, after the process id is appended, the
                    // tool gets only the id, for example "1234".
                    ReceivedRFCustomToolboxEventData.DLLArgumentString = ""; 
                    break;

                case "3dsectionsselecteditems":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.Create3DViews"; 
                    ReceivedRFCustomToolboxEventData.DLLArgumentString = "SelectedItems"; 
                    break;

                case "draftxl":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.DXL";                    
                    break;

                case "displayclashes":
                    useDLL = "ParameterXfmr.dll";
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.QuickClash";                  
                    break;

                case "rfautomator":
                    useDLL = "ParameterXfmr.dll";
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.RunRFAutomator";                   
                    break;

                case "parameterscheduler":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.FamilyParamScheduler";
                    break;

                case "projectsetup":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.CreateViewsAndSheets";
                    break;

                case "parameterlinker":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.PLinker";
                    break;

                case "elementtagger":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.ElementTag";
                    break;

                case "projectfolder":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.OpenProjectFolder";
                    break;

                case "rvtnwcexport":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.ModelExport";
                    break;

                case "runcscode":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.CSRunner";
                    break;

                case "zoomselection":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.ShowSelection";
                    break;

                case "freemove":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.FreeMove";
                    break;

                case "getupdates":
                    useDLL = "Ribbon.dll";
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.ManualUpdatesCheck";
                    break;

                case "raycastmoveup":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.RaytraceMoveUp";
                    break;

                case "raycastmovedown":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.RaytraceMoveDown";
                    break;

                case "raycastmoveclosestwall":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.RaytraceMoveToClosestWall";
                    break;

                case "raycastcopywindows":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.RaytraceCopyWindows";
                    break;

                case "opencadlink":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.OpenSelectedLink";
                    break;

                case "reloadcadlink":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.ReloadCADLink";
                    break;

                case "includecircuitsinselection":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.IncludeCircuitsInSelection";
                    break;

                case "removefromcircuit":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.RemoveFromCkt";
                    break;

                case "mergemovecircuits":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.MergeCkts";
                    break;

                case "spareratingrename":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.CktNameAndRating";
                    break;

                case "createhomeruns":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.HomeRunCreator";
                    break;

                case "spaceandzonetools":
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.SpaceAndZoneTools";
                    break;

                case "createpdfs":
                    useDLL = "Ribbon.dll";
                    ReceivedRFCustomToolboxEventData.DLLClassName = "Revit.GARRILOR.CreatePDFsTool";
                    break;

            }

            // The current process id is appended to every argument. With process id 1234 the
            // default gives "RFProjectsRFCustomToolbox1234" and the draw-box tool gives
            // "DrawBox1234".
            ReceivedRFCustomToolboxEventData.DLLArgumentString = ReceivedRFCustomToolboxEventData.DLLArgumentString + System.Diagnostics.Process.GetCurrentProcess().Id.ToString();

            // The companion library's path comes from this add-in's own file by replacing the
            // "Ribbon.dll" part of its name. A library that uses ParameterXfmr.dll therefore
            // resolves to the same folder and name prefix, ending in "ParameterXfmr.dll". If the
            // add-in's file name does not contain the searched text, the path is unchanged.
            string dllPath = typeof(GARRILORRibbon).Assembly.Location.Replace("2027Ribbon.dll", "2027"+useDLL);

            // Loads the companion library into the running process. Repeated loads from the same
            // path reuse the library that is already loaded.
            Assembly myDLL = Assembly.LoadFrom(dllPath);
            // The class is created by its full type name. Each button press gets a new instance,
            // so no state is kept on the instance between runs.
            object obj = myDLL.CreateInstance(ReceivedRFCustomToolboxEventData.DLLClassName);

            // Calls ExecuteCustomToolbox with the argument string (process id included) followed
            // by the UI application. Those parameter types must match the method's signature.
            obj.GetType().InvokeMember(ReceivedRFCustomToolboxEventData.DLLFunctionName, System.Reflection.BindingFlags.InvokeMethod, null, obj, new object[] { ReceivedRFCustomToolboxEventData.DLLArgumentString, GlobalUIApp });


        }

        /// <summary>
        /// get external event name
        /// </summary>
        /// <returns></returns>
        public string GetName()
        {
            // Name Revit uses for this external event.
            return "RF Custom Toolbox";
        }

        //get the id for loop conditions
        private ElementId LeaderArrowheadID(string name)
        {
            // Chooses a leader arrowhead for tag types. A type name containing "Loop" selects one
            // fixed element id, and any other name selects another. The id is returned only when
            // that element exists in the active document and its name passes the check. Otherwise
            // it returns null and the caller leaves the arrowhead unchanged.
            Document doc = GlobalUIApp.ActiveUIDocument.Document;

            // For "Loop" types the element's name only has to contain "Loop". For other types it
            // must equal "Arrow Filled 20 Degree" exactly.
            if (name.Contains("Loop")) //is design loop
            {
                Element arrowhead = doc.GetElement(new ElementId(649446L));

                if (arrowhead != null && arrowhead.Name.Contains("Loop")) return new ElementId(649446L);
                else return null;
            }
            else //not design loop
            {
                Element arrowhead = doc.GetElement(new ElementId(137584L));

                if (arrowhead != null && arrowhead.Name == "Arrow Filled 20 Degree") return new ElementId(137584L);
                else return null;
            }
        }

        /// <summary>
        /// Maps category display names, as returned by Category.Name, to the postable command
        /// started after a type is made default and active. Keys must match those names exactly.
        /// Each number is cast to PostableCommand, with the trailing comment naming the intended
        /// command.
        /// </summary>
        public static Dictionary<string, PostableCommand> PostableCommandLookup = new Dictionary<string, PostableCommand>
        {
           
            {"Generic Annotations", (PostableCommand)33221 }, //PlaceGenericAnnotation, 
            {"Detail Items", (PostableCommand)33424 }, //PlaceComponent
            {"Air Terminals", (PostableCommand)37005 }, //PlaceDuctTerminal, 
            {"Areas", (PostableCommand)33720}, //AreaTagByFace, 
            {"Cable Tray Fittings", (PostableCommand)37295 }, //PlaceCableTrayFitting, 
            {"Cable Trays", (PostableCommand)37297 }, //DrawCableTray, 
            {"Ceilings", (PostableCommand)33158 }, //Tag by Element,
            {"Columns", (PostableCommand)32918 }, //PlaceColumn,
            {"Communication Devices", (PostableCommand)37278 }, //PlaceCommunicationDevice,
            {"Conduit Fittings", (PostableCommand)37296 }, //PlaceConduitFitting,
            {"Conduits", (PostableCommand)37298 }, //DrawConduit
            {"Curtain Grids", (PostableCommand)33199 }, //PlaceCurtainGrid
            {"Curtain Systems", (PostableCommand)35072}, //PlaceCurtainSystem,
            {"Curtain Wall Mullions", (PostableCommand)33200}, //PlaceMullionButton,
            {"Data Devices", (PostableCommand)37279 }, //PlaceDataDevice
            {"Doors", (PostableCommand)32772 }, //PlaceDoor
            {"Duct Accessories", (PostableCommand)37004 }, //PlaceDuctAccessory
            {"Duct Fittings", (PostableCommand)37009 }, //PlaceDuctFitting
            {"Duct Placeholders", (PostableCommand)37427 }, //PlaceDuctPlaceholder
            {"Ducts", (PostableCommand)37006 }, //DrawDuct
            {"Electrical Equipment", (PostableCommand)37060 }, //PlaceElectricalEquipment
            {"Electrical Fixtures", (PostableCommand)37061 }, //PlaceElectricalFixture
            {"Filled region", (PostableCommand)33204 }, //FilledRegion
            {"Fire Alarm Devices", (PostableCommand)37280 }, //PlaceFireAlarmDevice
            {"Flex Ducts", (PostableCommand)37010 }, //PlaceFlexDuct
            {"Flex Pipes", (PostableCommand)37102 }, //DrawFlexPipe
            {"Floors", (PostableCommand)32914 }, //DrawFloorsByPicking, 
            {"Lighting Devices", (PostableCommand)37281 }, //PlaceLightingDevice, 
            {"Lighting Fixtures", (PostableCommand)37059 }, //PlaceLightingFixture, 
            {"Lines", (PostableCommand)33425 }, //ModelDetailLine
            {"Masking Region", (PostableCommand)35287 }, //PlaceMaskingRegion, 
            {"Mechanical Equipment", (PostableCommand)37008 }, //PlaceMechanicalEquipment, 
            {"Nurse Call Devices", (PostableCommand)37282 }, //PlaceNurseCallDevice, 
            {"Parking", (PostableCommand)33698 }, //ParkingTagByFace, 
            {"Parts", (PostableCommand)54149 }, //CreatePartsByPicking, 
            {"Pipe Accessories", (PostableCommand)37105 }, //PlacePipeAccessory, 
            {"Pipe Fittings", (PostableCommand)37103 }, //PlacePipeFitting, 
            {"Pipe Placeholders", (PostableCommand)37428 }, //PlacePipePlaceholder
            {"Pipes", (PostableCommand)37100 }, //DrawPipe, 
            {"Planting", (PostableCommand)40239 }, //PlacePlanting, 
            {"Plumbing Fixtures", (PostableCommand)37203 }, //PlacePlumbingFixture, 
            {"Point Clouds", (PostableCommand)32963 }, //RecognizeSurface, 
            {"Project Information", (PostableCommand)33543 }, //TitleBlock, 
            {"Railings", (PostableCommand)34969 }, //PlaceRailingAtSelection,
            {"Ramps", (PostableCommand)33316 }, //DrawRampByLines, 
            {"Roofs", (PostableCommand)1143 }, //DrawRoof
            {"Rooms", (PostableCommand)33198 }, //PlaceRoom
            {"Security Devices", (PostableCommand)37283 }, //PlaceSecurityDevice, 
            {"Shaft Openings", (PostableCommand)35257 }, //PlaceShaftOpening, 
            {"Site", (PostableCommand)40239}, //PlacePlanting
            {"Spaces", (PostableCommand)32784 }, //Space
            {"Sprinklers", (PostableCommand)37206 }, //PlaceSprinkler, 
            {"Stairs", (PostableCommand)32916 }, //GroupBoundedDrawRaiser, 
            {"Structural Area Reinforcement", (PostableCommand)46932 }, //AreaReinforcement, 
            {"Structural Columns", (PostableCommand)34974 }, //PlaceStructuralColumn, 
            {"Structural Fabric Areas", (PostableCommand)35781 }, //FabricBar, 
            {"Structural Path Reinforcement", (PostableCommand)35225 }, //PathReinforcement, 
            {"Structural Rebar", (PostableCommand)35098 }, //AlignConcreteElements, 
            {"Structural Trusses", (PostableCommand)43213 }, //CreateTruss
            {"Telephone Devices", (PostableCommand)37284 }, //PlaceTelephoneDevice
            {"Walls", (PostableCommand)35113 }, //DrawWallByLine
            {"Windows", (PostableCommand)32773 }, //PlaceWindow
            {"Wires", (PostableCommand)37106 } //CreateElectricalCircuit
        };

        /// <summary>
        /// Four ints in the order Left, Top, Right, Bottom, filled by GetWindowRect. Width is Right
        /// minus Left and height is Bottom minus Top, both in screen pixels.
        /// </summary>
        private struct RECT
        {
            public int Left;
            public int Top;
            public int Right;
            public int Bottom;
        }
    }
}

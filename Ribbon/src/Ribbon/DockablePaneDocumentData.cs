/*
 * Bundles, for one document, the pane id, its WPF content, the document used at registration and
 * the Revit pane object into a read-only record.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using System.Windows;

namespace Ribbon
{
    /// <summary>
    /// DockablePaneData encapsulates the data for a given Document you need for a DockablePane
    /// </summary>
    public sealed class DockablePaneDocumentData
    {
        /// <summary>
        /// Internal, so only code in this assembly can create instances; all four values are fixed
        /// here, none is checked for null, and the properties have no setters.
        /// </summary>
        internal DockablePaneDocumentData(DockablePaneId dockablePaneId, FrameworkElement frameworkElement, Document document, Autodesk.Revit.UI.DockablePane dockablePane)
        {
            DockablePaneId = dockablePaneId;
            FrameworkElement = frameworkElement;
            Document = document;
            DockablePane = dockablePane;
        }

        /// <summary>
        /// DockablePaneId for a given Document
        /// </summary>
        public DockablePaneId DockablePaneId { get; }

        /// <summary>
        /// FrameworkElement for a given Document
        /// </summary>
        public FrameworkElement FrameworkElement { get; }

        /// <summary>
        /// Document that was used when registering a DockablePane
        /// </summary>
        public Document Document { get; }

        /// <summary>
        /// DockablePane for a given Document
        /// </summary>
        public Autodesk.Revit.UI.DockablePane DockablePane { get; }
    }
}

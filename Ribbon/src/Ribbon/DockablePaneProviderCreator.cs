/*
 * Adapts a WPF element to Revit's IDockablePaneProvider so that it can serve as a dockable pane's
 * content, optionally letting another provider configure the pane first.
 */
using Autodesk.Revit.UI;
using System.Windows;

namespace Ribbon
{
    /// <summary>
    /// DockablePaneProviderCreator is used for creating an instance of a DockablePane given a FrameworkElement.
    /// </summary>
    internal class DockablePaneProviderCreator : IDockablePaneProvider
    {
        private readonly FrameworkElement frameworkElement;
        /// <summary>
        /// Null when the one-argument constructor is used; SetupDockablePane then only assigns the
        /// element.
        /// </summary>
        private readonly IDockablePaneProvider dockablePaneProvider;

        /// <param name="frameworkElement">A framework element which will be used to create/provide a dockable pane</param>
        public DockablePaneProviderCreator(FrameworkElement frameworkElement)
        {
            this.frameworkElement = frameworkElement;
        }

        /// <param name="frameworkElement">A framework element which will be used to create/provide a dockable pane</param>
        /// <param name="dockablePaneProvider">An optional value which inturn will call dockablePaneProvider.SetupDockablePane for additional functionality if required by registrant</param>
        public DockablePaneProviderCreator(FrameworkElement frameworkElement, IDockablePaneProvider dockablePaneProvider) : this(frameworkElement)
        {
            this.dockablePaneProvider = dockablePaneProvider;
        }

        public void SetupDockablePane(DockablePaneProviderData data)
        {
            // The inner provider runs first so it can set other pane options; the element is
            // assigned afterwards and replaces any FrameworkElement that provider set.
            dockablePaneProvider?.SetupDockablePane(data);
            data.FrameworkElement = frameworkElement;
        }
    }
}

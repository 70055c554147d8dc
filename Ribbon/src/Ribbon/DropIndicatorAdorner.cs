/*
 * Draws a horizontal SteelBlue line across the full width of the adorned element to mark a drop
 * position. UpdatePosition stores the y offset, in the adorned element's coordinates.
 * InvalidateVisual makes WPF call OnRender again, which redraws the line at that offset.
 */
using System.Windows;
using System.Windows.Documents;
using System.Windows.Media;

namespace Ribbon
{
    public class DropIndicatorAdorner : Adorner
    {
        private readonly Pen _pen;
        private double _yPosition;

        public DropIndicatorAdorner(UIElement adornedElement) : base(adornedElement)
        {
            _pen = new Pen(Brushes.SteelBlue, 2);
            IsHitTestVisible = false; // so it doesn't block drop events
        }

        public void UpdatePosition(double y)
        {
            _yPosition = y;
            InvalidateVisual();
        }

        protected override void OnRender(DrawingContext drawingContext)
        {
            var borderWidth = AdornedElement.RenderSize.Width;
            drawingContext.DrawLine(_pen, new Point(0, _yPosition), new Point(borderWidth, _yPosition));
        }
    }
}

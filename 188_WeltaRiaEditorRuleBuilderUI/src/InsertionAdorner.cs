using System.Windows;
using System.Windows.Documents;
using System.Windows.Media;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    /// <summary>
    /// The insertion marker of a drag over the rule view: a line drawn on the adorned item's top edge (or its left edge when
    /// the separator is not horizontal), kept in the item's adorner layer until Detach.
    /// </summary>
    public class InsertionAdorner : Adorner
    {
        private readonly bool m_bIsSeparatorHorizontal;
        private readonly AdornerLayer m_oAdornerLayer;
        private static readonly Pen m_oPen = new Pen(Brushes.Black, 2);

        public InsertionAdorner(bool IsSeparatorHorizontal, UIElement AdornedElement, AdornerLayer Layer)
            : base(AdornedElement)
        {
            m_bIsSeparatorHorizontal = IsSeparatorHorizontal;
            m_oAdornerLayer = Layer;
            IsHitTestVisible = false;
            m_oAdornerLayer.Add(this);
        }

        protected override void OnRender(DrawingContext drawingContext)
        {
            Size size = AdornedElement.RenderSize;
            Point end = m_bIsSeparatorHorizontal ? new Point(size.Width, 0) : new Point(0, size.Height);
            drawingContext.DrawLine(m_oPen, new Point(0, 0), end);
        }

        public void Detach()
        {
            m_oAdornerLayer.Remove(this);
        }
    }
}

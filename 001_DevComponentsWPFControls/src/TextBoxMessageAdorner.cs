namespace DevComponents.WPF.Controls
{
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Documents;
    using System.Windows.Media;
    using System.Windows.Threading;

    /// <summary>
    /// Shows a message just below a text box, through a DataTemplate, on the box's adorner layer.
    /// A new message replaces the one shown and starts Duration again.
    /// </summary>
    public class TextBoxMessageAdorner : MessageAdorner
    {
        private AdornerLayer _AdornerLayer;
        private readonly ContentPresenter _Presenter;
        private readonly DispatcherTimer _Timer;

        public TextBoxMessageAdorner(TextBox textBox, DataTemplate template) : base(textBox)
        {
            this.IsHitTestVisible = false;
            this._Presenter = new ContentPresenter
            {
                ContentTemplate = template
            };
            base.AddVisualChild(this._Presenter);
            this._Timer = new DispatcherTimer(DispatcherPriority.Normal, textBox.Dispatcher);
            this._Timer.Tick += (s, e) => this.Hide();
        }

        protected override int VisualChildrenCount
        {
            get
            {
                return 1;
            }
        }

        public override void Show(object message)
        {
            this._Presenter.Content = message;
            if (this._AdornerLayer == null)
            {
                // A box outside any AdornerDecorator (no window yet) has no layer; nothing shows.
                this._AdornerLayer = AdornerLayer.GetAdornerLayer(base.AdornedElement);
                if (this._AdornerLayer == null)
                {
                    return;
                }
                this._AdornerLayer.Add(this);
            }
            this._Timer.Stop();
            this._Timer.Interval = this.Duration;
            this._Timer.Start();
        }

        private void Hide()
        {
            this._Timer.Stop();
            if (this._AdornerLayer != null)
            {
                this._AdornerLayer.Remove(this);
                this._AdornerLayer = null;
            }
            this._Presenter.Content = null;
        }

        protected override Visual GetVisualChild(int index)
        {
            return this._Presenter;
        }

        protected override Size MeasureOverride(Size constraint)
        {
            this._Presenter.Measure(new Size(double.PositiveInfinity, double.PositiveInfinity));
            return base.AdornedElement.RenderSize;
        }

        protected override Size ArrangeOverride(Size finalSize)
        {
            // Placed below the box, left-aligned with it, at the size the message needs.
            this._Presenter.Arrange(new Rect(new Point(0.0, base.AdornedElement.RenderSize.Height), this._Presenter.DesiredSize));
            return finalSize;
        }
    }
}

namespace DevComponents.WPF.Controls
{
    using System;
    using System.Windows;
    using System.Windows.Documents;

    /// <summary>
    /// An adorner that shows a message over its element for Duration, then takes it away.
    /// </summary>
    public abstract class MessageAdorner : Adorner
    {
        protected MessageAdorner(UIElement adornedElement) : base(adornedElement)
        {
            this.Duration = TimeSpan.FromSeconds(3.0);
        }

        public TimeSpan Duration { get; set; }

        public abstract void Show(object message);
    }
}

namespace DevComponents.WPF.Controls
{
    using System;
    using System.Windows;
    using System.Windows.Input;

    /// <summary>
    /// The validator that an AdvTextBox runs on typed, pasted, keyed, assigned and loaded text. A
    /// subclass holds the rules: PreviewTextInput must be written; the others accept everything
    /// unless overridden. Rules kept in dependency properties raise Changed when they change, and
    /// AdvTextBox then checks its text again through Refresh.
    /// </summary>
    public abstract class PreviewTextChangeHandler : Freezable
    {
        public static readonly DependencyProperty RejectionMessageProperty;

        static PreviewTextChangeHandler()
        {
            RejectionMessageProperty = DependencyProperty.Register("RejectionMessage", typeof(object), typeof(PreviewTextChangeHandler), new PropertyMetadata((PropertyChangedCallback) null));
        }

        /// <summary>
        /// Set by AdvTextBox while it applies a response, so that the text it sets is not checked
        /// again; a plain property, so setting it raises no Changed and works on a frozen handler.
        /// </summary>
        public PreviewTextChangeResponse ActiveResponse { get; set; }

        /// <summary>
        /// Shown for a Reject whose response carries no Message of its own.
        /// </summary>
        public object RejectionMessage
        {
            get
            {
                return base.GetValue(RejectionMessageProperty);
            }
            set
            {
                base.SetValue(RejectionMessageProperty, value);
            }
        }

        /// <summary>
        /// Checks text typed or pasted at caretIndex, replacing selectionLength characters of
        /// currentText.
        /// </summary>
        public abstract PreviewTextChangeResponse PreviewTextInput(string text, string currentText, int caretIndex, int selectionLength);

        public virtual PreviewTextChangeResponse PreviewKeyPress(Key key, string currentText, int caretIndex, int selectionLength)
        {
            return new PreviewTextChangeResponse(PreviewTextChangeAction.Accept);
        }

        /// <summary>
        /// Checks text assigned to Text, and the text the box holds when it loads. Null leaves the
        /// text unchanged.
        /// </summary>
        public virtual PreviewTextChangeResponse PreviewTextSet(string text)
        {
            return new PreviewTextChangeResponse(PreviewTextChangeAction.Accept);
        }

        /// <summary>
        /// Checks the current text again after Changed; a Reject clears it.
        /// </summary>
        public virtual PreviewTextChangeResponse Refresh(string text, int caretIndex, int selectionLength)
        {
            return new PreviewTextChangeResponse(PreviewTextChangeAction.Accept);
        }

        protected override Freezable CreateInstanceCore()
        {
            // Subclasses need a parameterless constructor, as for any Freezable.
            return (Freezable) Activator.CreateInstance(base.GetType());
        }
    }
}

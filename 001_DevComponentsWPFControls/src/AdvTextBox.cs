/*
 * A TextBox subclass that adds placeholder text shown while the box is empty and unfocused,
 * optional select-all on focus or load, pushing the Text binding to its source on Enter, a
 * pluggable handler that can accept, reject or coerce typed, keyed, pasted or programmatically set
 * text, and password modes that swap in a template holding a PasswordBox. Text input, key presses,
 * paste, handler changes and load all route the handler's response through
 * ProcessPreviewTextChangeResponse. That method marks the response as the handler's ActiveResponse
 * until the next dispatcher pass, so Text_CoerceValueCallback lets the control's own writes
 * through unchanged. Password modes mirror the PasswordBox back into Text, either verbatim or as a
 * run of PasswordChar, and into SecurePassword in the bindable mode. Most of this only takes
 * effect once the template is applied and the control is loaded.
 */
namespace DevComponents.WPF.Controls
{
    using System;
    using System.Globalization;
    using System.Linq;
    using System.Runtime.InteropServices;
    using System.Security;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Data;
    using System.Windows.Input;
    using System.Windows.Threading;

    public class AdvTextBox : System.Windows.Controls.TextBox
    {
        /// <summary>
        /// Backing field for MessageAdorner; it stays null until the getter first builds a
        /// TextBoxMessageAdorner, unless a caller assigns one first.
        /// </summary>
        private MessageAdorner _MessageAdorner;
        public static readonly System.Windows.ComponentResourceKey MessageTemplateKey;
        public static readonly DependencyProperty MessageTemplateProperty;
        public static readonly System.Windows.ComponentResourceKey PasswordBoxTemplateKey;
        public static readonly System.Windows.ComponentResourceKey PasswordPeekButtonStyleKey;
        public static readonly DependencyProperty EmptyValueDisplayTextProperty;
        public static readonly DependencyProperty PasswordCharProperty;
        public static readonly DependencyProperty PasswordOptionProperty;
        public static readonly DependencyProperty PreviewTextChangeHandlerProperty;
        public static readonly DependencyProperty SecurePasswordProperty;
        public static readonly DependencyProperty SelectAllOptionProperty;
        public static readonly DependencyProperty ShowPasswordProperty;
        public static readonly DependencyProperty ShowPasswordPeekButtonProperty;
        public static readonly DependencyProperty UpdateOnEnterProperty;

        /// <summary>
        /// Only PasswordOption, PreviewTextChangeHandler and ShowPassword get change callbacks
        /// here; the other properties are read when needed.
        /// </summary>
        static AdvTextBox()
        {
            MessageTemplateKey = new System.Windows.ComponentResourceKey(typeof(AdvTextBox), "MessageTemplateKey");
            PasswordPeekButtonStyleKey = new System.Windows.ComponentResourceKey(typeof(AdvTextBox), "PasswordPeekButtonStylekey");
            PasswordBoxTemplateKey = new System.Windows.ComponentResourceKey(typeof(AdvTextBox), "PasswordBoxTemplateKey");
            MessageTemplateProperty = DependencyProperty.Register("MessageTemplate", typeof(System.Windows.DataTemplate), typeof(AdvTextBox), new PropertyMetadata((PropertyChangedCallback) null));
            EmptyValueDisplayTextProperty = DependencyProperty.Register("EmptyValueDisplayText", typeof(string), typeof(AdvTextBox), new PropertyMetadata((PropertyChangedCallback) null));
            PasswordCharProperty = DependencyProperty.Register("PasswordChar", typeof(char), typeof(AdvTextBox), new PropertyMetadata('*'));
            PasswordOptionProperty = DependencyProperty.Register("PasswordOption", typeof(PasswordOption), typeof(AdvTextBox), new PropertyMetadata(PasswordOption.PlainText, (s, e) => ((AdvTextBox) s).HandlePasswordOptionChanged((PasswordOption) e.OldValue, (PasswordOption) e.NewValue)));
            PreviewTextChangeHandlerProperty = DependencyProperty.Register("PreviewTextChangeHandler", typeof(PreviewTextChangeHandler), typeof(AdvTextBox), new PropertyMetadata(null, (s, e) => ((AdvTextBox) s).HandlePreviewTextChangeHandlerChanged((PreviewTextChangeHandler) e.OldValue, (PreviewTextChangeHandler) e.NewValue)));
            SecurePasswordProperty = DependencyProperty.Register("SecurePassword", typeof(SecureString), typeof(AdvTextBox), new PropertyMetadata((PropertyChangedCallback) null));
            SelectAllOptionProperty = DependencyProperty.Register("SelectAllOption", typeof(SelectAllOption), typeof(AdvTextBox), new PropertyMetadata(SelectAllOption.None));
            ShowPasswordProperty = DependencyProperty.Register("ShowPassword", typeof(bool), typeof(AdvTextBox), new PropertyMetadata(false, (s, e) => ((AdvTextBox) s).HandleShowPasswordChanged((bool) e.NewValue)));
            ShowPasswordPeekButtonProperty = DependencyProperty.Register("ShowPasswordPeekButton", typeof(bool), typeof(AdvTextBox), new PropertyMetadata(false));
            UpdateOnEnterProperty = DependencyProperty.Register("UpdateOnEnter", typeof(bool), typeof(AdvTextBox), new PropertyMetadata(false));
            DefaultStyleKeyProperty.OverrideMetadata(typeof(AdvTextBox), new FrameworkPropertyMetadata(typeof(AdvTextBox)));
            // The Text metadata override adds the coercion hook, so every Text assignment, whether
            // from code, a binding or SetCurrentValue, passes through Text_CoerceValueCallback.
            TextProperty.OverrideMetadata(typeof(AdvTextBox), new FrameworkPropertyMetadata(null, null, new CoerceValueCallback(AdvTextBox.Text_CoerceValueCallback)));
        }

        public AdvTextBox()
        {
            // Pasting is caught through the DataObject routed event so pasted text reaches the
            // handler before the TextBox inserts it.
            base.AddHandler(System.Windows.DataObject.PastingEvent, new DataObjectPastingEventHandler(this.DataObject_Pasting));
            this.Loaded += (a, b) => this.OnLoaded();
        }

        /// <summary>
        /// A plain CLR property, so it can be set but not be the target of a binding; OnLoaded
        /// reads it once.
        /// </summary>
        public bool AttemptFocusOnLoad { get; set; }
        public virtual MessageAdorner MessageAdorner
        {
            get
            {
                // The MessageTemplate value in effect at first access is the one handed to the new
                // adorner.
                return (this._MessageAdorner ?? (this._MessageAdorner = new TextBoxMessageAdorner(this, this.MessageTemplate)));
            }
            set
            {
                this._MessageAdorner = value;
            }
        }

        public System.Windows.DataTemplate MessageTemplate
        {
            get
            {
                return (System.Windows.DataTemplate) base.GetValue(MessageTemplateProperty);
            }
            set
            {
                // SetCurrentValue rather than SetValue keeps any binding or style on the property
                // in place; every property setter below follows the same pattern.
                base.SetCurrentValue(MessageTemplateProperty, value);
            }
        }

        public string EmptyValueDisplayText
        {
            get
            {
                return (string) base.GetValue(EmptyValueDisplayTextProperty);
            }
            set
            {
                base.SetCurrentValue(EmptyValueDisplayTextProperty, value);
            }
        }

        public char PasswordChar
        {
            get
            {
                return (char) base.GetValue(PasswordCharProperty);
            }
            set
            {
                base.SetCurrentValue(PasswordCharProperty, value);
            }
        }

        public PasswordOption PasswordOption
        {
            get
            {
                return (PasswordOption) base.GetValue(PasswordOptionProperty);
            }
            set
            {
                base.SetCurrentValue(PasswordOptionProperty, value);
            }
        }

        public PreviewTextChangeHandler PreviewTextChangeHandler
        {
            get
            {
                return (PreviewTextChangeHandler) base.GetValue(PreviewTextChangeHandlerProperty);
            }
            set
            {
                base.SetCurrentValue(PreviewTextChangeHandlerProperty, value);
            }
        }

        public SecureString SecurePassword
        {
            get
            {
                // What this returns depends on the mode: the stored value in the bindable mode,
                // the template PasswordBox's value in the SecurePassword mode (null before the
                // template is applied), and null otherwise.
                switch (this.PasswordOption)
                {
                    case PasswordOption.SecurePasswordBindable:
                        // On the first read an empty SecureString is created and stored back, so
                        // UpdateSecurePassword always fills the same instance that bindings see.
                        return ((SecureString) base.GetValue(SecurePasswordProperty) ?? (this.SecurePassword = new SecureString()));

                    case PasswordOption.SecurePassword:
                    {
                        PasswordBox passwordBox = base.GetTemplateChild("PasswordBox") as PasswordBox;
                        return passwordBox?.SecurePassword;
                    }
                    default:
                        return null;
                }
            }
            set
            {
                base.SetCurrentValue(SecurePasswordProperty, value);
            }
        }

        public SelectAllOption SelectAllOption
        {
            get
            {
                return (SelectAllOption) base.GetValue(SelectAllOptionProperty);
            }
            set
            {
                base.SetCurrentValue(SelectAllOptionProperty, value);
            }
        }

        public bool ShowPassword
        {
            get
            {
                return (bool) base.GetValue(ShowPasswordProperty);
            }
            set
            {
                base.SetCurrentValue(ShowPasswordProperty, value);
            }
        }

        public bool ShowPasswordPeekButton
        {
            get
            {
                return (bool) base.GetValue(ShowPasswordPeekButtonProperty);
            }
            set
            {
                base.SetCurrentValue(ShowPasswordPeekButtonProperty, value);
            }
        }

        public bool UpdateOnEnter
        {
            get
            {
                return (bool) base.GetValue(UpdateOnEnterProperty);
            }
            set
            {
                base.SetCurrentValue(UpdateOnEnterProperty, value);
            }
        }

        public override void OnApplyTemplate()
        {
            // The base call must run first so GetTemplateChild can find the PasswordBox and the
            // peek button.
            base.OnApplyTemplate();
            if (this.PasswordOption != PasswordOption.PlainText)
            {
                this.ApplyTemplateForPassword();
            }
            this.EnsureEmptyValueDisplayText();
        }

        protected override void OnTextChanged(System.Windows.Controls.TextChangedEventArgs e)
        {
            base.OnTextChanged(e);
            // Before load the placeholder is left alone; OnApplyTemplate has already set its
            // initial state.
            if (!this.IsLoaded)
            {
                return;
            }
            this.EnsureEmptyValueDisplayText();
        }

        protected override void OnIsKeyboardFocusWithinChanged(DependencyPropertyChangedEventArgs e)
        {
            base.OnIsKeyboardFocusWithinChanged(e);
            this.EnsureEmptyValueDisplayText();
            // SelectAllOption is tested as a bit flag, and only on gaining focus with non-empty
            // text, so an empty box keeps its plain caret.
            if (((bool) e.NewValue) && (((this.SelectAllOption & SelectAllOption.OnFocused) == SelectAllOption.OnFocused) && !string.IsNullOrEmpty(this.Text)))
            {
                this.SelectAll();
                // When focus comes from a mouse press, the release would place the caret and drop
                // the selection. The handler reapplies the select-all on release, and the action
                // given to SchedualInvoke removes it after 0.7 seconds so a later click isn't
                // turned into a select-all.
                if (Mouse.LeftButton == MouseButtonState.Pressed)
                {
                    this.PreviewMouseLeftButtonUp += new MouseButtonEventHandler(this.HandleMouseUpForSelectAll);
                    this.Dispatcher.SchedualInvoke(TimeSpan.FromSeconds(0.7), new Action(() => this.PreviewMouseLeftButtonUp -= new MouseButtonEventHandler(this.HandleMouseUpForSelectAll)), new object[0]);
                }
            }
        }

        private void HandleMouseUpForSelectAll(object sender, MouseButtonEventArgs e)
        {
            // The handler unhooks itself so it only ever acts on the first release after focus.
            this.PreviewMouseLeftButtonUp -= new MouseButtonEventHandler(this.HandleMouseUpForSelectAll);
            // Deferred so SelectAll runs after the TextBox's own mouse-up handling, which would
            // otherwise replace the selection.
            this.Dispatcher.BeginInvoke(new Action(this.SelectAll), new object[0]);
        }

        protected override void OnPreviewTextInput(TextCompositionEventArgs e)
        {
            base.OnPreviewTextInput(e);
            if (e.Handled)
            {
                return;
            }
            // Enter in a single-line box is not text to validate, so it never reaches the handler.
            if ((e.Text == "\r") && !this.AcceptsReturn)
            {
                return;
            }
            PreviewTextChangeHandler previewTextChangeHandler = this.PreviewTextChangeHandler;
            if (previewTextChangeHandler != null)
            {
                // The handler gets the inserted text together with the current text, caret and
                // selection length, so it can work out the resulting text; a handled result stops
                // the insertion.
                PreviewTextChangeResponse response = previewTextChangeHandler.PreviewTextInput(e.Text, this.Text, this.CaretIndex, this.SelectionLength);
                e.Handled = this.ProcessPreviewTextChangeResponse(response, previewTextChangeHandler);
            }
        }

        protected override void OnPreviewKeyDown(KeyEventArgs e)
        {
            base.OnPreviewKeyDown(e);
            // Enter commits the Text binding only in a single-line box with UpdateOnEnter on. It
            // is marked handled only when a source update really happened, so otherwise the key
            // still reaches the handler.
            if ((e.Key == Key.Return) && (this.UpdateOnEnter && !this.AcceptsReturn))
            {
                e.Handled = this.UpdateTextBindingSource();
            }
            if (e.Handled)
            {
                return;
            }
            PreviewTextChangeHandler previewTextChangeHandler = this.PreviewTextChangeHandler;
            if (previewTextChangeHandler != null)
            {
                // PreviewKeyPress receives keys such as Back and Delete, which change the text
                // without raising text input.
                PreviewTextChangeResponse response = previewTextChangeHandler.PreviewKeyPress(e.Key, this.Text, this.CaretIndex, this.SelectionLength);
                e.Handled = this.ProcessPreviewTextChangeResponse(response, previewTextChangeHandler);
            }
        }

        public void ShowMessage(object message, double durationInSeconds = 0)
        {
            // A duration of zero or less keeps whatever Duration the adorner already has.
            if (durationInSeconds > 0.0)
            {
                this.MessageAdorner.Duration = TimeSpan.FromSeconds(durationInSeconds);
            }
            this.MessageAdorner.Show(message);
        }

        protected virtual void OnLoaded()
        {
            PreviewTextChangeResponse response;
            PreviewTextChangeHandler previewTextChangeHandler = this.PreviewTextChangeHandler;
            // Text_CoerceValueCallback skips every value set before load, so the initial Text is
            // checked here once; a null response leaves it untouched.
            if ((previewTextChangeHandler != null) && ((response = previewTextChangeHandler.PreviewTextSet(this.Text)) != null))
            {
                this.ProcessPreviewTextChangeResponse(response, previewTextChangeHandler);
            }
            if ((this.SelectAllOption & SelectAllOption.OnLoaded) == SelectAllOption.OnLoaded)
            {
                // Deferred so the selection is applied after the loading pass has finished.
                this.Dispatcher.BeginInvoke(new Action(this.SelectAll), new object[0]);
            }
            if (this.AttemptFocusOnLoad)
            {
                this.Focus();
            }
        }

        private bool UpdateTextBindingSource()
        {
            BindingExpression bindingExpression = this.GetBindingExpression(TextBox.TextProperty);
            // Only TwoWay and OneWayToSource bindings write back; any other mode, or no binding at
            // all, returns false and leaves the Enter key unhandled.
            if ((bindingExpression == null) || ((bindingExpression.ParentBinding.Mode != BindingMode.TwoWay) && (bindingExpression.ParentBinding.Mode != BindingMode.OneWayToSource)))
            {
                return false;
            }
            bindingExpression.UpdateSource();
            return true;
        }

        private static object Text_CoerceValueCallback(DependencyObject d, object v)
        {
            PreviewTextChangeHandler handler = (PreviewTextChangeHandler) d.GetValue(PreviewTextChangeHandlerProperty);
            // While a response is active, the incoming value is the control's own coerced text and
            // must pass unchanged, or coercion would run on its own output.
            if ((handler == null) || (handler.ActiveResponse != null))
            {
                return v;
            }
            AdvTextBox textBox = (AdvTextBox) d;
            if (!textBox.IsLoaded)
            {
                return v;
            }
            PreviewTextChangeResponse response = handler.PreviewTextSet((string) v);
            if ((response != null) && (response.Action == PreviewTextChangeAction.Reject))
            {
                // A rejected set is coerced to null.
                return null;
            }
            if ((response == null) || (response.Action == PreviewTextChangeAction.Accept))
            {
                return v;
            }
            // Caret and selection are applied on a later dispatcher pass because the coerced text
            // is not yet in the box during coercion, so a caret index measured against the new
            // text could be clamped to the old one.
            d.Dispatcher.BeginInvoke(new Action<AdvTextBox, CoerceTextInfo>(AdvTextBox.EnsureCoercedProperties), new object[] { textBox, response.CoerceTextInfo });
            return response.CoerceTextInfo.Text;
        }

        private static void EnsureCoercedProperties(AdvTextBox textBox, CoerceTextInfo info)
        {
            // A null CaretIndex or SelectionLength leaves that part as it is; the caret also
            // becomes SelectionStart, and the length is set afterwards so the selection extends
            // from the new caret.
            if (info.CaretIndex != null)
            {
                textBox.CaretIndex = textBox.SelectionStart = info.CaretIndex.Value;
            }
            if (info.SelectionLength != null)
            {
                textBox.SelectionLength = info.SelectionLength.Value;
            }
        }

        private void DataObject_Pasting(object sender, DataObjectPastingEventArgs e)
        {
            PreviewTextChangeHandler previewTextChangeHandler = this.PreviewTextChangeHandler;
            // Only string data is checked, and an empty paste passes through as is.
            if ((previewTextChangeHandler == null) || !e.SourceDataObject.GetDataPresent(System.Windows.DataFormats.StringFormat, true))
            {
                return;
            }
            string data = (string) e.SourceDataObject.GetData(System.Windows.DataFormats.StringFormat, true);
            if (!string.IsNullOrEmpty(data))
            {
                PreviewTextChangeResponse response = previewTextChangeHandler.PreviewTextInput(data, this.Text, this.CaretIndex, this.SelectionLength);
                e.Handled = this.ProcessPreviewTextChangeResponse(response, previewTextChangeHandler);
                if (e.Handled)
                {
                    // Cancelling the command stops the paste; for a coerce response the handler's
                    // text has already been written to Text.
                    e.CancelCommand();
                }
            }
        }

        private bool ProcessPreviewTextChangeResponse(PreviewTextChangeResponse response, PreviewTextChangeHandler handler)
        {
            // A null response means the handler has no opinion, so the input proceeds.
            if (response == null)
            {
                return false;
            }
            // ActiveResponse is cleared at Normal priority after the current work finishes, so it
            // covers the Text writes below and any coercion they cause.
            this.PreviewTextChangeHandler.ActiveResponse = response;
            this.Dispatcher.BeginInvoke(new Action(() => this.PreviewTextChangeHandler.ActiveResponse = null), DispatcherPriority.Normal, new object[0]);
            bool handled = false;
            object message = response.Message;
            switch (response.Action)
            {
                case PreviewTextChangeAction.Accept:
                    break;

                case PreviewTextChangeAction.Reject:
                    if (message == null)
                    {
                        // Without a message of its own, a rejection falls back to the handler's
                        // RejectionMessage.
                        message = handler.RejectionMessage;
                    }
                    // Reject and Coerce both return true, so callers cancel the original input;
                    // Accept and unknown actions return false.
                    handled = true;
                    break;

                case PreviewTextChangeAction.Coerce:
                    handled = true;
                    // Because ActiveResponse is set, this write passes Text_CoerceValueCallback
                    // unchanged.
                    this.Text = response.CoerceTextInfo.Text;
                    if (response.CoerceTextInfo.CaretIndex != null)
                    {
                        this.SelectionStart = this.CaretIndex = response.CoerceTextInfo.CaretIndex.Value;
                    }
                    if (response.CoerceTextInfo.SelectionLength != null)
                    {
                        this.SelectionLength = response.CoerceTextInfo.SelectionLength.Value;
                    }
                    break;

                default:
                    break;
            }
            // A message is shown only when the response asks for it, with the adorner's current
            // duration.
            if ((message != null) && response.ShowMessage)
            {
                this.ShowMessage(message, 0.0);
            }
            return handled;
        }

        private void EnsureEmptyValueDisplayText()
        {
            System.Windows.Controls.TextBlock placeholder;
            // Nothing happens unless EmptyValueDisplayText has a value.
            if (!DependencyExtensions.IsUnsetValue(EmptyValueDisplayTextProperty, this, true))
            {
                bool showPlaceholder = string.IsNullOrEmpty(this.Text) && !this.IsKeyboardFocusWithin;
                // A TextBlock already named EmptyValueDisplayTextBlock, from the template or from
                // an earlier pass, only has its visibility switched.
                placeholder = this.GetFirstDescendent<System.Windows.Controls.TextBlock>(t => t.Name == "EmptyValueDisplayTextBlock");
                if (placeholder != null)
                {
                    placeholder.Visibility = showPlaceholder ? Visibility.Visible : Visibility.Collapsed;
                }
                else if (showPlaceholder)
                {
                    // Otherwise one is created only when it is needed, inside the first Grid found
                    // in the visual tree; with no Grid nothing is shown.
                    System.Windows.Controls.Grid grid = this.GetFirstDescendent<System.Windows.Controls.Grid>(null);
                    if (grid == null)
                    {
                        return;
                    }
                    placeholder = new System.Windows.Controls.TextBlock
                    {
                        Name = "EmptyValueDisplayTextBlock",
                        VerticalAlignment = VerticalAlignment.Center,
                        Opacity = 0.5,
                        IsHitTestVisible = false
                    };
                    // The margin follows Padding through the converter below, and the text follows
                    // EmptyValueDisplayText, so later changes to either update the placeholder.
                    placeholder.Bind(FrameworkElement.MarginProperty, this, PaddingProperty, BindingMode.OneWay, PaddingToEmptyValueTextBlockMarginConverter.Default, null, UpdateSourceTrigger.Default, false, false, false, null);
                    placeholder.Bind(System.Windows.Controls.TextBlock.TextProperty, this, EmptyValueDisplayTextProperty, BindingMode.OneWay, null, null, UpdateSourceTrigger.Default, false, false, false, null);
                    grid.Children.Add(placeholder);
                }
            }
        }

        private void ApplyTemplateForPassword()
        {
            // Without a PasswordBox part the password modes have no effect on this template.
            PasswordBox passwordBox = base.GetTemplateChild("PasswordBox") as PasswordBox;
            if (passwordBox != null)
            {
                // The option is read when the password changes, so a later change between password
                // modes is followed.
                passwordBox.PasswordChanged += (s, e) => this.SetTextFromPassword((PasswordBox) s, this.PasswordOption);
                SecureString securePassword;
                // The PasswordBox is seeded from Text, except in the bindable mode when a
                // SecureString is already stored; its contents are then used.
                if ((this.PasswordOption != PasswordOption.SecurePasswordBindable) || ((securePassword = (SecureString) base.GetValue(SecurePasswordProperty)) == null))
                {
                    passwordBox.Password = this.Text;
                }
                else
                {
                    passwordBox.Password = SecureStringToManagedString(securePassword);
                }
                Button button = base.GetTemplateChild("PasswordPeekButton") as Button;
                if (button != null)
                {
                    button.Click += (a, b) =>
                    {
                        // Clicking the peek button turns ShowPassword on.
                        if (!this.ShowPassword)
                        {
                            this.ShowPassword = true;
                        }
                    };
                    button.LostMouseCapture += (a, b) =>
                    {
                        // Releasing the button turns ShowPassword off only when its value is a
                        // current value, as the click and the property setter leave it, so a value
                        // coming from SetValue, a style or a binding is left alone.
                        if (DependencyPropertyHelper.GetValueSource(this, ShowPasswordProperty).IsCurrent)
                        {
                            this.ShowPassword = false;
                        }
                    };
                }
            }
        }

        private void UpdateSecurePassword(PasswordBox passwordBox)
        {
            // The SecureString is cleared and refilled in place, so anything holding it sees the
            // new contents; the characters are read through the managed Password string.
            SecureString securePassword = this.SecurePassword;
            securePassword.Clear();
            foreach (char ch in passwordBox.Password.ToCharArray())
            {
                securePassword.AppendChar(ch);
            }
        }

        private void HandlePasswordOptionChanged(PasswordOption oldOption, PasswordOption newOption)
        {
            // Switching to PlainText copies the real password into Text (once loaded) and clears
            // the local Template, bringing back the style's template.
            if (newOption == PasswordOption.PlainText)
            {
                if (this.IsLoaded)
                {
                    this.SetTextFromPassword(base.GetTemplateChild("PasswordBox") as PasswordBox, newOption);
                }
                this.ClearValue(System.Windows.Controls.Control.TemplateProperty);
            }
            else if (oldOption == PasswordOption.PlainText)
            {
                // Coming from PlainText only swaps the template; OnApplyTemplate then wires and
                // seeds the PasswordBox. FindResource throws if the key cannot be found.
                this.Template = (System.Windows.Controls.ControlTemplate) this.FindResource(PasswordBoxTemplateKey);
            }
            else
            {
                // Between two password modes only Text is rebuilt under the new mode.
                this.SetTextFromPassword(base.GetTemplateChild("PasswordBox") as PasswordBox, newOption);
            }
        }

        private void SetTextFromPassword(PasswordBox passwordBox, PasswordOption passwordOption)
        {
            if (passwordBox != null)
            {
                // HidePassword and PlainText copy the real password into Text; every other mode
                // masks it.
                if ((passwordOption != PasswordOption.HidePassword) && (passwordOption != PasswordOption.PlainText))
                {
                    if (this.PasswordOption == PasswordOption.SecurePasswordBindable)
                    {
                        this.UpdateSecurePassword(passwordBox);
                    }
                    // The mask is PasswordChar repeated once per password character, for example
                    // "abc" with '*' gives "***".
                    base.SetCurrentValue(TextProperty, new string(Enumerable.Repeat<char>(this.PasswordChar, passwordBox.SecurePassword.Length).ToArray<char>()));
                }
                else
                {
                    base.SetCurrentValue(TextProperty, passwordBox.Password);
                }
            }
        }

        private void HandlePreviewTextChangeHandlerChanged(PreviewTextChangeHandler oldHandler, PreviewTextChangeHandler newHandler)
        {
            // A frozen handler cannot change, so it is neither subscribed nor unsubscribed.
            if ((oldHandler != null) && !oldHandler.IsFrozen)
            {
                oldHandler.Changed -= new EventHandler(this.PreviewTextChangeHandler_Changed);
            }
            if ((newHandler != null) && !newHandler.IsFrozen)
            {
                newHandler.Changed += new EventHandler(this.PreviewTextChangeHandler_Changed);
            }
        }

        private void PreviewTextChangeHandler_Changed(object sender, EventArgs e)
        {
            if (this.IsLoaded)
            {
                PreviewTextChangeHandler handler = (PreviewTextChangeHandler) sender;
                // When the handler's rules change, the current text, caret and selection are
                // checked again.
                PreviewTextChangeResponse response = handler.Refresh(this.Text, this.CaretIndex, this.SelectionLength);
                bool handled = this.ProcessPreviewTextChangeResponse(response, handler);
                if (handled && (response.Action == PreviewTextChangeAction.Reject))
                {
                    // A rejected text is cleared; ActiveResponse is still set, so the empty string
                    // is not coerced again.
                    this.Text = string.Empty;
                }
            }
        }

        private void HandleShowPasswordChanged(bool showPassword)
        {
            TextBox showPasswordTextBox = base.GetTemplateChild("ShowPasswordTextBox") as TextBox;
            if (showPasswordTextBox != null)
            {
                PasswordBox passwordBox = base.GetTemplateChild("PasswordBox") as PasswordBox;
                if (passwordBox != null)
                {
                    if (showPassword)
                    {
                        // Showing copies the password into the visible box, puts the caret at its
                        // end and subscribes so edits there flow back into the PasswordBox.
                        string password = passwordBox.Password;
                        showPasswordTextBox.Text = password;
                        if (!string.IsNullOrEmpty(password))
                        {
                            showPasswordTextBox.CaretIndex = password.Length;
                        }
                        showPasswordTextBox.TextChanged += new TextChangedEventHandler(this.ShowPasswordTextBox_TextChanged);
                        if (showPasswordTextBox.Focusable)
                        {
                            // Focus moves on a later dispatcher pass, once the visible box can
                            // take it.
                            this.Dispatcher.BeginInvoke(new Func<bool>(showPasswordTextBox.Focus), new object[0]);
                        }
                    }
                    else
                    {
                        // The handler is removed before the text is cleared; otherwise clearing
                        // would raise TextChanged and empty the PasswordBox.
                        showPasswordTextBox.TextChanged -= new TextChangedEventHandler(this.ShowPasswordTextBox_TextChanged);
                        showPasswordTextBox.Text = null;
                        if (this.IsKeyboardFocusWithin)
                        {
                            // Focus returns to the PasswordBox only if the control held it while
                            // the password was shown.
                            this.Dispatcher.BeginInvoke(new Func<bool>(passwordBox.Focus), new object[0]);
                        }
                    }
                }
            }
        }

        [SecuritySafeCritical]
        private static string SecureStringToManagedString(SecureString secure)
        {
            // The BSTR copy is zeroed before it is freed; the result is an ordinary managed
            // string.
            IntPtr bstr = Marshal.SecureStringToBSTR(secure);
            string str = Marshal.PtrToStringBSTR(bstr);
            Marshal.ZeroFreeBSTR(bstr);
            return str;
        }

        private void ShowPasswordTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            TextBox showPasswordTextBox = (TextBox) sender;
            PasswordBox passwordBox = base.GetTemplateChild("PasswordBox") as PasswordBox;
            // Each edit in the visible box overwrites the PasswordBox, which stays the single
            // source for Text and SecurePassword.
            passwordBox.Password = showPasswordTextBox.Text;
        }

        private class PaddingToEmptyValueTextBlockMarginConverter : ValueConverterBase<PaddingToEmptyValueTextBlockMarginConverter>
        {
            public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
            {
                System.Windows.Thickness thickness = (System.Windows.Thickness) value;
                // Only the left side grows, by 2: a Padding of (4,2,4,2) becomes a margin of
                // (6,2,4,2), so the placeholder starts a little right of the text.
                return new Thickness(thickness.Left + 2.0, thickness.Top, thickness.Right, thickness.Bottom);
            }
        }
    }
}

namespace DevComponents.WPF.Controls
{
    /// <summary>
    /// A PreviewTextChangeHandler's answer to one change. Coerce needs CoerceTextInfo. Message is
    /// shown in the box's MessageAdorner when ShowMessage is set; a Reject with no Message shows
    /// the handler's RejectionMessage instead.
    /// </summary>
    public class PreviewTextChangeResponse
    {
        public PreviewTextChangeResponse(PreviewTextChangeAction action, object message = null, bool showMessage = true)
        {
            this.Action = action;
            this.Message = message;
            this.ShowMessage = showMessage;
        }

        public PreviewTextChangeAction Action { get; set; }
        public CoerceTextInfo CoerceTextInfo { get; set; }
        public object Message { get; set; }
        public bool ShowMessage { get; set; }
    }
}

namespace DevComponents.WPF.Controls
{
    /// <summary>
    /// What AdvTextBox does with a change that its PreviewTextChangeHandler has checked.
    /// </summary>
    public enum PreviewTextChangeAction
    {
        Accept,
        Reject,
        Coerce
    }
}

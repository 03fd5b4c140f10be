namespace DevComponents.WPF.Controls
{
    /// <summary>
    /// The text that replaces a coerced change, with the caret and selection to set after it; a
    /// null CaretIndex or SelectionLength leaves that one as setting the text made it.
    /// </summary>
    public class CoerceTextInfo
    {
        public CoerceTextInfo(string text, int? caretIndex = null, int? selectionLength = null)
        {
            this.Text = text;
            this.CaretIndex = caretIndex;
            this.SelectionLength = selectionLength;
        }

        public int? CaretIndex { get; set; }
        public int? SelectionLength { get; set; }
        public string Text { get; set; }
    }
}

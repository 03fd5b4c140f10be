namespace DevComponents.WPF.Controls
{
    using System;

    /// <summary>
    /// When AdvTextBox selects all of its text: when it gets keyboard focus, once it has loaded,
    /// or both.
    /// </summary>
    [Flags]
    public enum SelectAllOption
    {
        None = 0,
        OnFocused = 1,
        OnLoaded = 2
    }
}

namespace DevComponents.WPF.Controls
{
    /// <summary>
    /// How AdvTextBox holds its text. PlainText is an ordinary text box; HidePassword shows a
    /// PasswordBox and keeps the password in Text; SecurePassword keeps only a mask in Text and
    /// the password in SecurePassword; SecurePasswordBindable does the same with a SecurePassword
    /// that can be bound.
    /// </summary>
    public enum PasswordOption
    {
        PlainText,
        HidePassword,
        SecurePassword,
        SecurePasswordBindable
    }
}

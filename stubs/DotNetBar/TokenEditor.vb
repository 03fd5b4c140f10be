' Stand-in for the tag entry (TokenEditor) of the WinForms control library under
' DevComponents.DotNetBar (not served by any registry), built on WinForms' own controls: a TextBox
' where text followed by one of Separators (or by Enter, with EnterKeyValidatesToken) becomes a
' selected token, shown as a chip left of the text with an "x" to remove it when
' RemoveTokenButtonVisible; a drop-down button lists the Tokens not yet selected. Values are matched
' case-insensitively. Only the members the forms use.
Imports System.Collections.ObjectModel

Namespace DevComponents.DotNetBar.Controls

    ''' <summary>
    ''' Every change to SelectedTokens, whether from typing, a menu pick, a chip's remove click or
    ''' outside code, raises CollectionChanged, which disposes and recreates all the chip labels and
    ''' reruns OnLayout to place the chips, text entry and watermark from left to right. Separator
    ''' splitting, Enter and the drop-down menu all pass text through Commit, which trims it, skips
    ''' empty text and values already selected, and reuses a matching entry from Tokens when there
    ''' is one.
    ''' </summary>
    Public Class EditToken
        Public Sub New(value As String)
            Me.Value = value
        End Sub

        Public Property Value As String
    End Class

    Public Class ValidateTokenEventArgs
        Inherits EventArgs

        Public Property IsNewToken As Boolean
        Public Property Token As EditToken
    End Class

    Public Class TokenEditor
        Inherits Control

        Private Const RemoveWidth As Integer = 14
        Private WithEvents entry As New TextBox With {.BorderStyle = BorderStyle.None}
        Private WithEvents dropButton As New Button With {.TabStop = False, .FlatStyle = FlatStyle.Flat}
        Private ReadOnly watermark As New Label With {.ForeColor = SystemColors.GrayText, .UseMnemonic = False,
            .TextAlign = ContentAlignment.MiddleLeft}
        Private WithEvents menu As New ContextMenuStrip
        Private ReadOnly chips As New List(Of Label)
        Private dropDownVisible As Boolean
        Private removeVisible As Boolean
        Private watermarkMode As eWatermarkBehavior
        Private splitting As Boolean

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public ReadOnly Property Separators As New List(Of String)
        Public ReadOnly Property Tokens As New List(Of EditToken)
        Public ReadOnly Property SelectedTokens As New ObservableCollection(Of EditToken)
        Public Property EnterKeyValidatesToken As Boolean

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw, True)
            BackColor = SystemColors.Window
            ' The watermark goes first so that it lies over the text entry.
            Controls.AddRange(New Control() {watermark, entry, dropButton})
            AddHandler SelectedTokens.CollectionChanged, Sub() RebuildChips()
            AddHandler entry.GotFocus, Sub() PerformLayout()
            AddHandler entry.LostFocus, Sub() PerformLayout()
            AddHandler watermark.MouseDown, Sub() entry.Focus()
        End Sub

        Public Property WatermarkText As String
            Get
                Return watermark.Text
            End Get
            Set(value As String)
                watermark.Text = value
                PerformLayout()
            End Set
        End Property

        Public Property WatermarkBehavior As eWatermarkBehavior
            Get
                Return watermarkMode
            End Get
            Set(value As eWatermarkBehavior)
                watermarkMode = value
                PerformLayout()
            End Set
        End Property

        Public Property DropDownButtonVisible As Boolean
            Get
                Return dropDownVisible
            End Get
            Set(value As Boolean)
                dropDownVisible = value
                PerformLayout()
            End Set
        End Property

        Public Property RemoveTokenButtonVisible As Boolean
            Get
                Return removeVisible
            End Get
            Set(value As Boolean)
                removeVisible = value
                PerformLayout()
            End Set
        End Property

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(200, 23)
            End Get
        End Property

        ''' <summary>Selects the token for this text: the one in Tokens with its value, else a new one.</summary>
        Private Sub Commit(text As String)
            Dim value = text.Trim()
            If value = "" OrElse Find(SelectedTokens, value) IsNot Nothing Then Return
            SelectedTokens.Add(If(Find(Tokens, value), New EditToken(value)))
        End Sub

        Private Shared Function Find(list As IEnumerable(Of EditToken), value As String) As EditToken
            Return list.FirstOrDefault(Function(t) String.Equals(t.Value, value, StringComparison.OrdinalIgnoreCase))
        End Function

        Private Sub RebuildChips()
            For Each chip In chips
                chip.Dispose()
            Next
            chips.Clear()
            For Each token In SelectedTokens
                Dim chip As New Label With {.Text = token.Value, .Tag = token, .UseMnemonic = False,
                    .TextAlign = ContentAlignment.MiddleLeft, .BackColor = Color.FromArgb(222, 232, 246)}
                AddHandler chip.Paint, AddressOf Chip_Paint
                AddHandler chip.MouseClick, AddressOf Chip_MouseClick
                chips.Add(chip)
                Controls.Add(chip)
            Next
            PerformLayout()
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim h = ClientSize.Height, x = 3, right = ClientSize.Width - 2
            dropButton.Visible = dropDownVisible
            If dropDownVisible Then
                dropButton.SetBounds(right - 17, 2, 17, h - 4)
                right -= 19
            End If
            Dim pad As New Padding(1, 0, If(removeVisible, RemoveWidth, 1), 0)
            Dim widths = chips.Select(Function(c) TextRenderer.MeasureText(c.Text, Font, Size.Empty,
                TextFormatFlags.NoPrefix).Width + pad.Horizontal + 3).ToList()
            ' The first chips are hidden when the chips would leave less than 60 px for typing.
            Dim first = 0
            While first < chips.Count AndAlso x + widths.Skip(first).Sum() > right - 60
                first += 1
            End While
            For i = 0 To chips.Count - 1
                chips(i).Visible = i >= first
                If i < first Then Continue For
                chips(i).Padding = pad
                chips(i).SetBounds(x, 3, widths(i) - 3, h - 6)
                x += widths(i)
            Next
            entry.SetBounds(x, (h - entry.Height) \ 2, Math.Max(right - x, 1), entry.Height)
            watermark.SetBounds(x + 3, 2, Math.Max(right - x - 3, 0), h - 4)
            watermark.Visible = watermark.Text <> "" AndAlso SelectedTokens.Count = 0 AndAlso entry.Text = "" AndAlso
                Not (watermarkMode = eWatermarkBehavior.HideNonFocused AndAlso entry.Focused)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
        End Sub

        Protected Overrides Sub OnBackColorChanged(e As EventArgs)
            MyBase.OnBackColorChanged(e)
            entry.BackColor = BackColor
            watermark.BackColor = BackColor
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            entry.Focus()
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            entry.Focus()
        End Sub

        ''' <summary>Each piece of the text before a separator becomes a token; the rest stays typed.</summary>
        Private Sub entry_TextChanged(sender As Object, e As EventArgs) Handles entry.TextChanged
            Dim seps = Separators.Where(Function(s) s <> "").ToArray()
            If Not splitting AndAlso seps.Length > 0 Then
                Dim parts = entry.Text.Split(seps, StringSplitOptions.None)
                If parts.Length > 1 Then
                    splitting = True
                    entry.Text = parts(parts.Length - 1)
                    entry.SelectionStart = entry.TextLength
                    splitting = False
                    For i = 0 To parts.Length - 2
                        Commit(parts(i))
                    Next
                End If
            End If
            PerformLayout()
        End Sub

        Private Sub entry_KeyDown(sender As Object, e As KeyEventArgs) Handles entry.KeyDown
            If e.KeyCode = Keys.Enter AndAlso EnterKeyValidatesToken Then
                Commit(entry.Text)
                entry.Clear()
                e.SuppressKeyPress = True
            End If
        End Sub

        Private Sub Chip_Paint(sender As Object, e As PaintEventArgs)
            If Not removeVisible Then Return
            Dim chip As Label = sender
            Dim cx = chip.Width - RemoveWidth \ 2 - 1, cy = chip.Height \ 2
            e.Graphics.DrawLine(Pens.DimGray, cx - 3, cy - 3, cx + 3, cy + 3)
            e.Graphics.DrawLine(Pens.DimGray, cx - 3, cy + 3, cx + 3, cy - 3)
        End Sub

        Private Sub Chip_MouseClick(sender As Object, e As MouseEventArgs)
            Dim chip As Label = sender
            If removeVisible AndAlso e.X >= chip.Width - RemoveWidth Then SelectedTokens.Remove(chip.Tag)
            entry.Focus()
        End Sub

        Private Sub dropButton_Paint(sender As Object, e As PaintEventArgs) Handles dropButton.Paint
            Dim cx = dropButton.Width \ 2, cy = dropButton.Height \ 2
            e.Graphics.FillPolygon(Brushes.Black, {New Point(cx - 4, cy - 2), New Point(cx + 4, cy - 2), New Point(cx, cy + 2)})
        End Sub

        Private Sub dropButton_Click(sender As Object, e As EventArgs) Handles dropButton.Click
            menu.Items.Clear()
            For Each token In Tokens.Where(Function(t) Find(SelectedTokens, t.Value) Is Nothing)
                menu.Items.Add(token.Value)
            Next
            If menu.Items.Count > 0 Then menu.Show(Me, 0, Height)
        End Sub

        Private Sub menu_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles menu.ItemClicked
            Commit(e.ClickedItem.Text)
            entry.Focus()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then menu.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace

' Stand-in for the Metro form, shell, tab panel and status bar of the WinForms control library
' under DevComponents.DotNetBar.Metro, built on WinForms' own controls.
Namespace DevComponents.DotNetBar.Metro

    Public Class MetroAppForm
        Inherits Form
    End Class

    Public Class MetroTabPanel
        Inherits Panel
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public ReadOnly Property Style As New ElementStyle
        Public ReadOnly Property StyleMouseDown As New ElementStyle
        Public ReadOnly Property StyleMouseOver As New ElementStyle
    End Class

    Public Class MetroAppButton
        Inherits BaseItem
        Public Property AutoExpandOnClick As Boolean
        Public Property CanCustomize As Boolean
        Public Property ImageFixedSize As Size
        Public Property ImagePaddingHorizontal As Integer
        Public Property ImagePaddingVertical As Integer
        Public Property ShowSubItems As Boolean
    End Class

    Public Class MetroTabItem
        Inherits BaseItem
        Public Property Checked As Boolean
        Public Property Panel As MetroTabPanel
    End Class

    Public Class ShellSystemText
        Public Property MaximizeRibbonText As String
        Public Property MinimizeRibbonText As String
        Public Property QatAddItemText As String
        Public Property QatCustomizeMenuLabel As String
        Public Property QatCustomizeText As String
        Public Property QatDialogAddButton As String
        Public Property QatDialogCancelButton As String
        Public Property QatDialogCaption As String
        Public Property QatDialogCategoriesLabel As String
        Public Property QatDialogOkButton As String
        Public Property QatDialogPlacementCheckbox As String
        Public Property QatDialogRemoveButton As String
        Public Property QatPlaceAboveRibbonText As String
        Public Property QatPlaceBelowRibbonText As String
        Public Property QatRemoveItemText As String
    End Class

    ''' <summary>
    ''' Shows its items in a strip along the top: the app button opens its SubItems as a menu, each
    ''' tab shows its name above its panel, and a help button raises HelpButtonClick.
    ''' </summary>
    Public Class MetroShell
        Inherits ContainerControl
        Private ReadOnly strip As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}

        Public Event HelpButtonClick As EventHandler

        Public ReadOnly Property Items As New SubItemsCollection(Me)
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public ReadOnly Property SystemText As New ShellSystemText
        Public Property CaptionVisible As Boolean
        Public Property HelpButtonText As String
        Public Property KeyTipsFont As Font
        Public Property SettingsButtonVisible As Boolean
        Public Property TabStripFont As Font

        ''' <summary>
        ''' Builds the strip once, when the control is created, so items added or renamed afterwards
        ''' never appear on it, whereas the library's MetroShell keeps its strip in step with Items.
        ''' </summary>
        Protected Overrides Sub OnCreateControl()
            If TabStripFont IsNot Nothing Then strip.Font = TabStripFont
            For Each item In Items
                Dim menu = TryCast(item, MetroAppButton)
                Dim tab = TryCast(item, MetroTabItem)
                If menu IsNot Nothing Then
                    Dim button As New ToolStripDropDownButton(menu.Text) With {.ShowDropDownArrow = False}
                    For Each subItem In menu.SubItems
                        button.DropDownItems.Add(subItem.Text, Nothing, Sub() subItem.PerformClick())
                    Next
                    strip.Items.Add(button)
                ElseIf tab IsNot Nothing Then
                    ' The tab button gets no click handler and the tab's Panel is never shown or
                    ' hidden, so clicking a tab switches nothing, unlike the library, where
                    ' selecting a tab brings its panel forward.
                    strip.Items.Add(New ToolStripButton(tab.Text) With {.Checked = tab.Checked})
                End If
            Next
            strip.Items.Add(New ToolStripButton("?", Nothing, Sub() RaiseEvent HelpButtonClick(Me, EventArgs.Empty)) With {.Alignment = ToolStripItemAlignment.Right})
            Controls.Add(strip)
            MyBase.OnCreateControl()
        End Sub
    End Class

    ''' <summary>
    ''' Shows each visible item from the left: a label's text, and a moving bar for a progress item.
    ''' </summary>
    Public Class MetroStatusBar
        Inherits Control
        Private ReadOnly marquee As New Timer With {.Interval = 60, .Enabled = True}
        Private marqueeOffset As Integer

        Public ReadOnly Property Items As New SubItemsCollection(Me)
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property ContainerControlProcessDialogKey As Boolean
        Public Property DragDropSupport As Boolean
        Public Property LicenseKey As String

        Public Sub New()
            DoubleBuffered = True
            AddHandler marquee.Tick, Sub()
                                         marqueeOffset = (marqueeOffset + 6) Mod 120
                                         If Items.Any(Function(i) TypeOf i Is ProgressBarItem AndAlso i.Visible) Then Invalidate()
                                     End Sub
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim x = 4
            For Each item In Items.Where(Function(i) i.Visible)
                If TypeOf item Is ProgressBarItem Then
                    Dim bar As New Rectangle(x, 4, 120, Height - 8)
                    e.Graphics.DrawRectangle(Pens.Gray, bar)
                    e.Graphics.SetClip(bar)
                    e.Graphics.FillRectangle(Brushes.SteelBlue, x + marqueeOffset - 30, 5, 40, Height - 9)
                    e.Graphics.ResetClip()
                    x += 128
                Else
                    TextRenderer.DrawText(e.Graphics, item.Text, Font, New Point(x, (Height - Font.Height) \ 2), ForeColor)
                    x += TextRenderer.MeasureText(item.Text, Font).Width + 8
                End If
            Next
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then marquee.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Metro.ColorTables

    Public Class MetroColorGeneratorParameters
        Public Property CanvasColor As Color
        Public Property BaseColor As Color

        Public Sub New(canvasColor As Color, baseColor As Color)
            Me.CanvasColor = canvasColor
            Me.BaseColor = baseColor
        End Sub
    End Class

End Namespace

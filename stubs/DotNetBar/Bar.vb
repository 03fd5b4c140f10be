' Stand-in for the WinForms control library under DevComponents.DotNetBar (not served by any
' registry): the items, labels, buttons and style holders that the forms use, on WinForms' own
' controls. Style objects and enums only hold what is set.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace DevComponents.DotNetBar

    Public Enum eCornerType
        Square
    End Enum

    Public Enum eDotNetBarStyle
        Metro
        Office2016
    End Enum

    Public Enum eStyle
        Metro
        Office2016
    End Enum

    Public Enum eBorderSide
        Bottom
    End Enum

    Public Enum eBorderType
        SingleLine
        Raised
    End Enum

    Public Enum eMenuVisibility
        VisibleAlways
    End Enum

    Public Enum eProgressItemType
        Marquee
    End Enum

    Public Enum eButtonColor
        BlueWithBackground
        Flat
    End Enum

    Public Enum eWatermarkBehavior
        HideNonFocused
        HideNonEmpty
    End Enum

    Public Class ElementStyle
        Public Property [Class] As String
        Public Property CornerType As eCornerType
    End Class

    ''' <summary>
    ''' An item shown by the control that holds it (ContainerControl): changing it repaints that control.
    ''' </summary>
    Public Class BaseItem
        Private itemText As String = ""
        Private itemVisible As Boolean = True

        Public Event Click As EventHandler

        Public Property Name As String
        ''' <summary>
        ''' Built with no owner control, so sub-items added to an item get no ContainerControl, and
        ''' changing their Text or Visible repaints nothing.
        ''' </summary>
        Public ReadOnly Property SubItems As New SubItemsCollection(Nothing)
        Public Property ContainerControl As Control

        Public Property Text As String
            Get
                Return itemText
            End Get
            Set(value As String)
                itemText = value
                ContainerControl?.Invalidate()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return itemVisible
            End Get
            Set(value As Boolean)
                itemVisible = value
                ContainerControl?.Invalidate()
            End Set
        End Property

        Public Sub Refresh()
            ContainerControl?.Refresh()
        End Sub

        Public Sub PerformClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class SubItemsCollection
        Inherits Collection(Of BaseItem)
        Private ReadOnly owner As Control

        Public Sub New(owner As Control)
            Me.owner = owner
        End Sub

        Public Sub AddRange(items As BaseItem())
            For Each newItem In items
                Add(newItem)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, newItem As BaseItem)
            If owner IsNot Nothing Then newItem.ContainerControl = owner
            MyBase.InsertItem(index, newItem)
            owner?.Invalidate()
        End Sub
    End Class

    Public Class LabelItem
        Inherits BaseItem
        Public Property BackColor As Color
        Public Property ForeColor As Color
        Public Property BorderSide As eBorderSide
        Public Property BorderType As eBorderType
        Public Property PaddingBottom As Integer
        Public Property PaddingLeft As Integer
        Public Property PaddingTop As Integer
        Public Property SingleLineColor As Color
    End Class

    Public Class ProgressBarItem
        Inherits BaseItem
        Public ReadOnly Property BackStyle As New ElementStyle
        Public Property ChunkGradientAngle As Single
        Public Property MenuVisibility As eMenuVisibility
        Public Property ProgressType As eProgressItemType
        Public Property RecentlyUsed As Boolean
    End Class

    ''' <summary>
    ''' Only stores ManagerStyle and MetroColorParameters; the library's StyleManager restyles the
    ''' application's controls by them, but here no control changes its look.
    ''' </summary>
    Public Class StyleManager
        Inherits Component
        Public Property ManagerStyle As eStyle
        Public Property MetroColorParameters As Metro.ColorTables.MetroColorGeneratorParameters

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub
    End Class

    Public Class LabelX
        Inherits Label
        Public ReadOnly Property BackgroundStyle As New ElementStyle
    End Class

    ''' <summary>
    ''' Drawn as a plain WinForms button: ColorTable and Style are stored but change nothing on
    ''' screen, unlike the library's ButtonX, which paints by them.
    ''' </summary>
    Public Class ButtonX
        Inherits Button
        Public Property ColorTable As eButtonColor
        Public Property Style As eDotNetBarStyle
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Controls

    Public Class TextBoxX
        Inherits TextBox
        Public ReadOnly Property Border As New ElementStyle
        Public Property DisabledBackColor As Color
        Public Property PreventEnterBeep As Boolean
    End Class

End Namespace

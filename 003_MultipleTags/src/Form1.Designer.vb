<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Background1 As DevComponents.DotNetBar.SuperGrid.Style.Background = New DevComponents.DotNetBar.SuperGrid.Style.Background()
        Dim BackColorBlend1 As DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend = New DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend()
        Dim Background2 As DevComponents.DotNetBar.SuperGrid.Style.Background = New DevComponents.DotNetBar.SuperGrid.Style.Background()
        Dim BackColorBlend2 As DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend = New DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend()
        Dim Background3 As DevComponents.DotNetBar.SuperGrid.Style.Background = New DevComponents.DotNetBar.SuperGrid.Style.Background()
        Dim BackColorBlend3 As DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend = New DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend()
        Dim Background4 As DevComponents.DotNetBar.SuperGrid.Style.Background = New DevComponents.DotNetBar.SuperGrid.Style.Background()
        Dim BackColorBlend4 As DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend = New DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend()
        Dim Background5 As DevComponents.DotNetBar.SuperGrid.Style.Background = New DevComponents.DotNetBar.SuperGrid.Style.Background()
        Dim BackColorBlend5 As DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend = New DevComponents.DotNetBar.SuperGrid.Style.BackColorBlend()
        Me.superGridControl1 = New DevComponents.DotNetBar.SuperGrid.SuperGridControl()
        Me.GridColumn6 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn7 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn8 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn1 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.GridColumn2 = New DevComponents.DotNetBar.SuperGrid.GridColumn()
        Me.TokenEditor1 = New DevComponents.DotNetBar.Controls.TokenEditor()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenDatabaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'superGridControl1
        '
        Me.superGridControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.superGridControl1.BackColor = System.Drawing.Color.White
        Me.superGridControl1.FilterExprColors.SysFunction = System.Drawing.Color.DarkRed
        Me.superGridControl1.ForeColor = System.Drawing.Color.Black
        Me.superGridControl1.LicenseKey = "YOUR-SUPERGRID-LICENSE-KEY"
        Me.superGridControl1.Location = New System.Drawing.Point(0, 27)
        Me.superGridControl1.Name = "superGridControl1"
        '
        '
        '
        Me.superGridControl1.PrimaryGrid.AllowRowHeaderResize = True
        Me.superGridControl1.PrimaryGrid.AllowRowResize = True
        Me.superGridControl1.PrimaryGrid.ColumnHeader.FilterImageAlignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleLeft
        Me.superGridControl1.PrimaryGrid.ColumnHeader.RowHeight = 35
        Me.superGridControl1.PrimaryGrid.ColumnHeader.SortImageAlignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleLeft
        Me.superGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn6)
        Me.superGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn7)
        Me.superGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn8)
        Me.superGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn1)
        Me.superGridControl1.PrimaryGrid.Columns.Add(Me.GridColumn2)
        Me.superGridControl1.PrimaryGrid.DefaultRowHeight = 24
        Me.superGridControl1.PrimaryGrid.DefaultVisualStyles.CellStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        Me.superGridControl1.PrimaryGrid.DefaultVisualStyles.FilterColumnHeaderStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleCenter
        BackColorBlend1.Colors = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(219, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(247, Byte), Integer))}
        Background1.BackColorBlend = BackColorBlend1
        Me.superGridControl1.PrimaryGrid.DefaultVisualStyles.GroupByStyles.Default.Background = Background1
        BackColorBlend2.Colors = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer), CType(CType(255, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(247, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(178, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(236, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(253, Byte), Integer))}
        BackColorBlend2.Positions = New Single() {0.0!, 0.5!, 0.5!, 1.0!}
        Background2.BackColorBlend = BackColorBlend2
        Me.superGridControl1.PrimaryGrid.DefaultVisualStyles.GroupByStyles.Default.GroupBoxBackground = Background2
        BackColorBlend3.Colors = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(148, Byte), Integer), CType(CType(216, Byte), Integer), CType(CType(94, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(3, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(97, Byte), Integer))}
        BackColorBlend3.Positions = New Single() {0.0!, 0.5!, 0.5!, 1.0!}
        Background3.BackColorBlend = BackColorBlend3
        Me.superGridControl1.PrimaryGrid.DefaultVisualStyles.GroupByStyles.MouseOver.GroupBoxBackground = Background3
        BackColorBlend4.Colors = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(148, Byte), Integer), CType(CType(216, Byte), Integer), CType(CType(94, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(3, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(97, Byte), Integer))}
        BackColorBlend4.Positions = New Single() {0.0!, 0.5!, 0.5!, 1.0!}
        Background4.BackColorBlend = BackColorBlend4
        Me.superGridControl1.PrimaryGrid.DefaultVisualStyles.GroupByStyles.Selected.GroupBoxBackground = Background4
        BackColorBlend5.Colors = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(148, Byte), Integer), CType(CType(216, Byte), Integer), CType(CType(94, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(3, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(97, Byte), Integer))}
        Background5.BackColorBlend = BackColorBlend5
        Me.superGridControl1.PrimaryGrid.DefaultVisualStyles.GroupByStyles.SelectedMouseOver.GroupBoxBackground = Background5
        Me.superGridControl1.PrimaryGrid.EnableColumnFiltering = True
        Me.superGridControl1.PrimaryGrid.EnableFiltering = True
        Me.superGridControl1.PrimaryGrid.EnableRowFiltering = True
        Me.superGridControl1.PrimaryGrid.Filter.Visible = True
        Me.superGridControl1.PrimaryGrid.GroupByRow.FilterImageVisibility = DevComponents.DotNetBar.SuperGrid.ImageVisibility.[True]
        Me.superGridControl1.PrimaryGrid.GroupByRow.Visible = True
        Me.superGridControl1.PrimaryGrid.NullString = "<<null>>"
        Me.superGridControl1.PrimaryGrid.RowHeaderWidth = 45
        Me.superGridControl1.PrimaryGrid.ShowRowGridIndex = True
        Me.superGridControl1.Size = New System.Drawing.Size(1035, 427)
        Me.superGridControl1.TabIndex = 6
        Me.superGridControl1.Text = "superGridControl1"
        '
        'GridColumn6
        '
        Me.GridColumn6.AllowEdit = False
        Me.GridColumn6.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridImageEditControl)
        Me.GridColumn6.EnableFiltering = DevComponents.DotNetBar.SuperGrid.Style.Tbool.[False]
        Me.GridColumn6.Name = "Image"
        '
        'GridColumn7
        '
        Me.GridColumn7.AllowEdit = False
        Me.GridColumn7.AutoSizeMode = DevComponents.DotNetBar.SuperGrid.ColumnAutoSizeMode.Fill
        Me.GridColumn7.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridLabelXEditControl)
        Me.GridColumn7.EnableFiltering = DevComponents.DotNetBar.SuperGrid.Style.Tbool.[True]
        Me.GridColumn7.FilterAutoScan = True
        Me.GridColumn7.FilterMatchType = DevComponents.DotNetBar.SuperGrid.FilterMatchType.Contains
        Me.GridColumn7.Name = "Family Name"
        Me.GridColumn7.ShowPanelFilterExpr = DevComponents.DotNetBar.SuperGrid.Style.Tbool.[True]
        '
        'GridColumn8
        '
        Me.GridColumn8.AllowEdit = False
        Me.GridColumn8.AutoSizeMode = DevComponents.DotNetBar.SuperGrid.ColumnAutoSizeMode.Fill
        Me.GridColumn8.EnableFiltering = DevComponents.DotNetBar.SuperGrid.Style.Tbool.[True]
        Me.GridColumn8.FilterAutoScan = True
        Me.GridColumn8.FilterMatchType = DevComponents.DotNetBar.SuperGrid.FilterMatchType.Contains
        Me.GridColumn8.Name = "Family Path"
        Me.GridColumn8.ShowPanelFilterExpr = DevComponents.DotNetBar.SuperGrid.Style.Tbool.[False]
        '
        'GridColumn1
        '
        Me.GridColumn1.AllowEdit = False
        Me.GridColumn1.AutoSizeMode = DevComponents.DotNetBar.SuperGrid.ColumnAutoSizeMode.Fill
        Me.GridColumn1.FilterMatchType = DevComponents.DotNetBar.SuperGrid.FilterMatchType.Contains
        Me.GridColumn1.Name = "Family Category"
        '
        'GridColumn2
        '
        Me.GridColumn2.AllowEdit = False
        Me.GridColumn2.EditorType = GetType(DevComponents.DotNetBar.SuperGrid.GridLabelXEditControl)
        Me.GridColumn2.Name = "Version"
        '
        'TokenEditor1
        '
        Me.TokenEditor1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TokenEditor1.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.TokenEditor1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TokenEditor1.Location = New System.Drawing.Point(13, 462)
        Me.TokenEditor1.Name = "TokenEditor1"
        Me.TokenEditor1.Separators.Add(";")
        Me.TokenEditor1.Separators.Add(",")
        Me.TokenEditor1.Size = New System.Drawing.Size(343, 21)
        Me.TokenEditor1.TabIndex = 7
        Me.TokenEditor1.WatermarkBehavior = DevComponents.DotNetBar.eWatermarkBehavior.HideNonEmpty
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(382, 462)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(150, 23)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "Add Tags to Selected"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(874, 460)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(150, 23)
        Me.Button2.TabIndex = 9
        Me.Button2.Text = "Close"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1036, 24)
        Me.MenuStrip1.TabIndex = 10
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenDatabaseToolStripMenuItem, Me.ToolStripSeparator1, Me.CloseToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'OpenDatabaseToolStripMenuItem
        '
        Me.OpenDatabaseToolStripMenuItem.Name = "OpenDatabaseToolStripMenuItem"
        Me.OpenDatabaseToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.OpenDatabaseToolStripMenuItem.Text = "Open Database"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(151, 6)
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.InitialDirectory = "c:\"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1036, 505)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TokenEditor1)
        Me.Controls.Add(Me.superGridControl1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.ShowIcon = False
        Me.Text = "Tags Editor"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents superGridControl1 As DevComponents.DotNetBar.SuperGrid.SuperGridControl
    Friend WithEvents GridColumn6 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn7 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn8 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn1 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents GridColumn2 As DevComponents.DotNetBar.SuperGrid.GridColumn
    Friend WithEvents TokenEditor1 As DevComponents.DotNetBar.Controls.TokenEditor
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenDatabaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
End Class

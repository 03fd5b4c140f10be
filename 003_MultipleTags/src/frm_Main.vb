' Lets a user attach tags to families stored in a SQLite database, and shows each family's tags
' beneath it in a grid. On load, the saved database path is checked. If the file exists, the form
' opens one shared connection, fills the token editor's drop-down from the distinct stored tags,
' and has BackgroundWorker1 marshal iniTable back to the UI thread to build the grid. Each grid
' row keeps its FamilyID in Tag, and the cell-edit handler and addTags use it as the key for
' updates and inserts. Adding tags goes through BackgroundWorker2 to addTags, which inserts
' missing family and tag pairs and then rebuilds that row's tag sub-panel. Picking another
' database saves its path to settings and reloads the grid, and closing the form closes the
' connection.
Imports DevComponents.DotNetBar, DevComponents.DotNetBar.Metro, System.IO
Imports DevComponents.DotNetBar.SuperGrid
Imports System.Data.SQLite
Public Class frm_Main
    Private revitVer As String = ""
    ''' <summary>
    ''' Path of the database file being shown. It stays empty when no saved path exists, and the
    ''' title bar shows it once data loads.
    ''' </summary>
    Dim DBLoc As String = ""
    ''' <summary>
    ''' Single connection shared by every query on the form. Each command takes whatever connection
    ''' this field holds when the command is built, and openDBConnection closes and replaces it.
    ''' </summary>
    Dim sqlConnection1 As SQLiteConnection

    ''' <summary>
    ''' The connection is still Nothing when Load found no database, so it is only closed if it was
    ''' opened.
    ''' </summary>
    Private Sub frm_Main_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        If sqlConnection1 IsNot Nothing Then
            sqlConnection1.Close()
        End If


    End Sub
    Private Sub frm_Main_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The last database path comes from settings. If that path is empty or the file is
        ' missing, the form shows a prompt to connect and exits early, without opening a
        ' connection, setting up the token editor or loading the grid.
        DBLoc = My.Settings.prevDBFile

        If DBLoc <> "" Then
            If File.Exists(DBLoc) = False Then
                ProgressBarItem1.Visible = False
                LabelItem1.Text = "CONNECT TO DATABASE FILE"
                Me.Text = "Multi Tagger Editor : No DB Found"
                Me.Refresh()
               
                Exit Sub
            End If
        Else
            ProgressBarItem1.Visible = False
            LabelItem1.Text = "CONNECT TO DATABASE FILE"
            Me.Text = "Multi Tagger Editor : No DB Found"
            Me.Refresh()
            Exit Sub
        End If


        Me.Text = "Multi Tagger Editor : " & DBLoc

        ' The grid is hidden and the progress bar shown while rows are built;
        ' BackgroundWorker1_RunWorkerCompleted shows the grid again and hides the bar.
        superGridControl1.Visible = False
        LabelItem1.Text = "FETCHING DATA"
        ProgressBarItem1.Visible = True
        Me.Refresh()

        ' The connection must be open before iniTokenEditor runs, because it queries the Tags
        ' table to fill the token drop-down.
        openDBConnection(DBLoc)

        iniTokenEditor()

        ' iniTable calls openDBConnection itself before querying, so the grid load runs on a
        ' connection freshly replaced after the one opened above.
        BackgroundWorker1.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Closes any existing connection and opens a new one. The connection string is built from
    ''' My.Settings.prevDBFile, which Load and LabelItem2_Click set to the same file as DBLoc before
    ''' this runs.
    ''' </summary>
    Sub openDBConnection(ByVal path As String)

        If sqlConnection1 IsNot Nothing Then
            sqlConnection1.Close()
        End If

        Dim conString As String = "Data Source=" & My.Settings.prevDBFile
        conString = conString.Replace("\\", "\\\\")

        sqlConnection1 = New SQLiteConnection(conString)

        sqlConnection1.Open()

    End Sub
    ''' <summary>
    ''' Rebuilds the whole grid, with one parent row per family and a child Tags panel under each
    ''' family that has tags. It runs on the UI thread through BackgroundWorker1. Any exception
    ''' stops the load and shows the message along with the last FamilyPath read, then the stack
    ''' trace; rows added before the failure stay in the grid.
    ''' </summary>
    Private Sub iniTable()
        openDBConnection(DBLoc)
        Dim sqlTrace As String = ""
        Dim cmd As SQLiteCommand
        Dim queryString As String
        Try

            ' BeginUpdate suspends repainting while rows are added, and both the normal path and
            ' the Catch call EndUpdate so the grid repaints again.
            superGridControl1.BeginUpdate()
            'This code prepares the Rows and set properties of the SuperGrid
            With superGridControl1.PrimaryGrid
                .ClearAll()
                .ShowTreeButtons = True
                .ShowTreeLines = False
                .ShowRowGridIndex = True
                .Caption.Text = "Families"
                'This code populates the SuperGrid control
                queryString = "SELECT FamilyID, FamilyName, FamilyPath, Image, Version, FamilyCat FROM Family"
                cmd = New SQLiteCommand
                cmd.CommandText = queryString
                cmd.CommandType = CommandType.Text
                cmd.Connection = sqlConnection1
                Dim sqlReader As SQLiteDataReader
                sqlReader = cmd.ExecuteReader()

                If sqlReader.HasRows Then

                    Dim iByte As Byte()

                    While sqlReader.Read()

                        ' Families whose FamilyName is FB_Folder are skipped and never appear in
                        ' the grid.
                        If sqlReader.GetString(1) <> "FB_Folder" Then
                            'Load and Re-Size Image
                            ' A NULL Image leaves the row without a thumbnail.
                            Dim img As Image = Nothing
                            If Not sqlReader.IsDBNull(3) Then
                                iByte = sqlReader(3)
                                img = ByteToImage(iByte)
                                ' Thumbnails are scaled to 25 pixels wide, with the height scaled
                                ' by the same ratio.
                                img = bitmapScaleByWidth(img, 25)
                            End If
                            'End Load and Re-Size Image

                            sqlTrace = sqlReader.GetString(2)

                            'Add Record to grid
                            Dim fi As FileInfo = New FileInfo(sqlReader.GetString(2))
                            ' Any failure reading the Version column is swallowed, so the row
                            ' still loads and its version cell stays empty.
                            Dim famVer As String = Nothing
                            Try
                                If sqlReader.GetString(4) IsNot Nothing Then
                                    famVer = sqlReader.GetString(4)
                                End If
                            Catch ex As Exception

                            End Try

                            ' The cell order is thumbnail, family name, folder of FamilyPath,
                            ' FamilyCat, Version; SuperGridControl1_CellValueChanged reads the
                            ' name from index 1. For example, a FamilyPath of C:\Lib\Door.rfa
                            ' shows C:\Lib in the folder cell.
                            Dim row As Object() = New Object() {img, sqlReader.GetString(1), fi.DirectoryName, sqlReader.GetValue(5), famVer}
                            .Rows.Add(New GridRow(row))
                            ' The FamilyID stored in the row's Tag is the key used later for tag
                            ' inserts, tag reloads and path updates.
                            DirectCast(.Rows.Last(), GridRow).Tag = sqlReader.GetValue(0)

                            'Load the tags associated with each famil table and add them to the Tags Sub-panel.

                            queryString = "SELECT Tag FROM Tags WHERE FamilyID = @FamilyID"
                            cmd = New SQLiteCommand
                            cmd.CommandText = queryString
                            cmd.CommandType = CommandType.Text
                            cmd.Connection = sqlConnection1
                            ' The tag query runs while the family reader is still open on the same
                            ' connection, and this inner reader is closed before the next family
                            ' is read.
                            cmd.Parameters.AddWithValue("@FamilyID", sqlReader.GetString(0))
                            Dim sqlReader2 As SQLiteDataReader
                            sqlReader2 = cmd.ExecuteReader()

                            ' A family with no tags gets no child panel.
                            If sqlReader2.HasRows Then

                                Dim currentRow As GridRow = DirectCast(.Rows.Last(), GridRow)
                                Dim tagPanel As New GridPanel()
                                tagPanel.ShowTreeButtons = False
                                tagPanel.ShowTreeLines = False
                                tagPanel.ShowRowGridIndex = False
                                tagPanel.Caption = New GridCaption()
                                tagPanel.Caption.Text = "Tags"
                                tagPanel.DefaultVisualStyles.CaptionStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleLeft

                                'Create Columns for Tags
                                Dim tagColumn As New GridColumn("Tag")
                                tagColumn.AutoSizeMode = ColumnAutoSizeMode.Fill
                                tagColumn.ResizeMode = ColumnResizeMode.NonPercentageFill
                                tagColumn.AllowEdit = False
                                tagPanel.Columns.Add(tagColumn)

                                While sqlReader2.Read()
                                    Dim pitem As Object() = New Object() {sqlReader2.GetString(0)}
                                    tagPanel.Rows.Add(New GridRow(pitem))
                                End While
                                ' The panel becomes a child of the family row and shows the tags
                                ' as a single read-only Tag column filling the width.
                                currentRow.Rows.Add(tagPanel)

                            End If
                            sqlReader2.Close()

                        End If
                    End While

                End If
                sqlReader.Close()
            End With
            superGridControl1.EndUpdate()
        Catch ex As Exception
            superGridControl1.EndUpdate()
            MsgBox(ex.Message.ToString & " -> " & sqlTrace)
            MsgBox(ex.StackTrace.ToString)

        End Try
      
    End Sub
    ''' <summary>
    ''' Scales an image to width w and scales the height by the same ratio. For example, 200x150
    ''' with w of 25 gives a ratio of 0.125, so the size is 25x18.75, which CInt rounds to 25x19.
    ''' The source is copied into a new Bitmap, and that copy, not the caller's image, is disposed
    ''' here. The draw rectangle is one pixel larger than the target on each axis.
    ''' </summary>
    Public Function bitmapScaleByWidth(img As Image, w As Integer) As Image

        Dim resize_ratio As Single = w / img.Width
        Dim oldBM As New Bitmap(img)
        Dim newBM As New Bitmap(CInt(oldBM.Width * resize_ratio), CInt(oldBM.Height * resize_ratio))
        Dim gOBJ As Graphics = Graphics.FromImage(newBM)
        gOBJ.DrawImage(oldBM, 0, 0, newBM.Width + 1, newBM.Height + 1)
        gOBJ.Dispose()
        oldBM.Dispose()
        Return newBM

    End Function
    ''' <summary>
    ''' Decodes stored image bytes into a Bitmap. The Write leaves Position at the end, so Position
    ''' is reset to 0 before decoding. The stream stays open because a GDI+ Bitmap created from a
    ''' stream may read from it for the image's lifetime.
    ''' </summary>
    Function ByteToImage(imageBytes() As Byte) As Image
        Dim ms As New MemoryStream(imageBytes, 0, imageBytes.Length)
        ms.Write(imageBytes, 0, imageBytes.Length)
        ms.Position = 0
        Return New Bitmap(ms)
    End Function
    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles ButtonX2.Click

        ' Closing the form raises FormClosing, which closes the database connection.
        Me.Close()

    End Sub


    ''' <summary>
    ''' BackgroundWorker2 has the tags written on the UI thread, and RunWorkerCompleted resets the
    ''' status bar. A second click before the worker finishes makes RunWorkerAsync throw
    ''' InvalidOperationException.
    ''' </summary>
    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click

        LabelItem1.Text = "Adding Tags"
        ProgressBarItem1.Visible = True
        Me.Refresh()

        BackgroundWorker2.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Writes an edited cell's value back as the family's FamilyPath: the new value, a backslash,
    ''' then the family name from column 1, keyed by the FamilyID in the row Tag. For example,
    ''' changing the folder of a row named Door to C:\Lib stores C:\Lib\Door. A failed update only
    ''' shows a message box, and the grid keeps the edited value.
    ''' </summary>
    Private Sub SuperGridControl1_CellValueChanged(sender As Object, e As GridCellValueChangedEventArgs) Handles superGridControl1.CellValueChanged
        Try
            Dim Family As String = e.GridCell.GridRow.Cells(1).Value
            Dim queryString As String = "Update Family SET FamilyPath = @FamilyPath WHERE FamilyID = @FamilyID"

            Dim cmd As New SQLiteCommand
            cmd.CommandText = queryString
            cmd.CommandType = CommandType.Text
            cmd.Connection = sqlConnection1
            cmd.Parameters.AddWithValue("@FamilyPath", e.GridCell.Value.ToString & "\" & Family)
            cmd.Parameters.AddWithValue("@FamilyID", CStr(e.GridCell.GridRow.Tag))
            cmd.ExecuteNonQuery()



        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

    Private Sub MetroShell1_Click(sender As Object, e As EventArgs) Handles MetroShell1.Click

    End Sub
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' The grid is filled on the UI thread that owns it.
        superGridControl1.Invoke(New MethodInvoker(AddressOf iniTable))
    End Sub
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        superGridControl1.Visible = True
        ' The label shows READY, or the base message of an error thrown out of DoWork. iniTable
        ' catches its own exceptions, so those are reported in message boxes instead.
        LabelItem1.Text = If(e.Error Is Nothing, "READY", e.Error.GetBaseException().Message)
        ProgressBarItem1.Visible = False
        ProgressBarItem1.Refresh()
        LabelItem1.Refresh()
        Me.Text = "Multi Tagger Editor : " & DBLoc
        Me.Refresh()
    End Sub

    Private Sub BackgroundWorker2_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        ' The selection and the tag box are read, and the grid changed, on the UI thread.
        superGridControl1.Invoke(New MethodInvoker(AddressOf addTags))
    End Sub

    ''' <summary>
    ''' Runs after addTags has returned, because Invoke waited for it. It resets the status bar that
    ''' ButtonX1_Click set, whether or not any tags were added.
    ''' </summary>
    Private Sub BackgroundWorker2_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted
        LabelItem1.Text = If(e.Error Is Nothing, "READY", e.Error.GetBaseException().Message)
        ProgressBarItem1.Visible = False
        ProgressBarItem1.Refresh()
        LabelItem1.Refresh()
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Lets the user switch to another database file; if the chosen file does not exist, nothing
    ''' changes. The path is saved to settings before the reload starts, because the
    ''' openDBConnection call inside iniTable builds its connection string from that setting.
    ''' </summary>
    Private Sub LabelItem2_Click(sender As Object, e As EventArgs) Handles LabelItem2.Click
        OpenFileDialog1.ShowDialog()
        If File.Exists(OpenFileDialog1.FileName) Then
            My.Settings.prevDBFile = OpenFileDialog1.FileName
            My.Settings.Save()
            DBLoc = OpenFileDialog1.FileName


            With superGridControl1.PrimaryGrid
                ' Old rows are cleared at once so stale families do not show; iniTable then clears
                ' the grid completely again as it rebuilds.
                .Rows.Clear()

            End With

            superGridControl1.Visible = False
            LabelItem1.Text = "FETCHING DATA"
            ProgressBarItem1.Visible = True
            Me.Refresh()

            BackgroundWorker1.RunWorkerAsync()

        End If
    End Sub

    Private Sub MetroShell1_HelpButtonClick(sender As Object, e As EventArgs) Handles MetroShell1.HelpButtonClick
        ' Opens the user guide page with the system's default handler for the link.
        Process.Start("http://www.support.example/Family_Browser:User_Guide#File_Pather")
    End Sub
    ''' <summary>
    ''' Returns True when a Tags row already links this FamilyID to this exact tag text. The reader
    ''' is closed on both branches before returning, so the shared connection is not left with an
    ''' open reader.
    ''' </summary>
    Private Function checkTagAlreadyAssigned(rGUID As String, t As String) As Boolean
        Dim cmd As SQLiteCommand
        Dim queryString As String
        queryString = "SELECT FamilyID FROM Tags WHERE FamilyID = @FamilyID AND Tag = @Tag"
        cmd = New SQLiteCommand
        cmd.CommandText = queryString
        cmd.CommandType = CommandType.Text
        cmd.Connection = sqlConnection1
        cmd.Parameters.AddWithValue("@FamilyID", rGUID)
        cmd.Parameters.AddWithValue("@Tag", t)
        Dim sqlReader As SQLiteDataReader
        sqlReader = cmd.ExecuteReader()
        If sqlReader.HasRows Then
            sqlReader.Close()
            Return True
        Else
            sqlReader.Close()
            Return False
        End If


    End Function
    ''' <summary>
    ''' Adds every selected token to every selected family row, skipping pairs that are already
    ''' stored, then reloads each row's tag panel from the database. For example, two selected rows
    ''' and three tokens, one of which the first row already has, make five inserts. Each insert
    ''' gets a new GUID as TagID and Admin as UserName.
    ''' </summary>
    Private Sub addTags()

        If superGridControl1.GetSelectedRows.Count > 0 Then

            For Each row As GridRow In superGridControl1.GetSelectedRows
                ' With no tokens selected, the message appears once and the method returns while
                ' handling the first row.
                If TokenEditor1.SelectedTokens.Count > 0 Then
                    For Each token As DevComponents.DotNetBar.Controls.EditToken In TokenEditor1.SelectedTokens

                        Dim rowGUID As String = row.Tag


                        If checkTagAlreadyAssigned(rowGUID, token.Value) = False Then
                            Dim guidStr As String = Guid.NewGuid().ToString
                            Dim insertQuery As String = "INSERT INTO [Tags] ([FamilyID],[Tag],[TagID],[UserName]) VALUES(@FamilyID, @Tag, @TagID, 'Admin')"
                            Dim insertCmd As New SQLiteCommand
                            insertCmd.CommandText = insertQuery
                            insertCmd.CommandType = CommandType.Text
                            insertCmd.Connection = sqlConnection1
                            insertCmd.Parameters.AddWithValue("@FamilyID", rowGUID)
                            insertCmd.Parameters.AddWithValue("@Tag", token.Value)
                            insertCmd.Parameters.AddWithValue("@TagID", guidStr)
                            insertCmd.ExecuteNonQuery()
                        End If

                    Next
                    ' The row's tag panel is removed and rebuilt from a fresh query rather than
                    ' appended to, so it shows every tag stored for that family. A family that
                    ' still has no tags is left without a panel.
                    row.Rows.Clear()
                    Dim cmd As SQLiteCommand
                    Dim queryString As String
                    queryString = "SELECT Tag FROM Tags WHERE FamilyID = @FamilyID"
                    cmd = New SQLiteCommand
                    cmd.CommandText = queryString
                    cmd.CommandType = CommandType.Text
                    cmd.Connection = sqlConnection1
                    cmd.Parameters.AddWithValue("@FamilyID", CStr(row.Tag))
                    Dim sqlReader2 As SQLiteDataReader
                    sqlReader2 = cmd.ExecuteReader()

                    If sqlReader2.HasRows Then

                        Dim tagPanel As New GridPanel()
                        tagPanel.ShowTreeButtons = False
                        tagPanel.ShowTreeLines = False
                        tagPanel.ShowRowGridIndex = False
                        tagPanel.Caption = New GridCaption()
                        tagPanel.Caption.Text = "Tags"
                        tagPanel.DefaultVisualStyles.CaptionStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleLeft

                        'Create Columns for Tags
                        Dim tagColumn As New GridColumn("Tag")
                        tagColumn.AutoSizeMode = ColumnAutoSizeMode.Fill
                        tagColumn.ResizeMode = ColumnResizeMode.NonPercentageFill
                        tagColumn.AllowEdit = False
                        tagPanel.Columns.Add(tagColumn)

                        While sqlReader2.Read()
                            Dim pitem As Object() = New Object() {sqlReader2.GetString(0)}
                            tagPanel.Rows.Add(New GridRow(pitem))
                        End While
                        row.Rows.Add(tagPanel)

                    End If
                    sqlReader2.Close()


                Else
                    MsgBox("No Tags Selected")
                    Exit Sub

                End If

            Next

        Else
            ' Nothing is written when no grid row is selected.
            MsgBox("No Rows Selected")

        End If

    End Sub
    ''' <summary>
    ''' Sets up the token editor's look, separators and validation, then loads its drop-down from
    ''' the stored tags. This relies on the open connection that Load creates just before the call.
    ''' </summary>
    Private Sub iniTokenEditor()

        Me.TokenEditor1.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.TokenEditor1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square

        Me.TokenEditor1.Name = "TokenEditor3"
        Me.TokenEditor1.Separators.Add(";")
        Me.TokenEditor1.Separators.Add(",")
        Me.TokenEditor1.TabIndex = 0
        Me.TokenEditor1.DropDownButtonVisible = True

        Me.TokenEditor1.CausesValidation = True
        Me.TokenEditor1.RemoveTokenButtonVisible = True
        Me.TokenEditor1.Separators.Add(":")
        Me.TokenEditor1.Separators.Add(";")
        Me.TokenEditor1.Separators.Add(",")
        Me.TokenEditor1.RemoveTokenButtonVisible = True
        Me.TokenEditor1.EnterKeyValidatesToken = True
        Me.TokenEditor1.WatermarkText = "Search...  Followed by "","" or "";"""
        populateSearchTokensNew()
    End Sub

    Private Sub TokenEditor1_ValidateToken(sender As Object, ea As DevComponents.DotNetBar.Controls.ValidateTokenEventArgs)

        If ea.IsNewToken Then
            Dim queryString As String = "INSERT INTO [Tags] ([UserName],[SearchString],[Date]) VALUES(@UserName, @SearchString, @Date)"
            Dim cmd As New SQLiteCommand
            cmd.CommandText = queryString
            cmd.CommandType = CommandType.Text
            cmd.Connection = sqlConnection1
            cmd.Parameters.AddWithValue("@UserName", Environment.UserName)
            cmd.Parameters.AddWithValue("@SearchString", ea.Token.Value)
            cmd.Parameters.AddWithValue("@Date", Date.Now.ToString)
            cmd.ExecuteNonQuery()
            TokenEditor1.Tokens.Add(New DevComponents.DotNetBar.Controls.EditToken(ea.Token.Value))
        End If


    End Sub
    ''' <summary>
    ''' Adds one token per distinct Tag value, in sorted order, as the choices in the token editor's
    ''' drop-down. An empty Tags table leaves the drop-down empty.
    ''' </summary>
    Private Sub populateSearchTokensNew()
        Dim queryString As String = "SELECT DISTINCT Tag FROM Tags ORDER BY Tag"
        Dim cmd As New SQLiteCommand
        cmd.CommandText = queryString
        cmd.CommandType = CommandType.Text
        cmd.Connection = sqlConnection1
        Dim sqlReader2 As SQLiteDataReader
        sqlReader2 = cmd.ExecuteReader()


        If sqlReader2.HasRows Then
            While sqlReader2.Read()
                TokenEditor1.Tokens.Add(New DevComponents.DotNetBar.Controls.EditToken(sqlReader2.GetValue(0)))
            End While
        End If
    End Sub
End Class

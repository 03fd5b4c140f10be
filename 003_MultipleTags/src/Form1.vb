' Edits tag assignments for family records kept in a SQLite database. On load, or when a file is
' picked from the Open Database menu, iniTable opens one shared connection, fills the token editor
' with every distinct tag, and builds a grid of families with a child Tags panel under each.
' Button1 inserts each selected token as a tag on each selected family row, skipping pairs already
' stored, then rebuilds that row's Tags panel from the database. Every query runs on
' sqlConnection1, so openDBConnection must run before any of them. getDBLocation separately
' prepares per-version database folders from a template file.
Imports System.Data.SQLite
Imports System.IO
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.SuperGrid


Public Class Form1
    ''' <summary>
    ''' Version text used by getDBLocation to name the per-version folder, the dbloc text file and
    ''' the FBDB database file.
    ''' </summary>
    Dim revitVer As String = ""
    ''' <summary>
    ''' Full path of the database file currently shown; iniTable passes it to openDBConnection and
    ''' puts it in the window title.
    ''' </summary>
    Dim DBLoc As String = ""
    ''' <summary>
    ''' Single connection shared by every query in the form; openDBConnection closes and replaces it
    ''' each time a database is opened.
    ''' </summary>
    Dim sqlConnection1 As SQLiteConnection


    Private Sub iniTable()
        ' The connection is opened first because iniTokenEditor and the grid queries below both
        ' read through sqlConnection1.
        openDBConnection(DBLoc)

        Text = "Tags Editor : " & DBLoc

        iniTokenEditor()

        Try
            With superGridControl1
                ' BeginUpdate suspends redraw while the whole grid is rebuilt; both the normal
                ' path and the catch call EndUpdate so the grid is not left suspended.
                .BeginUpdate()
                Dim gridPanel1 As GridPanel = .PrimaryGrid
                ' ClearAll drops the rows of any previously opened database, so calling iniTable
                ' again reloads the grid rather than appending to it.
                gridPanel1.ClearAll()
                gridPanel1.ShowTreeButtons = True
                gridPanel1.ShowTreeLines = False
                gridPanel1.ShowRowGridIndex = True
                gridPanel1.Caption.Text = "Families"
                Dim sqlQuery As String = "SELECT FamilyID, FamilyName, FamilyPath, Image, Version, FamilyCat FROM Family"

                Dim command As SQLiteCommand = New SQLiteCommand
                command.CommandText = sqlQuery
                command.CommandType = CommandType.Text
                command.Connection = sqlConnection1

                Dim reader As SQLiteDataReader = command.ExecuteReader
                If reader.HasRows = True Then
                    Do While reader.Read()
                        ' Rows whose FamilyName is FB_Folder are skipped and get no grid row.
                        If reader.GetString(1) <> "FB_Folder" Then
                            ' A NULL Image leaves the row without a thumbnail; any exception in
                            ' this loop goes to the outer catch, which shows the message and stops
                            ' loading further rows.
                            Dim newImage As Image = Nothing
                            If Not reader.IsDBNull(3) Then
                                Dim byteImage As Byte() = CType(reader(3), Byte())
                                newImage = ByteToImage(byteImage)
                                ' Thumbnails are shrunk to 25 pixels wide keeping the aspect
                                ' ratio, e.g. a 100 by 80 image becomes 25 by 20.
                                newImage = bitmapScaleByWidth(newImage, 25)
                            End If
                            ' Only the folder of FamilyPath is shown; FileInfo.DirectoryName
                            ' strips the file name.
                            Dim fi As FileInfo = New FileInfo(reader.GetString(2))

                            Dim familyVersion As String = Nothing
                            ' GetString throws on a NULL Version; the empty catch leaves
                            ' familyVersion Nothing, so the row still loads with a blank version
                            ' cell.
                            Try
                                If reader.GetString(4) IsNot Nothing Then
                                    familyVersion = reader.GetString(4)
                                End If

                            Catch ex As Exception

                            End Try
                            ' Cell order is thumbnail, name, folder, FamilyCat, Version, which
                            ' differs from the column order of the SELECT.
                            Dim row As Object() = {newImage, reader.GetString(1), fi.DirectoryName, reader.GetValue(5), familyVersion}
                            gridPanel1.Rows.Add(New GridRow(row))
                            Dim gridRow1 As GridRow = gridPanel1.Rows.Last()
                            ' The FamilyID is kept in the row Tag; Button1_Click reads it back to
                            ' insert tags and reload this row's Tags panel.
                            gridRow1.Tag = reader.GetValue(0)

                            Dim sqlQuery2 As String = "SELECT Tag FROM Tags WHERE FamilyID = @FamilyID"

                            Dim command2 As SQLiteCommand = New SQLiteCommand
                            command2.CommandText = sqlQuery2
                            command2.CommandType = CommandType.Text
                            command2.Connection = sqlConnection1
                            command2.Parameters.AddWithValue("@FamilyID", reader.GetString(0))

                            ' A second reader runs on the same connection while the outer family
                            ' reader is still open; it is closed after each family so readers do
                            ' not pile up.
                            Dim reader2 As SQLiteDataReader = command2.ExecuteReader
                            ' Families with no tags get no child Tags panel.
                            If reader2.HasRows = True Then
                                Dim tagPanel As GridPanel = New GridPanel
                                tagPanel.ShowTreeButtons = False
                                tagPanel.ShowTreeLines = False
                                tagPanel.ShowRowGridIndex = False
                                tagPanel.Caption = New GridCaption()
                                tagPanel.Caption.Text = "Tags"
                                tagPanel.DefaultVisualStyles.CaptionStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleLeft
                                Dim tagColumn As GridColumn = New GridColumn("Tag")
                                tagColumn.AutoSizeMode = ColumnAutoSizeMode.Fill
                                tagColumn.ResizeMode = ColumnResizeMode.Proportional
                                tagColumn.AllowEdit = False
                                tagPanel.Columns.Add(tagColumn)
                                Do While reader2.Read

                                    Dim row2 As Object() = {reader2.GetString(0)}
                                    tagPanel.Rows.Add(New GridRow(row2))

                                Loop
                                ' The Tags panel is nested under the family row, so its tags
                                ' expand from that row's tree button.
                                gridRow1.Rows.Add(tagPanel)

                            End If
                            reader2.Close()

                        End If
                    Loop
                End If
                reader.Close()
                .EndUpdate()
            End With

        Catch ex As Exception
            ' EndUpdate is repeated here because the exception skipped the call inside the With
            ' block; rows added before the failure stay in the grid.
            superGridControl1.EndUpdate()
            MsgBox(ex.Message.ToString)
            MsgBox(ex.StackTrace.ToString)
            Exit Sub
        End Try


    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The previous database path comes from the saved setting; an empty setting or a missing
        ' file returns before iniTable, leaving the grid empty and sqlConnection1 unset until a
        ' file is opened from the menu.
        DBLoc = My.Settings.prevDBFile
        If (DBLoc <> "") Then
            If Not File.Exists(DBLoc) Then exit sub
        Else
            Exit Sub
        End If

        iniTable()

    End Sub

    Private Sub iniTokenEditor()


        ' Opening another database fills the editor again, so the old tokens and separators go.
        TokenEditor1.Tokens.Clear()
        TokenEditor1.Separators.Clear()
        TokenEditor1.BackgroundStyle.Class = "DateTimeInputBackground"
        TokenEditor1.BackgroundStyle.CornerType = eCornerType.Square

        TokenEditor1.Name = "TokenEditor3"
        TokenEditor1.Separators.Add(";")
        TokenEditor1.Separators.Add(",")
        TokenEditor1.TabIndex = 0
        TokenEditor1.DropDownButtonVisible = True
        TokenEditor1.CausesValidation = True
        TokenEditor1.RemoveTokenButtonVisible = True
        TokenEditor1.Separators.Add(":")
        TokenEditor1.Separators.Add(";")
        TokenEditor1.Separators.Add(",")
        TokenEditor1.RemoveTokenButtonVisible = True
        TokenEditor1.EnterKeyValidatesToken = True

        TokenEditor1.WatermarkText = "Search...  Followed by "","" or "";"""


        ' Existing tags become the selectable tokens; Button1_Click assigns whichever of them are
        ' selected.
        populateSearchTokensNew()


    End Sub

    Private Sub TokenEditor1_ValidateToken(sender As Object, ea As DevComponents.DotNetBar.Controls.ValidateTokenEventArgs)

        If (ea.IsNewToken) Then

            Dim sqlQuery As String = "INSERT INTO [Tags] ([UserName],[SearchString],[Date]) VALUES(@UserName, @SearchString, @Date)"

            Dim command As SQLiteCommand = New SQLiteCommand
            command.CommandText = sqlQuery
            command.CommandType = CommandType.Text
            command.Connection = sqlConnection1
            command.Parameters.AddWithValue("@UserName", Environment.UserName)
            command.Parameters.AddWithValue("@SearchString", ea.Token.Value)
            command.Parameters.AddWithValue("@Date", DateTime.Now.ToString)
            command.ExecuteNonQuery()

            'add to token editor tokens here to display new token
            TokenEditor1.Tokens.Add(New EditToken(ea.Token.Value))

        End If

    End Sub

    Private Sub populateSearchTokensNew()

        ' DISTINCT with ORDER BY lists each tag text once, alphabetically, however many families
        ' carry it.
        Dim sqlQuery As String = "SELECT DISTINCT Tag FROM Tags ORDER BY Tag"

        Dim command As SQLiteCommand = New SQLiteCommand
        command.CommandText = sqlQuery
        command.CommandType = CommandType.Text
        command.Connection = sqlConnection1

        Dim reader As SQLiteDataReader = command.ExecuteReader
        If reader.HasRows = True Then
            Do While reader.Read()
                TokenEditor1.Tokens.Add(New EditToken(CStr(reader.GetValue(0))))
            Loop
        End If

    End Sub


    Public Sub openDBConnection(ByVal path As String)
        ' Closing the earlier connection first lets the form switch databases without leaving the
        ' old file open.
        If (sqlConnection1 IsNot Nothing) Then
            sqlConnection1.Close()
        End If

        ' The data source is read from My.Settings.prevDBFile; callers keep that setting equal to
        ' the file they want opened, as Form1_Load and the Open Database handler both do.
        Dim conString As String = "Data Source=" + My.Settings.prevDBFile

        conString = conString.Replace("\\", "\\\\")

        sqlConnection1 = New SQLiteConnection(conString)
        sqlConnection1.Open()



    End Sub

    Public Function getDBLocation() As String

        ' A missing ProgramData folder is treated as a first run: that folder and one roaming
        ' AppData folder per version 2015, 2016 and 2017 are created, each version gets a dbloc
        ' text file holding its folder, and the template FBDB.db is copied into every folder,
        ' overwriting any existing copy.
        If Not Directory.Exists("C:\ProgramData\PriraVia\Family Browser R2") Then
            Directory.CreateDirectory("C:\ProgramData\PriraVia\Family Browser R2")

            'moved to roaming
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\TORBEFEN R2\2015")
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\TORBEFEN R2\2016")
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\TORBEFEN R2\2017")

            ' Write failures are swallowed, so the copies below still run even if some dbloc files
            ' were not written.
            Try
                Dim SW As StreamWriter
                SW = New StreamWriter("C:\ProgramData\PriraVia\Family Browser R2\dbloc2015.txt", False)
                SW.WriteLine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\TORBEFEN R2\2015")
                SW.Close()

                SW = New StreamWriter("C:\ProgramData\PriraVia\Family Browser R2\dbloc2016.txt", False)
                SW.WriteLine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\TORBEFEN R2\2016")
                SW.Close()

                SW = New StreamWriter("C:\ProgramData\PriraVia\Family Browser R2\dbloc2017.txt", False)
                SW.WriteLine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\TORBEFEN R2\2017")
                SW.Close()
            Catch ex As Exception

            End Try

            File.Copy("C:\Program Files\PriraVia\Family Browser r2\FBDB.db", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\TORBEFEN R2\2015\FBDB2015.db", True)
            File.Copy("C:\Program Files\PriraVia\Family Browser r2\FBDB.db", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\TORBEFEN R2\2016\FBDB2016.db", True)
            File.Copy("C:\Program Files\PriraVia\Family Browser r2\FBDB.db", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\TORBEFEN R2\2017\FBDB2017.db", True)

            ' The return value is the folder for revitVer, not the database file inside it.
            Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\TORBEFEN R2\" + revitVer


        Else
            ' When the dbloc file for revitVer is absent, the roaming folder is created, the dbloc
            ' file is written, and the template is copied only if no database exists there, so a
            ' present database is kept.
            If Not File.Exists("C:\ProgramData\PriraVia\Family Browser R2\dbloc" + revitVer + ".txt") Then
                Try
                    If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\TORBEFEN R2\" + revitVer) Then Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\TORBEFEN R2\" + revitVer)

                    Dim SW As StreamWriter
                    SW = New StreamWriter("C:\ProgramData\PriraVia\Family Browser R2\dbloc" + revitVer + ".txt", False)
                    SW.WriteLine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\TORBEFEN R2\" + revitVer)
                    SW.Close()
                Catch ex As Exception

                End Try

                If Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\TORBEFEN R2\" + revitVer & "\FBDB" & revitVer & ".db") Then
                    File.Copy("C:\Program Files\PriraVia\Family Browser r2\FBDB.db", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\TORBEFEN R2\" + revitVer & "\FBDB" & revitVer & ".db", False)
                End If
                Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\TORBEFEN R2\" + revitVer
            Else
                ' With a dbloc file present, its first line names the folder; e.g. revitVer 2016
                ' reads dbloc2016.txt and expects FBDB2016.db in that folder, copying the template
                ' in only when that file is missing.
                Dim SR As New StreamReader("C:\ProgramData\PriraVia\Family Browser R2\dbloc" + revitVer + ".txt")
                ' This local DBLoc shadows the form field, which stays unchanged.
                Dim DBLoc As String = SR.ReadLine
                SR.Close()
                If Not File.Exists(DBLoc & "\FBDB" & revitVer & ".db") Then
                    File.Copy("C:\Program Files\PriraVia\Family Browser r2\FBDB.db", DBLoc & "\FBDB" & revitVer & ".db", True)
                End If
                Return DBLoc
            End If

        End If

    End Function

    Public Function bitmapScaleByWidth(ByVal img As Image, ByVal w As Integer) As Image
        ' The ratio is the target width over the source width and is applied to both sides, so the
        ' height follows proportionally; a w larger than the width enlarges the image.
        Dim scale As Single = w / img.Width
        ' New bitmap
        Dim bm As Bitmap = New Bitmap(img)

        ' CInt rounds each scaled side to the nearest integer, with ties going to the even value.
        Dim b As New Bitmap(CInt(bm.Width * scale), CInt(bm.Height * scale))
        ' Get the graphics context
        Dim g As Graphics = Graphics.FromImage(b)
        ' Draw the original bitmap scaled
        g.DrawImage(bm, 0, 0, b.Width + 1, b.Height + 1)
        ' The graphics context and the intermediate copy are disposed; only the new bitmap b is
        ' returned, and the caller owns it.
        g.Dispose()
        bm.Dispose()
        Return b
    End Function

    Public Function ByteToImage(ByVal imageBytes As Byte()) As Image

        Dim mstream As New System.IO.MemoryStream(imageBytes, 0, imageBytes.Length)
        mstream.Write(imageBytes, 0, imageBytes.Length)
        mstream.Position = 0
        ' The stream is left open; a GDI+ Bitmap made from a stream needs that stream for as long
        ' as the bitmap is used.
        Return New Bitmap(mstream)

    End Function

    ''' <summary>
    ''' Returns True when any Tags row already links this FamilyID to this exact tag text;
    ''' Button1_Click uses it to avoid inserting the same pair twice.
    ''' </summary>
    Private Function checkTagAlreadyAssigned(ByVal rGUID As String, ByVal t As String) As Boolean


        Dim sqlQuery As String = "SELECT FamilyID FROM Tags WHERE FamilyID = @FamilyID AND Tag = @Tag"

        Dim command As SQLiteCommand = New SQLiteCommand
        command.CommandText = sqlQuery
        command.CommandType = CommandType.Text
        command.Connection = sqlConnection1
        command.Parameters.AddWithValue("@FamilyID", rGUID)
        command.Parameters.AddWithValue("@Tag", t)

        Dim reader As SQLiteDataReader = command.ExecuteReader
        If reader.HasRows = True Then
            ' The reader is closed on both branches before returning, so the shared connection is
            ' not left with an open reader.
            reader.Close()
            Return True
        Else
            reader.Close()
            Return False
        End If

    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        If superGridControl1.GetSelectedRows().Count > 0 Then

            For Each gRow As GridRow In superGridControl1.GetSelectedRows()
                ' The token check sits inside the row loop, so with no tokens selected the message
                ' shows on the first row and the handler exits before any insert.
                If TokenEditor1.SelectedTokens.Count > 0 Then
                    For Each token As EditToken In TokenEditor1.SelectedTokens
                        Dim rowGUID As String = gRow.Tag
                        If Not checkTagAlreadyAssigned(rowGUID, token.Value) Then

                            ' Each new Tags row gets a fresh GUID as TagID and the fixed UserName
                            ' Admin.
                            Dim newTagID As String = Guid.NewGuid.ToString
                            Dim sqlQuery2 As String = "INSERT INTO [Tags] ([FamilyID],[Tag],[TagID],[UserName]) VALUES(@FamilyID, @Tag, @TagID, 'Admin')"

                            Dim command2 As SQLiteCommand = New SQLiteCommand
                            command2.CommandText = sqlQuery2
                            command2.CommandType = CommandType.Text
                            command2.Connection = sqlConnection1
                            command2.Parameters.AddWithValue("@FamilyID", rowGUID)
                            command2.Parameters.AddWithValue("@Tag", token.Value)
                            command2.Parameters.AddWithValue("@TagID", newTagID)

                            command2.ExecuteNonQuery()

                        End If
                    Next

                    ' The child panel is rebuilt from the database rather than patched, so it
                    ' shows tags assigned earlier plus the new ones; e.g. a family tagged A, with
                    ' tokens A and B selected, gets only B inserted and then lists A and B.
                    gRow.Rows.Clear()


                    Dim sqlQuery As String = "SELECT Tag FROM Tags WHERE FamilyID = @FamilyID"

                    Dim command As SQLiteCommand = New SQLiteCommand
                    command.CommandText = sqlQuery
                    command.CommandType = CommandType.Text
                    command.Connection = sqlConnection1
                    command.Parameters.AddWithValue("@FamilyID", gRow.Tag)

                    Dim reader As SQLiteDataReader = command.ExecuteReader
                    If reader.HasRows = True Then
                        Dim tagPanel As GridPanel = New GridPanel
                        tagPanel.ShowTreeButtons = False
                        tagPanel.ShowTreeLines = False
                        tagPanel.ShowRowGridIndex = False
                        tagPanel.Caption = New GridCaption()
                        tagPanel.Caption.Text = "Tags"
                        tagPanel.DefaultVisualStyles.CaptionStyles.Default.Alignment = DevComponents.DotNetBar.SuperGrid.Style.Alignment.MiddleLeft
                        Dim tagColumn As GridColumn = New GridColumn("Tag")
                        tagColumn.AutoSizeMode = ColumnAutoSizeMode.Fill
                        tagColumn.ResizeMode = ColumnResizeMode.Proportional
                        tagColumn.AllowEdit = False
                        tagPanel.Columns.Add(tagColumn)
                        Do While reader.Read

                            Dim row2 As Object() = {reader.GetString(0)}
                            tagPanel.Rows.Add(New GridRow(row2))

                        Loop
                        gRow.Rows.Add(tagPanel)

                    End If
                    reader.Close()

                Else
                    MsgBox("No Tags Selected")
                    Exit Sub
                End If


            Next

        Else

            MsgBox("No Rows Selected")

        End If


    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()

    End Sub

    Private Sub CloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub OpenDatabaseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenDatabaseToolStripMenuItem.Click
        OpenFileDialog1.ShowDialog()
        ' File.Exists on FileName decides whether to reload, so an empty name after a cancelled
        ' dialog does nothing.
        If File.Exists(OpenFileDialog1.FileName) Then

            ' The setting is saved before iniTable because openDBConnection builds its connection
            ' string from it, and Form1_Load reopens this file on the next start.
            My.Settings.prevDBFile = OpenFileDialog1.FileName
            My.Settings.Save()
            DBLoc = OpenFileDialog1.FileName
            iniTable()
        End If


    End Sub


End Class

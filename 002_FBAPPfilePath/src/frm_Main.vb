' Lets the user edit the file paths stored in a SQLite family database, using a grid. On load, or
' after a database file is picked, the path kept in application settings is checked.
' BackgroundWorker1 then runs iniTable on the UI thread, which opens the shared sqlConnection1 and
' adds one grid row per Family and Subfolders record, tagging each row with its record ID. Each
' later change to a path cell is written straight back to the matching table by
' SuperGridControl1_CellValueChanged, keyed by that tag. BackgroundWorker2 runs a find-and-replace
' over the path cells, so its results reach the database through the same handler, and the
' connection stays open until the form closes.
Imports DevComponents.DotNetBar
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Security
Imports Microsoft.Win32
Imports System.Text
Imports DevComponents.Editors
Imports DevComponents.Editors.DateTimeAdv
Imports DevComponents.Instrumentation
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar.Rendering
Imports DevComponents.DotNetBar.SuperGrid.Style
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.SQLite


Public Class frm_Main
    Dim revitVer As String = ""
    ''' <summary>
    ''' Path of the database file in use, also shown in the form caption.
    ''' </summary>
    Dim DBLoc As String = ""

    ''' <summary>
    ''' A single connection shared by the grid load and by every cell update, replaced each time
    ''' openDBConnection runs.
    ''' </summary>
    Private sqlConnection1 As SQLiteConnection

    Private Sub frm_Main_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If sqlConnection1 IsNot Nothing Then
            sqlConnection1.Close()
        End If


    End Sub

    Private Sub frm_Main_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The last database picked is restored from settings; an empty or missing path leaves the
        ' grid empty and prompts the user to connect one through LabelItem2.
        DBLoc = My.Settings.prevDBFile


        If Not DBLoc = "" Then
            If Not System.IO.File.Exists(DBLoc) Then
                ProgressBarItem1.Visible = False
                LabelItem1.Text = "CONNECT TO DATABASE FILE"
                Me.Text = "File Path Editor : No DB Found"
                Me.Refresh()
                Exit Sub
            End If
        Else
            ProgressBarItem1.Visible = False
            LabelItem1.Text = "CONNECT TO DATABASE FILE"
            Me.Text = "File Path Editor : No DB Found"
            Me.Refresh()
            Exit Sub
        End If

        Me.Text = "File Path Editor : " & DBLoc

        ' The grid stays hidden while it fills and is shown again by
        ' BackgroundWorker1_RunWorkerCompleted.
        SuperGridControl1.Visible = False
        LabelItem1.Text = "FETCHING DATA"
        ProgressBarItem1.Visible = True
        Me.Refresh()

        BackgroundWorker1.RunWorkerAsync()

    End Sub

    ' Open a connection with the database file
    Sub openDBConnection(ByVal path As String)
        ' Any earlier connection is closed first, so reloading after a new file is picked does not
        ' leave the old one open.
        If sqlConnection1 IsNot Nothing Then
            sqlConnection1.Close()
        End If

        ' The connection string is built from the saved setting, so the setting must already hold
        ' the wanted file; LabelItem2_Click saves it before reloading.
        Dim conString As String = "Data Source=" & My.Settings.prevDBFile
        conString = conString.Replace("\\", "\\\\")

        'Create connection object by using the preceding connection string.
        sqlConnection1 = New SQLiteConnection(conString)

        'Open connection with the database.
        sqlConnection1.Open()
    End Sub

    ''' <summary>
    ''' Fills the grid with four columns (thumbnail, name, path, category) from both tables and
    ''' stores each record's ID in the row Tag, which CellValueChanged uses as the key of its
    ''' UPDATE. Rows are only appended, so the grid must be cleared before a reload.
    ''' </summary>
    Private Sub iniTable()
        openDBConnection(DBLoc)
        Try

            With SuperGridControl1.PrimaryGrid
                .ShowTreeButtons = True
                .ShowTreeLines = False
                .ShowRowGridIndex = True

                .Caption.Text = "Families"

            End With


            Dim primaryGrid1 As GridPanel = Me.SuperGridControl1.PrimaryGrid


            Dim selectQuery As String
            selectQuery = "SELECT FamilyID, FamilyName, FamilyPath, Image, Version, FamilyCat FROM Family"

            Dim selectCommand As SQLiteCommand = New SQLiteCommand
            selectCommand.CommandText = selectQuery
            selectCommand.CommandType = CommandType.Text
            selectCommand.Connection = sqlConnection1

            Dim sqliteDataReader = selectCommand.ExecuteReader



            'Run the select query and get the results into a SQLiteDataReader.
            Dim row As DevComponents.DotNetBar.SuperGrid.GridRow
            If sqliteDataReader.HasRows Then
                While sqliteDataReader.Read()


                    ' A Family record named FB_Folder stands for the live folder: it gets no image
                    ' or category and is labelled "Live Folder", the label CellValueChanged uses
                    ' to choose its table.
                    If Not sqliteDataReader.GetString(1) = "FB_Folder" Then

                        Dim imgByte() As Byte, imgFile As Image = Nothing, fi As FileInfo
                        ' A NULL Image leaves the row without a thumbnail.
                        If Not sqliteDataReader.IsDBNull(3) Then
                            imgByte = sqliteDataReader.Item(3)
                            imgFile = ByteToImage(imgByte)
                            ' Thumbnails are scaled to 25 pixels wide to fit the row.
                            imgFile = bitmapScaleByWidth(imgFile, 25)
                        End If
                        fi = New IO.FileInfo(sqliteDataReader.GetString(2))

                        Dim tempVer As String = Nothing
                        Try
                            If Not sqliteDataReader.GetString(4) Is Nothing Then
                                tempVer = sqliteDataReader.GetString(4)
                            End If

                        Catch ex As Exception
                        End Try

                        Dim FamRow() As Object


                        ' A .rvt row shows the full file path, while any other file shows only its
                        ' folder, so C:\Lib\Door.rfa appears as C:\Lib; CellValueChanged adds the
                        ' family name back to the edited folder when saving.
                        If fi.Extension.ToLower = ".rvt" Then
                            FamRow = {imgFile, sqliteDataReader.GetString(1), fi.FullName, sqliteDataReader.GetValue(5)}
                        Else
                            FamRow = {imgFile, sqliteDataReader.GetString(1), fi.DirectoryName, sqliteDataReader.GetValue(5)}
                        End If

                        primaryGrid1.Rows.Add(New GridRow(FamRow))
                        row = primaryGrid1.Rows.Last
                        ' The record ID is kept in the Tag for later updates.
                        row.Tag = sqliteDataReader.GetValue(0)
                    Else
                        Dim FamRow() As Object = {Nothing, "Live Folder", sqliteDataReader.GetString(2), ""}
                        primaryGrid1.Rows.Add(New GridRow(FamRow))
                        row = primaryGrid1.Rows.Last
                        row.Tag = sqliteDataReader.GetValue(0)
                    End If

                End While
            End If
            sqliteDataReader.Close()

            '*****************************************************
            '**** Sub Folder 
            '**** 

            selectQuery = "SELECT SubFolderID, TabID, ParantID, SubFolderPath, SubFolderName FROM Subfolders"


            selectCommand = New SQLiteCommand
            selectCommand.CommandText = selectQuery
            selectCommand.CommandType = CommandType.Text
            selectCommand.Connection = sqlConnection1

            sqliteDataReader = selectCommand.ExecuteReader

            If sqliteDataReader.HasRows Then
                While sqliteDataReader.Read()
                    ' Subfolder rows are labelled "Sub Folder" so their edits go to the Subfolders
                    ' table; like the live folder they carry no image or category.
                    Dim FamRow() As Object = {Nothing, "Sub Folder", sqliteDataReader.GetString(3), ""}
                    primaryGrid1.Rows.Add(New GridRow(FamRow))
                    row = primaryGrid1.Rows.Last
                    row.Tag = sqliteDataReader.GetValue(0)
                End While
            End If
            sqliteDataReader.Close()

            '*****************************************************
            '**** End Sub Folder 
            '**** 

        Catch ex As Exception
            ' Any failure inside the Try is reported in message boxes, and rows added before it
            ' stay in the grid.
            MsgBox(ex.Message.ToString())
            MsgBox(ex.StackTrace.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Scales proportionally to the width w: a 100x60 image with w = 25 gives a factor of 0.25 and
    ''' a new 25x15 bitmap, and the intermediate copy is disposed.
    ''' </summary>
    Public Function bitmapScaleByWidth(img As Image, w As Integer) As Image
        Dim scaleByWidth As Single = (w / img.Width)

        Dim bm = New Bitmap(img)
        Dim resized_Bm = New Bitmap(CInt(Math.Round(bm.Width * scaleByWidth)), CInt(Math.Round(bm.Height * scaleByWidth)))

        Dim g As Graphics
        g = Graphics.FromImage(resized_Bm)
        g.DrawImage(bm, 0, 0, resized_Bm.Width + 1, resized_Bm.Height + 1)
        g.Dispose()
        bm.Dispose()

        Return resized_Bm
    End Function

    ''' <summary>
    ''' Decodes stored image bytes into a Bitmap; the stream is left open, since GDI+ needs a
    ''' Bitmap's source stream for the bitmap's lifetime.
    ''' </summary>
    Public Function ByteToImage(imageBytes() As Byte) As Image

        Dim MS As System.IO.MemoryStream = New System.IO.MemoryStream(imageBytes, 0, imageBytes.Length)

        MS.Write(imageBytes, 0, imageBytes.Length)
        MS.Position = 0
        Return New Bitmap(MS)
    End Function

    Private Sub ButtonX2_Click(sender As Object, e As EventArgs) Handles ButtonX2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Starts the find-and-replace on the path column; the label and progress bar are reset by
    ''' BackgroundWorker2_RunWorkerCompleted.
    ''' </summary>
    Private Sub ButtonX1_Click(sender As Object, e As EventArgs) Handles ButtonX1.Click

        LabelItem1.Text = "MODIFIYING DATA"

        ProgressBarItem1.Visible = True
        Me.Refresh()
        BackgroundWorker2.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Writes an edited path back to the database, with column 1 choosing the target. "Live Folder"
    ''' rows update Family, "Sub Folder" rows update Subfolders, and other rows update Family. For
    ''' other rows, a path not ending in .rvt gets the family name appended, because the grid shows
    ''' only its folder: with folder C:\New and name Door, the stored path becomes C:\New\Door.
    ''' </summary>
    Private Sub SuperGridControl1_CellValueChanged(sender As Object, e As GridCellValueChangedEventArgs) Handles SuperGridControl1.CellValueChanged
        Try
            Dim grp As String = CType(e.GridCell.GridRow.Cells(1).Value, String)

            Dim FilePath As String = CType(e.GridCell.GridRow.Cells(2).Value, String)


            Dim queryString As String = ""
            Dim newPath As String = e.GridCell.Value.ToString

            If grp = "Live Folder" Then
                queryString = "Update Family SET FamilyPath = @path WHERE FamilyID = @id"
            ElseIf grp = "Sub Folder" Then
                queryString = "Update SubFolders SET SubFolderPath = @path WHERE SubFolderID = @id"
            Else

                If FilePath.ToLower.EndsWith(".rvt") Then
                    queryString = "Update Family SET FamilyPath = @path WHERE FamilyID = @id"
                Else
                    queryString = "Update Family SET FamilyPath = @path WHERE FamilyID = @id"
                    newPath = newPath & "\" & grp

                End If
            End If


            Dim updateQuery1 As SQLiteCommand = New SQLiteCommand
            updateQuery1.CommandText = queryString
            updateQuery1.CommandType = CommandType.Text
            updateQuery1.Connection = sqlConnection1
            updateQuery1.Parameters.AddWithValue("@path", newPath)
            ' The row Tag set in iniTable holds the record ID used as the key.
            updateQuery1.Parameters.AddWithValue("@id", e.GridCell.GridRow.Tag)

            ' Every cell change is written at once, including changes made by find-and-replace.
            ' A failed write is shown, as the grid keeps the new value.
            updateQuery1.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.Message.ToString())
        End Try

    End Sub

    Private Sub MetroShell1_Click(sender As Object, e As EventArgs) Handles MetroShell1.Click

    End Sub

    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' The grid is filled on the UI thread that owns it.
        SuperGridControl1.Invoke(New MethodInvoker(AddressOf iniTable))

    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        SuperGridControl1.Visible = True
        ' A failure to open the connection, which iniTable does before its Try block, arrives here
        ' as e.Error; GetBaseException unwraps the exception rethrown through Invoke.
        LabelItem1.Text = If(e.Error Is Nothing, "READY", e.Error.GetBaseException().Message)
        ProgressBarItem1.Visible = False
        ProgressBarItem1.Refresh()


        LabelItem1.Refresh()

        Me.Text = "File Path Editor : " & DBLoc
        Me.Refresh()
    End Sub

    Private Sub BackgroundWorker2_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        ' The text boxes and the grid are read and changed on the UI thread that owns them.
        If SuperGridControl1.InvokeRequired Then
            ' On the worker thread the handler re-runs itself on the UI thread and returns, so the
            ' body below runs only on the UI thread.
            SuperGridControl1.Invoke(New System.ComponentModel.DoWorkEventHandler(AddressOf BackgroundWorker2_DoWork), sender, e)
            Return
        End If
        Dim grid = SuperGridControl1.PrimaryGrid
        ' With no rows selected, every row is searched; otherwise only the selected rows are.
        If grid.GetSelectedRows.Count = 0 Then

            Dim row As GridRow

            For Each row In grid.Rows
                ' An empty Find text matches every row, and String.Replace throws on it. The
                ' worker then stops, and RunWorkerCompleted shows the error.
                If row.Cells(2).Value.ToString.Contains(TextBoxX1.Text) Then
                    ' Every occurrence in the path is replaced: finding C:\Old and replacing with
                    ' D:\New turns C:\Old\Doors into D:\New\Doors.
                    row.Cells(2).Value = row.Cells(2).Value.replace(TextBoxX1.Text, TextBoxX2.Text)
                End If
            Next
        Else
            Dim row As GridRow
            For Each row In grid.GetSelectedRows
                If row.Cells(2).Value.ToString.Contains(TextBoxX1.Text) Then
                    row.Cells(2).Value = row.Cells(2).Value.replace(TextBoxX1.Text, TextBoxX2.Text)
                End If
            Next
        End If
    End Sub

    Private Sub BackgroundWorker2_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted
        LabelItem1.Text = If(e.Error Is Nothing, "READY", e.Error.GetBaseException().Message)
        ProgressBarItem1.Visible = False
        ProgressBarItem1.Refresh()


        LabelItem1.Refresh()

        Me.Refresh()
    End Sub

    Private Sub MetroAppButton1_Click(sender As Object, e As EventArgs) Handles MetroAppButton1.Click

    End Sub

    Private Sub LabelItem2_Click(sender As Object, e As EventArgs) Handles LabelItem2.Click
        OpenFileDialog1.ShowDialog()


        If System.IO.File.Exists(OpenFileDialog1.FileName) Then
            ' The setting is saved before the reload because openDBConnection builds its
            ' connection string from it.
            My.Settings.prevDBFile = OpenFileDialog1.FileName
            My.Settings.Save()
            DBLoc = OpenFileDialog1.FileName

            Dim grid = SuperGridControl1.PrimaryGrid
            ' Old rows are cleared because iniTable only appends.
            grid.Rows.Clear()

            SuperGridControl1.Visible = False
            LabelItem1.Text = "FETCHING DATA"
            ProgressBarItem1.Visible = True
            Me.Refresh()

            BackgroundWorker1.RunWorkerAsync()
        End If
    End Sub

    Private Sub MetroShell1_HelpButtonClick(sender As Object, e As EventArgs) Handles MetroShell1.HelpButtonClick
        System.Diagnostics.Process.Start("http://www.help.example/Family_Browser:User_Guide#File_Pather")
    End Sub
End Class

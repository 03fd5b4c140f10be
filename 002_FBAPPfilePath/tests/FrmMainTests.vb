Imports DevComponents.DotNetBar.SuperGrid
Imports FBAPP_filePath
Imports Xunit

Public Class FrmMainTests
    ''' <summary>
    ''' FamilyID of Door01 in the database built from FBDB.sql; the first loaded row must carry it
    ''' as its Tag, and the edit tests read its stored path back by it.
    ''' </summary>
    Private Const DoorID = "8c2e5a10-0001-4a6b-9d1e-000000000001"
    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so each test gets its own fresh
    ''' temporary database file.
    ''' </summary>
    Private ReadOnly database As String = NewDatabase()

    Private Function StartWith(file As String) As frm_Main
        ' The saved setting is written before ShowForm creates the form, so the form starts with
        ' this file as its saved database. The setting is shared by the whole process, and the
        ' assembly attribute in FormTestHelpers runs tests one at a time.
        Global.FBAPP_filePath.My.MySettings.Default.prevDBFile = file
        Return ShowForm(Of frm_Main)()
    End Function

    Private Function StartLoaded() As frm_Main
        Dim form = StartWith(database)
        ' Loading finishes when the status label reads READY; PumpUntil throws a TimeoutException
        ' if that takes more than 30 seconds.
        PumpUntil(Function() form.LabelItem1.Text = "READY")
        Return form
    End Function

    Private Function PathOf(table As String, key As String, id As String) As String
        ' Family rows keep their path in FamilyPath, and Subfolders rows keep theirs in
        ' SubFolderPath. Only the id is bound; table and key are pasted into the SQL. Single
        ' throws unless exactly one row matches.
        Dim column = If(table = "Family", "FamilyPath", "SubFolderPath")
        Return Query(database, "SELECT " & column & " FROM " & table & " WHERE " & key & " = @id", id).Single()
    End Function

    <Fact>
    Public Sub StartsWithoutSavedDatabaseAskingForOne()
        ' Both an empty setting and a path to a file that does not exist must leave the form
        ' asking for a database, with an empty grid.
        For Each saved In {"", "/nowhere/missing.db"}
            Using form = StartWith(saved)
                Assert.Equal("CONNECT TO DATABASE FILE", form.LabelItem1.Text)
                Assert.Equal("File Path Editor : No DB Found", form.Text)
                Assert.Empty(FindGrid(form).PrimaryGrid.Rows)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub LoadsFamiliesLiveFolderAndSubFolders()
        Using form = StartLoaded()
            Dim grid = FindGrid(form)
            Assert.Equal("File Path Editor : " & database, form.Text)
            Assert.True(grid.Visible)
            ' The four families come first, then Live Folder (itself the Family row …0005, as the
            ' edit test shows), then the two subfolders. For families this is FamilyID order.
            Assert.Equal({"Door01", "Window01", "Office", "Chair01", "Live Folder", "Sub Folder", "Sub Folder"}, Column(grid, 1))
            ' An .rfa family shows only the folder of its stored path: Door01 is stored as
            ' '/families/Doors/Door01.rfa', as the Go test reads back, but it shows
            ' '/families/Doors'. The .rvt project shows its full path.
            Assert.Equal({"/families/Doors", "/families/Windows", "/projects/Office.rvt", "/families/Furniture", "/families",
                          "/families/Doors/Interior", "/families/Windows/Casement"}, Column(grid, 2))
            Assert.Equal({"Doors", "Windows", "Project", "Furniture", "", "", ""}, Column(grid, 3))
            Dim thumbnail = DirectCast(grid.PrimaryGrid.Rows.Cast(Of GridRow)().First().Cells(0).Value, Image)
            ' The stored thumbnail must come out as a 25 by 19 pixel image in cell 0.
            Assert.Equal(New Size(25, 19), thumbnail.Size)
            Assert.Equal(DoorID, grid.PrimaryGrid.Rows.Cast(Of GridRow)().First().Tag)
        End Using
    End Sub

    <Fact>
    Public Sub LoadsPastAFamilyWithoutThumbnail()
        ' Lamp01 has a NULL Image column, so there is no thumbnail to build for it.
        Query(database, "INSERT INTO Family VALUES ('8c2e5a10-0006-4a6b-9d1e-000000000006', 'Lamp01', '/families/Lights/Lamp01.rfa', NULL, NULL, 'Lighting')")
        Dim form As frm_Main = Nothing
        ' done is already true, so the wait happens inside StartLoaded, with the timer closing any
        ' box shown meanwhile. No box is expected for the missing thumbnail.
        Assert.Empty(AnswerMessageBoxes(Sub() form = StartLoaded(), Function() True))
        Using form
            Dim grid = FindGrid(form)
            ' Lamp01 (…0006) comes after Live Folder (…0005) and before the subfolders, so the
            ' load went on past the missing image.
            Assert.Equal({"Door01", "Window01", "Office", "Chair01", "Live Folder", "Lamp01", "Sub Folder", "Sub Folder"}, Column(grid, 1))
            ' Column renders a cell whose value is Nothing as "<Nothing>", so Lamp01's cell 0 is
            ' left empty.
            Assert.Equal("<Nothing>", Column(grid, 0)(5))
        End Using
    End Sub

    <Fact>
    Public Sub LoadErrorsAreShown()
        ' The file is overwritten with 4096 bytes that are not a SQLite database, so opening it
        ' fails and the error must reach a message box.
        IO.File.WriteAllBytes(database, Enumerable.Repeat(CByte(1), 4096).ToArray())
        Dim texts = AnswerMessageBoxes(Sub() StartLoaded().Dispose(), Function() True)
        Assert.StartsWith("file is not a database", texts(0))
        ' A ';' in the file name splits the "Data Source=" connection string. That error must end
        ' up in the status label, not in a box.
        Dim semicolon = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ";.db")
        IO.File.Copy(NewDatabase(), semicolon)
        Using form = StartWith(semicolon)
            ' The label leaves FETCHING DATA when loading has ended, whether it worked or not.
            PumpUntil(Function() form.LabelItem1.Text <> "FETCHING DATA")
            Assert.Contains("ConnectionString", form.LabelItem1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub EditedPathIsStoredByTheRowKind()
        Using form = StartLoaded()
            Dim rows = FindGrid(form).PrimaryGrid.Rows.Cast(Of GridRow)().ToList()
            ' Setting Value raises the grid's CellValueChanged. The asserts follow at once, so the
            ' form must write the change before the setter returns.
            rows(0).Cells(2).Value = "/library/Doors"
            rows(2).Cells(2).Value = "/archive/Office.rvt"
            rows(4).Cells(2).Value = "/library"
            rows(5).Cells(2).Value = "/library/Doors/Interior"
            ' For an .rfa family the typed folder is stored with a backslash and the family name,
            ' and the old extension is not kept. Here '/library/Doors' becomes
            ' '/library/Doors\Door01'.
            Assert.Equal("/library/Doors\Door01", PathOf("Family", "FamilyID", DoorID))
            ' The .rvt project (…0003) and Live Folder (…0005) are stored exactly as typed.
            Assert.Equal("/archive/Office.rvt", PathOf("Family", "FamilyID", "8c2e5a10-0003-4a6b-9d1e-000000000003"))
            Assert.Equal("/library", PathOf("Family", "FamilyID", "8c2e5a10-0005-4a6b-9d1e-000000000005"))
            ' A subfolder row's edit goes to the Subfolders table, not to Family.
            Assert.Equal("/library/Doors/Interior", PathOf("Subfolders", "SubFolderID", "5b1d0c20-0001-4e2a-8f3b-000000000001"))
        End Using
    End Sub

    <Fact>
    Public Sub EditedUpperCaseRvtPathIsStoredAsTyped()
        ' Tower copies Office's Image, so it loads like Office, but its extension is upper case.
        Query(database, "INSERT INTO Family SELECT '8c2e5a10-0007-4a6b-9d1e-000000000007', 'Tower', '/projects/Tower.RVT', Image, '2020', 'Project' FROM Family WHERE FamilyName = 'Office'")
        Using form = StartLoaded()
            Dim tower = FindGrid(form).PrimaryGrid.Rows.Cast(Of GridRow)().Single(Function(r) r.Cells(1).Value = "Tower")
            tower.Cells(2).Value = "/archive/Tower.RVT"
            ' The upper-case .RVT path must be stored as typed, as for .rvt, not rebuilt from
            ' folder and name.
            Assert.Equal("/archive/Tower.RVT", PathOf("Family", "FamilyID", "8c2e5a10-0007-4a6b-9d1e-000000000007"))
        End Using
    End Sub

    <Fact>
    Public Sub FailedWritesAreShown()
        ' The trigger aborts every update of Family with the message 'refused'.
        Query(database, "CREATE TRIGGER Refuse BEFORE UPDATE ON Family BEGIN SELECT RAISE(ABORT, 'refused'); END")
        Using form = StartLoaded()
            Dim rows = FindGrid(form).PrimaryGrid.Rows.Cast(Of GridRow)().ToList()
            ' A failed cell edit must show exactly one message box, and that box holds the
            ' database error.
            Assert.Contains("refused", Assert.Single(AnswerMessageBoxes(Sub() rows(0).Cells(2).Value = "/library/Doors", Function() True)))
            rows(1).IsSelected = True
            ' A failed Go on a selected row must also show exactly one box, and the status must
            ' still come back to READY.
            Assert.Contains("refused", Assert.Single(AnswerMessageBoxes(Sub() ReplaceWithGo(form), Function() True)))
        End Using
    End Sub

    Private Sub ReplaceWithGo(form As frm_Main)
        ' Go replaces the text of TextBoxX1 with the text of TextBoxX2 in the path column: here
        ' '/families' becomes '/lib'.
        form.TextBoxX1.Text = "/families"
        form.TextBoxX2.Text = "/lib"
        form.ButtonX1.PerformClick()
        ' ButtonX1 hands the work off and READY marks its end, so callers can read the results
        ' only after this wait.
        PumpUntil(Function() form.LabelItem1.Text = "READY")
    End Sub

    <Fact>
    Public Sub GoReplacesInSelectedRowsOnly()
        Using form = StartLoaded()
            Dim grid = FindGrid(form)
            Dim rows = grid.PrimaryGrid.Rows.Cast(Of GridRow)().ToList()
            rows(1).IsSelected = True
            rows(5).IsSelected = True
            ReplaceWithGo(form)
            ' Only Window01 (row 1) and the Interior subfolder (row 5) change; the unselected rows
            ' keep '/families'.
            Assert.Equal({"/families/Doors", "/lib/Windows", "/projects/Office.rvt", "/families/Furniture", "/families",
                          "/lib/Doors/Interior", "/families/Windows/Casement"}, Column(grid, 2))
            ' A replaced family path is stored as folder, backslash and name, as with a hand edit.
            Assert.Equal("/lib/Windows\Window01", PathOf("Family", "FamilyID", "8c2e5a10-0002-4a6b-9d1e-000000000002"))
            ' The unselected Door01 keeps its stored path untouched, including the .rfa file name.
            Assert.Equal("/families/Doors/Door01.rfa", PathOf("Family", "FamilyID", DoorID))
            Assert.Equal("/lib/Doors/Interior", PathOf("Subfolders", "SubFolderID", "5b1d0c20-0001-4e2a-8f3b-000000000001"))
        End Using
    End Sub

    <Fact>
    Public Sub GoReplacesInEveryRowWhenNoneIsSelected()
        Using form = StartLoaded()
            ReplaceWithGo(form)
            ' With no selection every row is replaced. Office's '/projects/Office.rvt' does not
            ' contain '/families', so it stays as it was.
            Assert.Equal({"/lib/Doors", "/lib/Windows", "/projects/Office.rvt", "/lib/Furniture", "/lib",
                          "/lib/Doors/Interior", "/lib/Windows/Casement"}, Column(FindGrid(form), 2))
            ' The five Family rows in FamilyID order, with Live Folder stored as plain '/lib'.
            Assert.Equal({"/lib/Doors\Door01", "/lib/Windows\Window01", "/projects/Office.rvt", "/lib/Furniture\Chair01", "/lib"},
                         Query(database, "SELECT FamilyPath FROM Family ORDER BY FamilyID"))
            Assert.Equal({"/lib/Doors/Interior", "/lib/Windows/Casement"}, Query(database, "SELECT SubFolderPath FROM Subfolders ORDER BY SubFolderID"))
        End Using
    End Sub

    <Fact>
    Public Sub ClosingClosesTheConnection()
        ' Not in a Using block: the close button disposes the form itself.
        Dim form = StartLoaded()
        Dim connection = ConnectionOf(form)
        form.ButtonX2.PerformClick()
        Assert.True(form.IsDisposed)
        ' The connection read from sqlConnection1 before closing must be Closed once the form is
        ' gone.
        Assert.Equal(ConnectionState.Closed, connection.State)
    End Sub
End Class

Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.SuperGrid
Imports MultipleTags
Imports Xunit

''' <summary>
''' The Multi Tagger Editor (frm_Main) and the Tags Editor (Form1) on a database made from
''' stubs/FBDB.sql.
''' </summary>
Public Class TaggerTests
    ''' <summary>
    ''' FamilyIDs of Door01 and Office, the two rows that EnterTags selects.
    ''' </summary>
    Private Const DoorID = "8c2e5a10-0001-4a6b-9d1e-000000000001"
    Private Const OfficeID = "8c2e5a10-0003-4a6b-9d1e-000000000003"
    ''' <summary>
    ''' A new instance per test gives each test its own fresh database.
    ''' </summary>
    Private ReadOnly database As String = NewDatabase()

    Private Function Start(Of T As {Form, New})(file As String) As T
        ' The setting is written before the form is built, so the form opens this file. The same
        ' helper starts both frm_Main and Form1.
        Global.MultipleTags.My.MySettings.Default.prevDBFile = file
        Return ShowForm(Of T)()
    End Function

    Private Function StartMain() As frm_Main
        Dim form = Start(Of frm_Main)(database)
        ' frm_Main loads in the background, with READY as the sign it is done. Form1 is checked
        ' right after Start with no wait, so its load must be complete once Show returns.
        PumpUntil(Function() form.LabelItem1.Text = "READY")
        Return form
    End Function

    Private Shared Function TagsPanel(row As GridRow) As List(Of String)
        ' A row's tags sit in at most one child panel; SingleOrDefault throws if there are more.
        ' No panel means the row has no tags.
        Dim panel = row.Rows.Cast(Of GridPanel)().SingleOrDefault()
        If panel Is Nothing Then Return New List(Of String)
        Assert.Equal("Tags", panel.Caption.Text)
        Return panel.Rows.Cast(Of GridRow)().Select(Function(r) CStr(r.Cells(0).Value)).ToList()
    End Function

    Private Sub AssertLoaded(form As Form, tokens As TokenEditor)
        Dim grid = FindGrid(form)
        Dim rows = grid.PrimaryGrid.Rows.Cast(Of GridRow)().ToList()
        Assert.Equal({"Door01", "Window01", "Office", "Chair01"}, Column(grid, 1))
        ' Unlike the path editor, every row here, Office included, shows only the folder of its
        ' path.
        Assert.Equal({"/families/Doors", "/families/Windows", "/projects", "/families/Furniture"}, Column(grid, 2))
        ' Window01 has no value in column 4, rendered as "<Nothing>".
        Assert.Equal({"2016", "<Nothing>", "2017", "2016"}, Column(grid, 4))
        Assert.Equal({"Door", "Interior"}, TagsPanel(rows(0)))
        Assert.Empty(TagsPanel(rows(2)))
        ' The token choices are the tags found in the database, each only once, in alphabetical
        ' order.
        Assert.Equal({"Door", "Interior", "Window"}, tokens.Tokens.Select(Function(t) t.Value))
    End Sub

    ''' <summary>
    ''' Selects Door01 and Office, and enters the existing tag Door and the new tag Review.
    ''' </summary>
    Private Shared Sub EnterTags(form As Form, tokens As TokenEditor)
        Dim rows = FindGrid(form).PrimaryGrid.Rows.Cast(Of GridRow)().ToList()
        rows(0).IsSelected = True
        rows(2).IsSelected = True
        ' Door is one of the existing choices; Review is not among Tokens, so it is a new tag.
        tokens.SelectedTokens.Add(tokens.Tokens.First(Function(t) t.Value = "Door"))
        tokens.SelectedTokens.Add(New EditToken("Review"))
    End Sub

    Private Sub AssertTagsAdded(form As Form)
        Dim rows = FindGrid(form).PrimaryGrid.Rows.Cast(Of GridRow)().ToList()
        ' Door01 already had Door, so adding it again must not make a second Door row; only Review
        ' is added.
        Assert.Equal({"Door", "Interior", "Review"}, TagsPanel(rows(0)))
        Assert.Equal({"Door", "Review"}, TagsPanel(rows(2)))
        Assert.Equal({"Door", "Interior", "Review"}, Query(database, "SELECT Tag FROM Tags WHERE FamilyID = @id ORDER BY Tag", DoorID))
        ' Office had no tags. It gets both, each saved with UserName Admin.
        Assert.Equal({"Admin|Door", "Admin|Review"}, Query(database, "SELECT UserName || '|' || Tag FROM Tags WHERE FamilyID = @id ORDER BY Tag", OfficeID))
        ' Each added tag row gets its own TagID: two rows give two distinct ids.
        Assert.Equal(2, Query(database, "SELECT DISTINCT TagID FROM Tags WHERE FamilyID = @id", OfficeID).Count)
    End Sub

    <Fact>
    Public Sub MainStartsWithoutSavedDatabaseAskingForOne()
        ' Only the empty setting is tried here.
        Using form = Start(Of frm_Main)("")
            Assert.Equal("CONNECT TO DATABASE FILE", form.LabelItem1.Text)
            Assert.Equal("Multi Tagger Editor : No DB Found", form.Text)
        End Using
    End Sub

    <Fact>
    Public Sub MainLoadsFamiliesWithTagsAndTagChoices()
        Using form = StartMain()
            Assert.Equal("Multi Tagger Editor : " & database, form.Text)
            AssertLoaded(form, form.TokenEditor1)
        End Using
    End Sub

    ''' <summary>
    ''' Whether the grid draws its rows: its caption bar is painted at the top.
    ''' </summary>
    Private Shared Function Drawn(form As Form) As Boolean
        Dim grid = FindGrid(form)
        Using picture As New Bitmap(grid.Width, grid.Height)
            grid.DrawToBitmap(picture, New Rectangle(Point.Empty, grid.Size))
            ' In the stub grid a panel with a caption fills its top 22 pixels with
            ' SystemColors.ControlDark, and OnPaint draws nothing while BeginUpdate is in force.
            ' So this pixel shows that colour only if the grid is really painting.
            Return picture.GetPixel(5, 5).ToArgb() = SystemColors.ControlDark.ToArgb()
        End Using
    End Function

    <Fact>
    Public Sub BothWindowsLoadPastAMissingThumbnailAndShowALoadError()
        Query(database, "INSERT INTO Family VALUES ('8c2e5a10-0006-4a6b-9d1e-000000000006', 'Lamp01', '/families/Lights/Lamp01.rfa', NULL, NULL, 'Lighting')")
        ' Sketch has a NULL path as well as a NULL Image.
        Query(database, "INSERT INTO Family VALUES ('8c2e5a10-0007-4a6b-9d1e-000000000007', 'Sketch', NULL, NULL, NULL, 'Generic')")
        Dim main As frm_Main = Nothing, tags As Form1 = Nothing
        ' done is already true, so each window's load happens inside the action while its boxes
        ' are closed.
        Dim texts = AnswerMessageBoxes(Sub() main = StartMain(), Function() True)
        texts.AddRange(AnswerMessageBoxes(Sub() tags = Start(Of Form1)(database), Function() True))
        ' Two boxes per window; only the first of each pair is checked, and each starts with the
        ' cast error.
        Assert.Equal(4, texts.Count)
        Assert.StartsWith("Specified cast is not valid.", texts(0))
        Assert.StartsWith("Specified cast is not valid.", texts(2))
        For Each form As Form In {main, tags}
            Using form
                ' Sketch is not among the rows, and Lamp01 is.
                Assert.Equal({"Door01", "Window01", "Office", "Chair01", "Lamp01"}, Column(FindGrid(form), 1))
                ' After the load errors the grid must still paint, so no update block begun for
                ' the load may be left open.
                Assert.True(Drawn(form))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub MainAddsEachNewTagToSelectedRowsOnce()
        Using form = StartMain()
            EnterTags(form, form.TokenEditor1)
            form.ButtonX1.PerformClick()
            PumpUntil(Function() form.LabelItem1.Text = "READY")
            AssertTagsAdded(form)
        End Using
    End Sub

    <Fact>
    Public Sub MainAddsNothingWithoutRowsOrTags()
        Using form = StartMain()
            ' The tags as they stand before, compared at the end to show that neither refused
            ' click wrote anything.
            Dim before = Query(database, "SELECT FamilyID || Tag FROM Tags")
            Dim click = Sub() form.ButtonX1.PerformClick()
            Dim ready = Function() form.LabelItem1.Text = "READY"
            form.TokenEditor1.SelectedTokens.Add(New EditToken("Review"))
            ' A tag with no selected row gives one box, "No Rows Selected", and the status still
            ' returns to READY.
            Assert.Equal({"No Rows Selected"}, AnswerMessageBoxes(click, ready))
            form.TokenEditor1.SelectedTokens.Clear()
            FindGrid(form).PrimaryGrid.Rows.Cast(Of GridRow)().First().IsSelected = True
            ' A selected row with no tags gives one box, "No Tags Selected".
            Assert.Equal({"No Tags Selected"}, AnswerMessageBoxes(click, ready))
            Assert.Equal(before, Query(database, "SELECT FamilyID || Tag FROM Tags"))
        End Using
    End Sub

    <Fact>
    Public Sub MainClosingClosesTheConnection()
        Dim form = StartMain()
        ' The connection is read before closing, because the form is disposed afterwards.
        Dim connection = ConnectionOf(form)
        form.ButtonX2.PerformClick()
        Assert.True(form.IsDisposed)
        Assert.Equal(ConnectionState.Closed, connection.State)
    End Sub

    <Fact>
    Public Sub TagsEditorLoadsAndAddsTagsToSelectedRows()
        Using form = Start(Of Form1)(database)
            Assert.Equal("Tags Editor : " & database, form.Text)
            AssertLoaded(form, form.TokenEditor1)
            EnterTags(form, form.TokenEditor1)
            ' Button1 on Form1 is checked at once, without waiting for READY, so its writes must
            ' be done before the click returns.
            form.Button1.PerformClick()
            AssertTagsAdded(form)
        End Using
    End Sub

    <Fact>
    Public Sub TagsEditorOpensAnotherDatabase()
        Dim second = NewDatabase()
        ' Only the second database gets Seating, for FamilyID …0004.
        Query(second, "INSERT INTO Tags VALUES ('8c2e5a10-0004-4a6b-9d1e-000000000004', 'Seating', '7a3f9e30-0005-4c5d-a6e7-000000000005', 'Admin')")
        Using form = Start(Of Form1)(database), timer As New System.Windows.Forms.Timer With {.Interval = 100}
            ' The file dialog is closed as it opens, and keeps the file name given to it.
            form.OpenFileDialog1.FileName = second
            AddHandler timer.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList().ForEach(Sub(f) f.Close())
            timer.Start()
            ' PerformClick returns only after the dialog closes and the other database has been
            ' opened.
            form.OpenDatabaseToolStripMenuItem.PerformClick()
            Assert.Equal("Tags Editor : " & second, form.Text)
            ' The choices now come from the second file, so Seating is among them.
            Assert.Equal({"Door", "Interior", "Seating", "Window"}, form.TokenEditor1.Tokens.Select(Function(t) t.Value))
        End Using
    End Sub

    <Fact>
    Public Sub TagsEditorClosesFromButtonAndMenu()
        Dim form = Start(Of Form1)(database)
        ' The close button and the Close menu item must each dispose the form. Each is tried on a
        ' new form.
        form.Button2.PerformClick()
        Assert.True(form.IsDisposed)
        form = Start(Of Form1)(database)
        form.CloseToolStripMenuItem.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub
End Class

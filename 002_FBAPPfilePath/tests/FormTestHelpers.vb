Imports System.Data.SQLite
Imports System.IO
Imports System.Threading
Imports DevComponents.DotNetBar.SuperGrid
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the form tests share: a fresh database made from stubs/FBDB.sql, a form shown as the
''' program shows it, and the UI thread pumped until its workers are done.
''' </summary>
Public Module FormTestHelpers
    Public Function NewDatabase() As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".db")
        Using connection As New SQLiteConnection("Data Source=" & path)
            connection.Open()
            Using command As New SQLiteCommand(File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FBDB.sql")), connection)
                command.ExecuteNonQuery()
            End Using
        End Using
        Return path
    End Function

    ''' <summary>
    ''' The first column of each row that the query gives, as text; id, when given, is bound to @id.
    ''' </summary>
    Public Function Query(database As String, sql As String, Optional id As String = Nothing) As List(Of String)
        Dim values As New List(Of String)
        Using connection As New SQLiteConnection("Data Source=" & database)
            connection.Open()
            Dim command As New SQLiteCommand(sql, connection)
            If id IsNot Nothing Then command.Parameters.AddWithValue("@id", id)
            Using reader = command.ExecuteReader()
                While reader.Read()
                    values.Add(reader.GetValue(0).ToString())
                End While
            End Using
        End Using
        Return values
    End Function

    Public Function ShowForm(Of T As {Form, New})() As T
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        ' Controls used off their own thread throw, as under a debugger.
        Control.CheckForIllegalCrossThreadCalls = True
        Dim form As New T
        form.Show()
        Return form
    End Function

    Public Sub PumpUntil(condition As Func(Of Boolean))
        Dim limit = DateTime.Now.AddSeconds(30)
        While Not condition()
            If DateTime.Now > limit Then Throw New TimeoutException("The form did not get there in time.")
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Runs action, then pumps until done; every message box shown meanwhile, on this thread or on
    ''' a worker's, is closed. Gives the texts of the message boxes.
    ''' </summary>
    Public Function AnswerMessageBoxes(action As Action, done As Func(Of Boolean)) As List(Of String)
        Dim texts As New List(Of String)
        Using timer As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Tag Is Nothing).ToList()
                                           box.Tag = "answered"
                                           texts.Add(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                                           box.BeginInvoke(New MethodInvoker(AddressOf box.Close))
                                       Next
                                   End Sub
            timer.Start()
            action()
            PumpUntil(done)
        End Using
        Return texts
    End Function

    ''' <summary>
    ''' The connection that the form holds in its field sqlConnection1.
    ''' </summary>
    Public Function ConnectionOf(form As Form) As SQLiteConnection
        Return form.GetType().GetField("sqlConnection1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form)
    End Function

    Public Function FindGrid(form As Form) As SuperGridControl
        Return DirectCast(form.Controls.Find("SuperGridControl1", True)(0), SuperGridControl)
    End Function

    ''' <summary>
    ''' The text of column 'column' in each row of the grid's primary panel.
    ''' </summary>
    Public Function Column(grid As SuperGridControl, index As Integer) As List(Of String)
        Return grid.PrimaryGrid.Rows.Cast(Of GridRow)().Select(Function(r) If(r.Cells(index).Value, "<Nothing>").ToString()).ToList()
    End Function
End Module

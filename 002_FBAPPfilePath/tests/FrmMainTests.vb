Imports FBAPP_filePath
Imports Xunit

Public Class FrmMainTests
    Private Function StartWith(database As String) As frm_Main
        Global.FBAPP_filePath.My.MySettings.Default.prevDBFile = database
        Return ShowForm(Of frm_Main)()
    End Function

    <Fact>
    Public Sub StartsWithoutSavedDatabaseAskingForOne()
        Using form = StartWith("")
            Assert.Equal("CONNECT TO DATABASE FILE", form.LabelItem1.Text)
            Assert.Equal("File Path Editor : No DB Found", form.Text)
        End Using
    End Sub
End Class

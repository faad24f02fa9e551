Imports Xunit

Public Class StartTests
    <Fact>
    Public Sub MainWindowButtonsOpenTestAndBenchmarkWindows()
        Using ui As New Ui(), main As New FrmMain()
            main.Show()
            main.BtnTest.PerformClick()
            main.BtnBenchmark.PerformClick()
            ' Ui's timer closes each modal window and notes its name, so each PerformClick
            ' returns; the filter keeps only entries starting with Frm.
            Assert.Equal({"FrmTest", "FrmBenchmark"}, ui.Dialogs.Where(Function(d) d.StartsWith("Frm")))
        End Using
    End Sub
End Class

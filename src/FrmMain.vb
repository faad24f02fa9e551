''' <summary>
''' Opens the program's two windows: each button shows FrmTest or FrmBenchmark as a dialog owned by
''' this form, disposed once it closes.
''' </summary>
Public Class FrmMain

    Private Sub BtnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTest.Click
        Using frm As New FrmTest
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub BtnBenchmark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBenchmark.Click
        Using frm As New FrmBenchmark
            frm.ShowDialog(Me)
        End Using
    End Sub

End Class

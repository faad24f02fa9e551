Imports System.IO
Imports Xunit

Public Class FrmTestTests
    Private Const Verified As String = "The fingerprint was VERIFIED."

    <Fact>
    Public Sub GetInfoListsEachReaderFolder()
        Using ui As New Ui(), frm As New FrmTest()
            frm.Show()
            Directory.CreateDirectory(Path.Combine(ui.Readers, "R2"))
            frm.BtnGetInfo.PerformClick()
            Dim info As String = frm.TxtReaderInfo.Text
            Assert.StartsWith("Number of readers: 2", info)
            Assert.Contains("***** Reader 2 *****", info)
            Assert.Contains("SerialNumber: R2", info)
            Assert.Matches("GUID: [0-9a-f-]{36}", info)

            ' A folder that does not exist counts as no readers; the next Ui constructor points
            ' DPFP_READERS back at its own folder.
            Environment.SetEnvironmentVariable("DPFP_READERS", Path.Combine(ui.Readers, "none"))
            frm.BtnGetInfo.PerformClick()
            Assert.Equal("Number of readers: 0", frm.TxtReaderInfo.Text.Trim())
        End Using
    End Sub

    <Fact>
    Public Sub EnrollCountsDownAndEnablesVerify()
        Using ui As New Ui(), frm As New FrmTest()
            frm.Show()
            frm.BtnEnroll.PerformClick()
            ' Enrollment asks for four feature sets.
            Assert.Equal("Fingerprint samples needed: 4", frm.LabelControl1.Text)
            ui.Touch(Ui.Scan(1))
            Assert.NotNull(frm.PictureEdit1.Image)
            Assert.Equal("Fingerprint samples needed: 3", frm.LabelControl1.Text)
            ' Enroll clicks Enroll again, so the count restarts from four, and it touches four
            ' scans shifted by 0 to 3 pixels.
            Assert.NotNull(ui.Enroll(frm, 1))
            Assert.True(frm.BtnVerify.Enabled)
            Assert.Equal("Click on the verify button to test!", frm.LabelControl1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub BlankScanIsShownButNotCounted()
        Using ui As New Ui(), frm As New FrmTest()
            frm.Show()
            frm.BtnEnroll.PerformClick()
            ' Finger 0 draws no lines, so Normalize finds a flat grid, feedback is Blank and
            ' nothing is added.
            ui.Touch(Ui.Scan(0))
            Assert.NotNull(frm.PictureEdit1.Image)
            Assert.Equal("Fingerprint samples needed: 4", frm.LabelControl1.Text)
            frm.Close() ' Stops its capture, which no later test's touch may reach.
        End Using
    End Sub

    <Fact>
    Public Sub DisagreeingScansFailAndRestartEnrollment()
        Using ui As New Ui(), frm As New FrmTest()
            Dim templates As New List(Of DPFP.Template)
            AddHandler frm.OnTemplate, Sub(t) templates.Add(t)
            frm.Show()
            frm.BtnEnroll.PerformClick()
            ' Four different fingers do not all match one another, so the enrollment fails and
            ' raises OnTemplate once with Nothing. It then starts over, leaving three needed after
            ' one more touch.
            For finger As Integer = 1 To 4
                ui.Touch(Ui.Scan(finger))
            Next
            Assert.Equal({CType(Nothing, DPFP.Template)}, templates)
            ui.Touch(Ui.Scan(1))
            Assert.Equal("Fingerprint samples needed: 3", frm.LabelControl1.Text)
            frm.Close() ' Stops its capture, which no later test's touch may reach.
        End Using
    End Sub

    <Theory>
    <InlineData(1, Verified, "Green")>
    <InlineData(2, "The fingerprint wan NOT VERIFIED.", "Red")>
    Public Sub VerifyJudgesOneTouch(ByVal finger As Integer, ByVal status As String, ByVal color As String)
        Using ui As New Ui(), frm As New FrmTest()
            frm.Show()
            ui.Enroll(frm, 1)
            frm.BtnVerify.PerformClick()
            ' A shift of 2 pixels is about half a grid cell on a 120 by 140 scan, within the two
            ' cells Matches tries each way.
            ui.Touch(Ui.Scan(finger, 2))
            Assert.NotNull(frm.PictureEdit2.Image)
            Assert.Equal(status, frm.LabelControl1.Text)
            Assert.Equal(color, frm.BackColor.Name)
            Assert.False(frm.BtnVerify.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub EnrollingAgainStartsFromFour()
        Using ui As New Ui(), frm As New FrmTest()
            frm.Show()
            ui.Enroll(frm, 1)
            ' Enrolling again drops the old template, so Verify stays off until four more scans
            ' are taken.
            frm.BtnEnroll.PerformClick()
            Assert.Equal("Fingerprint samples needed: 4", frm.LabelControl1.Text)
            Assert.False(frm.BtnVerify.Enabled)
            ui.Enroll(frm, 2)
            frm.BtnVerify.PerformClick()
            ' Only finger 2's template is held now, and finger 2 moved by one pixel matches it.
            ui.Touch(Ui.Scan(2, 1))
            Assert.Equal(Verified, frm.LabelControl1.Text)
        End Using
    End Sub
End Class

Imports System.IO
Imports Xunit

''' <summary>
''' Each test gets its own instance, so the constructor gives it the fingerprints folder and Dispose
''' deletes it with every file in it, leaving no template for the next test.
''' </summary>
Public Class FrmBenchmarkTests
    Implements IDisposable

    ''' <summary>The folder that the Benchmark window reads, beside the program.</summary>
    Private ReadOnly _fingerprints As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fingerprints")

    Public Sub New()
        Directory.CreateDirectory(_fingerprints)
    End Sub

    ''' <summary>Enrolls each finger in the Test window and saves its template as an .fpt file.</summary>
    Private Sub SaveTemplates(ByVal ui As Ui, ByVal ParamArray fingers As Integer())
        Using frm As New FrmTest()
            frm.Show()
            For Each finger As Integer In fingers
                Dim bytes As Byte() = Nothing
                ' Serialize fills the ByRef array itself, so bytes needs no size here; each
                ' finger's template lands in a file named by its number, such as 1.fpt.
                ui.Enroll(frm, finger).Serialize(bytes)
                File.WriteAllBytes(Path.Combine(_fingerprints, finger & ".fpt"), bytes)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub LoadsEveryTemplateFile()
        Using ui As New Ui()
            SaveTemplates(ui, 1, 2)
            Using frm As New FrmBenchmark()
                frm.Show()
                ' The label keeps its designer text until the window has read the folder, so a
                ' change means loading is done.
                ui.WaitFor(Function() frm.LblFPCount.Text <> "LabelControl1")
                Assert.Equal("2 fingerprint files loaded.", frm.LblFPCount.Text)
                Assert.True(frm.BtnBeginTest.Enabled)
                Assert.Equal("500", frm.ComboBoxEdit1.Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub BeginTestTimesOneTouchAgainstTheTemplates()
        Using ui As New Ui()
            SaveTemplates(ui, 1, 2)
            Using frm As New FrmBenchmark()
                frm.Show()
                ui.WaitFor(Function() frm.LblFPCount.Text <> "LabelControl1")
                frm.BtnBeginTest.PerformClick()
                Assert.Equal("Touch the fingerprint reader!", frm.LblPressButton.Text)
                ' Finger 2 is moved by one pixel; with two templates on file, the message counts 2
                ' fingerprints.
                ui.Touch(Ui.Scan(2, 1))
                ui.WaitFor(Function() ui.Dialogs.Count > 0)
                Assert.Matches("^It took \d+:\d+\.\d{3} seconds to process 2 fingerprints\.$", ui.Dialogs.Single())
                Assert.NotNull(frm.PictureBox1.Image)
                Assert.True(frm.BtnBeginTest.Enabled)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Both windows start a capture and then close; a scan left in R1 afterwards must stay there,
    ''' since Look reads no folder while no capture runs.
    ''' </summary>
    <Fact>
    Public Sub ClosedWindowsTakeNoTouch()
        Using ui As New Ui()
            SaveTemplates(ui, 1)
            Using test As New FrmTest(), benchmark As New FrmBenchmark()
                test.Show()
                test.BtnEnroll.PerformClick()
                test.Close()
                benchmark.Show()
                ui.WaitFor(Function() benchmark.LblFPCount.Text <> "LabelControl1")
                benchmark.BtnBeginTest.PerformClick()
                benchmark.Close()
            End Using
            ' The scan is saved straight into the folder, not through Touch, which would wait for
            ' the reader to take the file.
            Dim scan As String = Path.Combine(ui.Readers, "R1", "scan.png")
            Ui.Scan(1).Save(scan)
            Dim watch As Stopwatch = Stopwatch.StartNew()
            ' Half a second spans about five looks of the reader's 100 ms timer.
            ui.WaitFor(Function() watch.ElapsedMilliseconds > 500)
            Assert.True(File.Exists(scan))
            Assert.Empty(ui.Dialogs)
        End Using
    End Sub

    ''' <summary>
    ''' Nothing writes no file at all, while text that is no template cannot be read as one.
    ''' </summary>
    <Theory>
    <InlineData(Nothing, "Unable to find any fingerprint files.")>
    <InlineData("not a template", "Unable to load fingerprint files.")>
    Public Sub FolderWithoutTemplatesDisablesTheTest(ByVal content As String, ByVal message As String)
        If content IsNot Nothing Then File.WriteAllText(Path.Combine(_fingerprints, "bad.fpt"), content)
        Using ui As New Ui(), frm As New FrmBenchmark()
            frm.Show()
            ui.WaitFor(Function() ui.Dialogs.Count > 0)
            Assert.Equal({message}, ui.Dialogs)
            Assert.Equal("No fingerprints loaded.", frm.LblFPCount.Text)
            Assert.False(frm.BtnBeginTest.Enabled)
            Assert.False(frm.ComboBoxEdit1.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' The delete is recursive, so the .fpt files the test wrote go too.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_fingerprints, True)
    End Sub
End Class

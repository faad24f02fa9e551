' Benchmarks fingerprint matching. When the form is shown, it reads every .fpt template in a
' folder into a list of serialized byte arrays. Pressing the button starts a reader capture, and
' the completed sample is handed to Process. Process extracts its features, matches them against
' up to the chosen number of stored templates and reports the elapsed time. Control updates from
' the capture callbacks go through Invoke wrappers. Extraction and matching objects live in shared
' fields that are created on first use and reused on later runs.
Imports DPFP
Imports DPFP.Capture
Imports System.IO

Public Class FrmBenchmark
    Implements DPFP.Capture.EventHandler

    ''' <summary>
    ''' Serialized templates in the order the files were found. It stays Nothing when no files were
    ''' found and is set to Nothing again if loading fails.
    ''' </summary>
    Private _fpByteList As List(Of Byte())
    Private Enroller As New DPFP.Processing.Enrollment()
    Private Verificator As DPFP.Verification.Verification
    Private Capturer As DPFP.Capture.Capture

    ''' <summary>
    ''' These shared objects are created lazily and kept across runs, and ExtractFeatures, being
    ''' Shared, works only through them.
    ''' </summary>
    Private Shared _verificator As DPFP.Verification.Verification
    Private Shared _features As DPFP.FeatureSet
    Private Shared _extractor As DPFP.Processing.FeatureExtraction
    Private Shared _feedback As DPFP.Capture.CaptureFeedback
    Private Shared _fpresult As DPFP.Verification.Verification.Result

#Region "Subs & Functions"

    ''' <summary>
    ''' Invoke runs the update on the thread that owns the form, so this can be called from the
    ''' capture callback that drives Process.
    ''' </summary>
    Protected Sub UpdateStatus(ByVal text)
        Me.Invoke(New FunctionCall(AddressOf _UpdateStatus), text)
    End Sub
    ''' <summary>
    ''' DoEvents lets the label repaint at once while the long matching loop is running.
    ''' </summary>
    Private Sub _UpdateStatus(ByVal text)
        Me.LblPressButton.Text = text.ToString
        Application.DoEvents()
    End Sub

    Protected Sub DisableButton()
        ' _DisableButton ignores its argument, which only fills the single parameter of the
        ' invoked method.
        Me.Invoke(New FunctionCall(AddressOf _DisableButton), "Text")
    End Sub
    Private Sub _DisableButton(ByVal text)
        Me.BtnBeginTest.Enabled = False
        Application.DoEvents()
    End Sub

    Protected Sub EnableButton()
        Me.Invoke(New FunctionCall(AddressOf _EnableButton), "Text")
    End Sub
    Private Sub _EnableButton(ByVal text)
        Me.BtnBeginTest.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs once per completed capture. It stops the reader, shows the scan, matches its features
    ''' against the stored templates and reports the time taken. It keeps the button disabled until
    ''' it finishes.
    ''' </summary>
    Protected Sub Process(ByVal Sample As DPFP.Sample)
        Try
            ' Capture is stopped first, so no further sample starts another run while this one is
            ' matching.
            StopCapture()
            DrawPicture(ConvertSampleToBitmap(Sample))
            DisableButton()

            Dim watch As New Stopwatch()
            watch.Start()

            Dim pass As Boolean = False

            If IsNothing(_verificator) Then _verificator = New DPFP.Verification.Verification
            If IsNothing(_features) Then _features = New DPFP.FeatureSet

            ' The features are written into the shared _features in place; a scan whose feedback is
            ' not Good leaves _features Nothing, so nothing is matched.
            _features = ExtractFeatures(Sample, DPFP.Processing.DataPurpose.Verification)
            If Not IsNothing(_features) Then
                ' A combo box text that is not a whole number throws here and ends in the error
                ' message below, with the button enabled again.
                Dim total As Integer = Integer.Parse(ComboBoxEdit1.Text)
                Dim counter As Integer = 1
                Dim theFpTemplate As DPFP.Template
                Dim onebytearray As Byte()
                For Each onebytearray In _fpByteList
                    ' Status is shown on the first template and on every hundredth. With total 250
                    ' it reads "Working...", then "100/250 done.", "200/250 done." and finally
                    ' "250/250 done." at the exit.
                    If counter > 1 Then
                        If counter Mod 100 = 0 Then
                            UpdateStatus(String.Format("{0}/{1} done.", counter, total))
                        End If
                    Else
                        UpdateStatus("Working...")
                    End If

                    ' A fresh Template is filled from each stored byte array, because the list
                    ' holds only serialized bytes.
                    theFpTemplate = New DPFP.Template
                    theFpTemplate.DeSerialize(onebytearray)
                    If IsNothing(_fpresult) Then _fpresult = New DPFP.Verification.Verification.Result()
                    ' The single _fpresult object is overwritten by each Verify, so only the
                    ' latest match result is kept in it.
                    _verificator.Verify(_features, theFpTemplate, _fpresult)
                    If Not pass Then If _fpresult.Verified Then pass = True

                    ' Counter starts at 1 and is raised after each match, so the loop ends once
                    ' total templates are matched, or at the end of the list if fewer templates are
                    ' loaded.
                    If counter = total Then
                        UpdateStatus(String.Format("{0}/{1} done.", counter, total))
                        Exit For
                    End If
                    counter += 1
                Next onebytearray

                watch.Stop()
                ' Elapsed time is shown as minutes:seconds.milliseconds, the milliseconds padded to
                ' three digits, so 65.042 seconds prints as "1:5.042". The count is that of the
                ' templates matched, fewer than the chosen count when fewer are loaded.
                Dim str As String = String.Format("It took {0}:{1}.{2:000} seconds to process {3} fingerprints.", watch.Elapsed.Minutes, watch.Elapsed.Seconds, watch.Elapsed.Milliseconds, Math.Min(total, _fpByteList.Count))
                DevExpress.XtraEditors.XtraMessageBox.Show(str)
            End If

        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Error in processing fingerprints.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The button is enabled again after a run, whether it succeeded or failed, so another
            ' run can start.
            EnableButton()
        End Try
    End Sub

    ''' <summary>
    ''' Extraction writes into the shared _features and returns it only when the reader feedback is
    ''' Good. Otherwise it returns Nothing, and Process then skips matching.
    ''' </summary>
    Protected Shared Function ExtractFeatures(ByRef Sample As DPFP.Sample, ByRef Purpose As DPFP.Processing.DataPurpose) As DPFP.FeatureSet
        ' Feedback is reset before each call, so the check below reflects this extraction alone.
        _feedback = DPFP.Capture.CaptureFeedback.None
        If IsNothing(_extractor) Then _extractor = New DPFP.Processing.FeatureExtraction
        _extractor.CreateFeatureSet(Sample, Purpose, _feedback, _features)
        If _feedback = DPFP.Capture.CaptureFeedback.Good Then
            ExtractFeatures = _features
        Else
            ExtractFeatures = Nothing
        End If
    End Function

    ''' <summary>
    ''' Called when the reader finishes a scan. The whole benchmark runs inside this callback.
    ''' </summary>
    Public Sub OnComplete(ByVal Capture As Object, ByVal ReaderSerialNumber As String, ByVal Sample As DPFP.Sample) Implements DPFP.Capture.EventHandler.OnComplete
        Process(Sample)
    End Sub

    Public Sub OnFingerGone(ByVal Capture As Object, ByVal ReaderSerialNumber As String) Implements DPFP.Capture.EventHandler.OnFingerGone
    End Sub

    Public Sub OnFingerTouch(ByVal Capture As Object, ByVal ReaderSerialNumber As String) Implements DPFP.Capture.EventHandler.OnFingerTouch
    End Sub

    Public Sub OnReaderConnect(ByVal Capture As Object, ByVal ReaderSerialNumber As String) Implements DPFP.Capture.EventHandler.OnReaderConnect
    End Sub

    Public Sub OnReaderDisconnect(ByVal Capture As Object, ByVal ReaderSerialNumber As String) Implements DPFP.Capture.EventHandler.OnReaderDisconnect
    End Sub

    Public Sub OnSampleQuality(ByVal Capture As Object, ByVal ReaderSerialNumber As String, ByVal CaptureFeedback As CaptureFeedback) Implements DPFP.Capture.EventHandler.OnSampleQuality
    End Sub

    ''' <summary>
    ''' Capturer must already exist. Process relies on InitVerify having created it, and the close
    ''' handler checks it first.
    ''' </summary>
    Protected Sub StopCapture()
        Capturer.StopCapture()
    End Sub

    Protected Sub DrawPicture(ByVal bmp)
        Me.Invoke(New FunctionCall(AddressOf _DrawPicture), bmp)
    End Sub
    ''' <summary>
    ''' The Bitmap is stretched to the PictureBox size, so the shown image takes the control's shape
    ''' whatever the scan's dimensions.
    ''' </summary>
    Private Sub _DrawPicture(ByVal bmp)
        Dim bmp2 As Bitmap
        bmp2 = bmp
        ' The scan and the picture it replaces are disposed once the scaled copy is shown.
        Dim old As Image = PictureBox1.Image
        PictureBox1.Image = New Bitmap(bmp2, PictureBox1.Size)
        If Not IsNothing(old) Then old.Dispose()
        bmp2.Dispose()
    End Sub

    Protected Function ConvertSampleToBitmap(ByVal Sample As DPFP.Sample) As Bitmap
        Dim Convertor As New DPFP.Capture.SampleConversion() ' Sample Conversion

        ConvertSampleToBitmap = Nothing ' Result (bitmap)

        ' ConvertToPicture fills the function result through its ByRef argument, which is set to
        ' Nothing first.
        Convertor.ConvertToPicture(Sample, ConvertSampleToBitmap)
    End Function

#End Region

    Private Sub FrmBenchmark_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim fpath As String = System.AppDomain.CurrentDomain.BaseDirectory
        ' A trailing backslash is added only when missing, so "fingerprints" is always joined as a
        ' subfolder of the application directory.
        If fpath.Substring(fpath.Length - 1, 1) <> "\" Then fpath = fpath & "\"
        fpath &= "fingerprints"
        If Not Directory.Exists(fpath) Then
            Using fd As New FolderBrowserDialog
                With fd
                    .ShowNewFolderButton = False
                    .Description = "Select the location of the fingerprint files."

                    If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        fpath = .SelectedPath
                    Else
                        ' Cancelling leaves an empty path, which Directory.GetFiles rejects with
                        ' an exception, so LoadFingerprints reports the failure and disables the
                        ' controls.
                        fpath = String.Empty
                    End If
                End With
            End Using
        End If
        LoadFingerprints(fpath)
    End Sub

    Private Sub LoadFingerprints(ByVal path As String)
        Try
            ' Only .fpt files directly in the folder are read, not those in subfolders.
            Dim fpFiles() As String = Directory.GetFiles(path, "*.fpt", SearchOption.TopDirectoryOnly)
            If fpFiles.Length > 0 Then
                If _fpByteList Is Nothing Then _fpByteList = New List(Of Byte())
                For Each fpt As String In fpFiles
                    Using fs As FileStream = File.OpenRead(fpt)
                        ' Each file is parsed as a Template and then serialized back to bytes. An
                        ' unreadable file throws and discards the whole list in the Catch below.
                        Dim template As New DPFP.Template(fs)
                        Dim bytes() As Byte
                        template.Serialize(bytes)
                        _fpByteList.Add(bytes)
                    End Using
                Next
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show("Unable to find any fingerprint files.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.BtnBeginTest.Enabled = False
                Me.ComboBoxEdit1.Enabled = False
            End If
        Catch ex As Exception
            ' A failure part way through clears every template already read, so a run never uses a
            ' partial set.
            DevExpress.XtraEditors.XtraMessageBox.Show("Unable to load fingerprint files.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            _fpByteList = Nothing
            Me.BtnBeginTest.Enabled = False
            Me.ComboBoxEdit1.Enabled = False
        Finally
            ' The count label is set in all cases, and both a failed load and an empty folder
            ' leave "No fingerprints loaded."
            If Not _fpByteList Is Nothing Then
                If _fpByteList.Count = 1 Then
                    Me.LblFPCount.Text = "1 fingerprint file loaded."
                Else
                    Me.LblFPCount.Text = String.Format("{0} fingerprint files loaded.", _fpByteList.Count)
                End If
            Else
                Me.LblFPCount.Text = "No fingerprints loaded."
            End If
        End Try
    End Sub

    Private Sub BtnBeginTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBeginTest.Click
        Try
            UpdateStatus("Touch the fingerprint reader!")
            ' Any exception from creating or starting the capture ends in this message box, and
            ' the status prompt stays as set.
            Me.InitVerify()
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show("Unable to initialize Verificator.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The old picture is cleared, the capture object is prepared and reading starts. The scan then
    ''' arrives through OnComplete.
    ''' </summary>
    Sub InitVerify()
        PictureBox1.Image = Nothing
        InitCapturer()
        If IsNothing(Verificator) Then Verificator = New DPFP.Verification.Verification()
        StartCapture()
    End Sub

    Private Sub InitCapturer()
        ' A single capture object is created at high priority and reused for later runs.
        If IsNothing(Capturer) Then
            Capturer = New DPFP.Capture.Capture(DPFP.Capture.Priority.High)
        End If
        ' Registering the form as the handler is what routes completed scans to OnComplete and so
        ' to Process.
        If Not IsNothing(Capturer) Then Capturer.EventHandler = Me
    End Sub

    Private Sub FrmBenchmark_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Capture stops with the window, so no later touch reaches the closed form.
        If Not IsNothing(Capturer) Then StopCapture()
    End Sub

    ''' <summary>
    ''' InitCapturer must run first, since Capturer is created there.
    ''' </summary>
    Protected Sub StartCapture()
        Capturer.StartCapture()
    End Sub

End Class

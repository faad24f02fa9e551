' Runs a fingerprint test window that enrolls a finger on a DPFP reader and then checks later
' touches against it. The form registers itself as the capture event handler, so each completed
' scan arrives in OnComplete and goes to Process. Process draws the scan, then uses _isVerify to
' either feed it to enrollment or compare it with the stored Template. Enrollment must reach Ready
' before a template exists, and Ready is also what enables the verify button. Capture is started
' for each mode and stopped after a finished template, after a verification result, or when the
' form closes.
Imports DPFP
Imports System.Text

Public Class FrmTest
    Implements DPFP.Capture.EventHandler

    ''' <summary>
    ''' Listeners get the finished template when enrollment reaches Ready, and Nothing when
    ''' enrollment fails and restarts.
    ''' </summary>
    Public Delegate Sub OnTemplateEventHandler(ByVal template As DPFP.Template)
    Public Event OnTemplate As OnTemplateEventHandler


#Region " Variables "
    ''' <summary>
    ''' Selects the mode: False routes scans to enrollment and the left picture, True routes them to
    ''' verification and the right picture.
    ''' </summary>
    Private _isVerify As Boolean
    Private Capturer As DPFP.Capture.Capture
    ''' <summary>
    ''' The reference template that Verificator compares against; it is set only when an enrollment
    ''' reaches Ready.
    ''' </summary>
    Private Template As DPFP.Template
    Private Enroller As DPFP.Processing.Enrollment
    Private Verificator As DPFP.Verification.Verification
    ''' <summary>
    ''' The form's starting colour, saved at Load so that a new enrollment can clear the green or
    ''' red verification result.
    ''' </summary>
    Private _bgColor As Color

#End Region

#Region " Functions "
    ''' <summary>
    ''' Enroller must be set here before UpdateStatus runs, because UpdateStatus reads
    ''' Enroller.FeaturesNeeded.
    ''' </summary>
    Protected Sub InitEnroller()
        InitCapturer()
        ' Created once and reused by every later enrollment, each starting from no samples.
        If Enroller Is Nothing Then
            Enroller = New DPFP.Processing.Enrollment()
        End If
        Enroller.Clear()
        UpdateStatus()
        StartCapture()
    End Sub

#Region " Fingerprint "
    Private Sub InitCapturer()
        If Capturer Is Nothing Then
            Capturer = New DPFP.Capture.Capture(DPFP.Capture.Priority.Normal)
        End If

        ' The handler is reassigned on every call, so both enroll and verify paths deliver their
        ' events to this form.
        If Not Capturer Is Nothing Then
            Capturer.EventHandler = Me
        End If
    End Sub

#End Region

    Protected Sub UpdateStatus()
        ' For example, if FeaturesNeeded is 4, the label reads "Fingerprint samples needed: 4".
        SetStatus(String.Format("Fingerprint samples needed: {0}", Enroller.FeaturesNeeded))
    End Sub

    Protected Sub UpdateStatusEnroll()
        SetStatus("Touch Reader with same finger!")
    End Sub

    Protected Sub UpdateStatusVerified()
        SetStatus("The fingerprint was VERIFIED.")
    End Sub


    Protected Sub UpdateStatusNotVerified()
        SetStatus("The fingerprint wan NOT VERIFIED.")
    End Sub

    Private Sub SetStatus(ByVal text As String)
        ' Invoke runs the update on the thread that owns the form's handle, so these helpers can
        ' be called from capture callbacks.
        Me.Invoke(New FunctionCall(AddressOf _SetStatus), text)
    End Sub

    Private Sub _SetStatus(ByVal status)
        Me.LabelControl1.Text = status.ToString
    End Sub

    Private Sub VerifyButtonStatus(ByVal value As Boolean)
        Me.Invoke(New FunctionCall(AddressOf _verifyButtonStatus), value)
    End Sub

    Private Sub _verifyButtonStatus(ByVal status)
        Me.BtnVerify.Enabled = DirectCast(status, Boolean)
    End Sub


    Protected Function ConvertSampleToBitmap(ByVal Sample As DPFP.Sample) As Bitmap
        Dim Convertor As New DPFP.Capture.SampleConversion()
        Dim bitmap As Bitmap = Nothing
        ' ConvertToPicture fills the ByRef bitmap, which is why the variable starts as Nothing.
        Convertor.ConvertToPicture(Sample, bitmap)
        Return bitmap
    End Function

    ''' <summary>
    ''' Returns Nothing unless the extractor reports Good feedback; callers then ignore that scan,
    ''' and capture keeps running for another touch.
    ''' </summary>
    Protected Function ExtractFeatures(ByVal Sample As DPFP.Sample, ByVal Purpose As DPFP.Processing.DataPurpose) As DPFP.FeatureSet
        Dim Extractor As New DPFP.Processing.FeatureExtraction()
        Dim feedback As DPFP.Capture.CaptureFeedback = DPFP.Capture.CaptureFeedback.None
        Dim features As New DPFP.FeatureSet
        Extractor.CreateFeatureSet(Sample, Purpose, feedback, features)
        If feedback = DPFP.Capture.CaptureFeedback.Good Then
            Return features
        Else
            Return Nothing
        End If
    End Function

    Protected Sub StopCapture()
        Capturer.StopCapture()
    End Sub

    Protected Sub StartCapture()
        Capturer.StartCapture()
    End Sub

    Protected Sub EnableVerify(ByVal value As Object)
        Me.Invoke(New FunctionCall(AddressOf _EnableVerify), value)
    End Sub

    Private Sub _EnableVerify(ByVal value)
        Me.BtnVerify.Enabled = DirectCast(value, Boolean)
    End Sub

    Protected Sub SetBackColor(ByVal value As Object)
        Me.Invoke(New FunctionCall(AddressOf _SetBackColor), value)
    End Sub

    Private Sub _SetBackColor(ByVal value)
        Me.BackColor = DirectCast(value, Color)
    End Sub

    Protected Sub DrawPicture(ByVal bmp As Object)
        Me.Invoke(New FunctionCall(AddressOf _DrawPicture), bmp)
    End Sub

    Private Sub _DrawPicture(ByVal bmp As Object)
        Dim tmp As Bitmap = CType(bmp, Bitmap)
        ' Enrollment scans go to the left picture and verification scans to the right one. Both
        ' are scaled to PictureEdit1's size, which matches PictureEdit2 (100 x 119).
        ' The scan and the picture it replaces are disposed once the scaled copy is shown.
        Dim old As Image
        If Me._isVerify = False Then
            old = Me.PictureEdit1.Image
            Me.PictureEdit1.Image = New Bitmap(tmp, PictureEdit1.Size)
        Else
            old = Me.PictureEdit2.Image
            Me.PictureEdit2.Image = New Bitmap(tmp, Me.PictureEdit1.Size)
        End If
        If Not old Is Nothing Then old.Dispose()
        tmp.Dispose()


    End Sub

#Region " Button "

    ''' <summary>
    ''' Lists every connected reader. Two readers, for example, give a count line followed by blocks
    ''' headed "Reader 1" and "Reader 2". Any exception is shown in an error box instead of filling
    ''' the text box.
    ''' </summary>
    Private Sub BtnGetInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGetInfo.Click
        Try
            Dim rdrCollection As New DPFP.Capture.ReadersCollection()
            Dim rdrInfoStrBuilder As New StringBuilder()

            rdrInfoStrBuilder.AppendLine(String.Format("Number of readers: {0}", rdrCollection.Count))
            Dim cnt As Integer = 0
            For Each pair As System.Collections.Generic.KeyValuePair(Of System.Guid, DPFP.Capture.ReaderDescription) In rdrCollection
                cnt += 1
                rdrInfoStrBuilder.AppendLine()
                rdrInfoStrBuilder.AppendLine(String.Format("***** Reader {0} *****", cnt))
                rdrInfoStrBuilder.AppendLine()
                rdrInfoStrBuilder.AppendLine(String.Format("ProductName: {0}", pair.Value.ProductName))
                rdrInfoStrBuilder.AppendLine(String.Format("SerialNumber: {0}", pair.Value.SerialNumber))
                rdrInfoStrBuilder.AppendLine(String.Format("SerialNumberType: {0}", pair.Value.SerialNumberType))
                rdrInfoStrBuilder.AppendLine(String.Format("Technology: {0}", pair.Value.Technology))
                ' Only the major and minor parts of the version are shown, so the firmware appears
                ' as Major.Minor.
                rdrInfoStrBuilder.AppendLine(String.Format("FirmwareVersion: {0}.{1}", pair.Value.FirmwareVersion.Major, pair.Value.FirmwareVersion.Minor))
                rdrInfoStrBuilder.AppendLine(String.Format("HardwareVersion: {0}.{1}", pair.Value.HardwareVersion.Major, pair.Value.HardwareVersion.Minor))
                rdrInfoStrBuilder.AppendLine(String.Format("ImpressionType: {0}", pair.Value.ImpressionType))
                rdrInfoStrBuilder.AppendLine(String.Format("Vendor: {0}", pair.Value.Vendor))
                rdrInfoStrBuilder.AppendLine(String.Format("Language: {0}", pair.Value.Language))
                rdrInfoStrBuilder.AppendLine(String.Format("GUID: {0}", pair.Key))
                rdrInfoStrBuilder.AppendLine()
            Next
            Me.TxtReaderInfo.Text = rdrInfoStrBuilder.ToString()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
        End Try
    End Sub

    Private Sub BtnEnroll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEnroll.Click
        Try
            InitEnroller()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
        Finally
            ' Finally resets the colour, mode, verify button and pictures even when InitEnroller
            ' throws. Any earlier result is cleared before new scans arrive.
            BackColor = _bgColor
            _isVerify = False

            EnableVerify(False)
            PictureEdit2.Image = Nothing
            PictureEdit1.Image = Nothing
        End Try
    End Sub


    Private Sub BtnVerify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnVerify.Click
        Try
            InitVerify()
            UpdateStatusEnroll()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' The Verificator is created once and reused. Switching _isVerify before StartCapture sends
    ''' the next scan to the verification branch of Process.
    ''' </summary>
    Public Sub InitVerify()
        Me.PictureEdit2.Image = Nothing
        InitCapturer()
        If Verificator Is Nothing Then
            Verificator = New DPFP.Verification.Verification()
        End If
        _isVerify = True
        StartCapture()
    End Sub

#End Region

    Private Sub FrmTest_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _bgColor = Me.BackColor
    End Sub

    Private Sub FrmTest_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Capture stops with the window, so no later touch reaches the closed form.
        If Not Capturer Is Nothing Then StopCapture()
    End Sub

#End Region

#Region " Implementation of DPFP.Capture.EventHandler "

    ''' <summary>
    ''' The scan is drawn before feature extraction, so a scan that gives no usable features still
    ''' appears on screen.
    ''' </summary>
    Protected Sub Process(ByVal Sample As DPFP.Sample)
        Try
            Me.DrawPicture(ConvertSampleToBitmap(Sample))

            If Me._isVerify = False Then
                Dim Features As DPFP.FeatureSet = ExtractFeatures(Sample, DPFP.Processing.DataPurpose.Enrollment)
                If Not Features Is Nothing Then
                    Try
                        ' Each good scan lowers FeaturesNeeded, and UpdateStatus reports the new
                        ' count right away.
                        Enroller.AddFeatures(Features)
                        UpdateStatus()
                        Dim bytes As Byte()
                        ' Any status other than Ready or Failed leaves capture running so that it
                        ' can collect another scan.
                        Select Case Enroller.TemplateStatus
                            Case DPFP.Processing.Enrollment.Status.Ready
                                RaiseEvent OnTemplate(Enroller.Template)
                                ' The template is serialized and then deserialized into Template,
                                ' which later verification compares against.
                                bytes = Enroller.Template.Serialize(bytes)
                                Template = New DPFP.Template
                                Template.DeSerialize(bytes)
                                EnableVerify(True)
                                ' Capture stops once the template is complete, so further touches
                                ' are not added to it.
                                StopCapture()
                                SetStatus("Click on the verify button to test!")

                            Case DPFP.Processing.Enrollment.Status.Failed
                                ' A failed enrollment discards its samples and restarts capture.
                                ' Listeners receive Nothing in place of a template.
                                Enroller.Clear()
                                Me.StopCapture()
                                RaiseEvent OnTemplate(Nothing)
                                StartCapture()
                        End Select
                    Catch ex As Exception
                        ' Errors from the enrollment steps are reported here, so the outer handler
                        ' only catches drawing and extraction failures.
                        MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
                    End Try
                End If

            Else
                Dim features As DPFP.FeatureSet = ExtractFeatures(Sample, DPFP.Processing.DataPurpose.Verification)
                If Not features Is Nothing Then
                    Dim result As DPFP.Verification.Verification.Result = New DPFP.Verification.Verification.Result()

                    ' Verify fills the result object passed in, and its Verified flag decides
                    ' between the green and red outcome.
                    Verificator.Verify(features, Template, result)
                    If result.Verified Then
                        SetBackColor(Color.Green)
                        Me.UpdateStatusVerified()
                    Else
                        SetBackColor(Color.Red)
                        Me.UpdateStatusNotVerified()
                    End If

                    ' One touch per verification: capture stops, and the button stays disabled until
                    ' the next enrollment reaches Ready.
                    VerifyButtonStatus(False)
                    StopCapture()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Every completed scan from the reader enters the form through this callback.
    ''' </summary>
    Public Sub OnComplete(ByVal Capture As Object, ByVal ReaderSerialNumber As String, ByVal Sample As DPFP.Sample) Implements DPFP.Capture.EventHandler.OnComplete
        Process(Sample)
    End Sub

    ''' <summary>
    ''' Finger and reader connection events are received but not acted on.
    ''' </summary>
    Public Sub OnFingerGone(ByVal Capture As Object, ByVal ReaderSerialNumber As String) Implements DPFP.Capture.EventHandler.OnFingerGone
    End Sub

    Public Sub OnFingerTouch(ByVal Capture As Object, ByVal ReaderSerialNumber As String) Implements DPFP.Capture.EventHandler.OnFingerTouch
    End Sub

    Public Sub OnReaderConnect(ByVal Capture As Object, ByVal ReaderSerialNumber As String) Implements DPFP.Capture.EventHandler.OnReaderConnect
    End Sub

    Public Sub OnReaderDisconnect(ByVal Capture As Object, ByVal ReaderSerialNumber As String) Implements DPFP.Capture.EventHandler.OnReaderDisconnect
    End Sub

    Public Sub OnSampleQuality(ByVal Capture As Object, ByVal ReaderSerialNumber As String, ByVal CaptureFeedback As DPFP.Capture.CaptureFeedback) Implements DPFP.Capture.EventHandler.OnSampleQuality
        ' Pauses in the debugger when one is attached. Otherwise quality feedback has no effect,
        ' and ExtractFeatures applies its own Good check.
        If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
    End Sub
#End Region
End Class

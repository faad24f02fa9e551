' Stand-in for the fingerprint reader SDK (namespace DPFP), which no registry serves and whose reader
' is a device. A reader is a folder: DPFP_READERS names a folder whose subfolders are the connected
' readers, each named by its serial number, and an image file dropped into one is a touch. Features,
' enrollment and matching are computed from the scans' pixels.
Imports System.Drawing
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading

Namespace DPFP

    ''' <summary>One scan from a reader.</summary>
    Public Class Sample
        Friend ReadOnly Image As Bitmap

        Friend Sub New(ByVal image As Bitmap)
            Me.Image = image
        End Sub
    End Class

    ''' <summary>The features of one scan.</summary>
    Public Class FeatureSet
        Friend Values As Single()
    End Class

    ''' <summary>An enrolled finger; serialized as "FPT1" and its grid of features.</summary>
    Public Class Template
        Private Shared ReadOnly Magic As Byte() = Encoding.ASCII.GetBytes("FPT1")
        Friend Values As Single()

        Public Sub New()
        End Sub

        Public Sub New(ByVal stream As Stream)
            Using buffer As New MemoryStream()
                stream.CopyTo(buffer)
                DeSerialize(buffer.ToArray())
            End Using
        End Sub

        ''' <summary>Fills the array it is given and returns it.</summary>
        Public Function Serialize(ByRef bytes As Byte()) As Byte()
            bytes = New Byte(Magic.Length + Values.Length * 4 - 1) {}
            Magic.CopyTo(bytes, 0)
            Buffer.BlockCopy(Values, 0, bytes, Magic.Length, Values.Length * 4)
            Return bytes
        End Function

        Public Sub DeSerialize(ByVal bytes As Byte())
            If bytes Is Nothing OrElse bytes.Length <> Magic.Length + Pattern.Cells * 4 OrElse
                    Not bytes.Take(Magic.Length).SequenceEqual(Magic) Then
                Throw New ArgumentException("The bytes are not a fingerprint template.")
            End If
            Values = New Single(Pattern.Cells - 1) {}
            Buffer.BlockCopy(bytes, Magic.Length, Values, 0, Values.Length * 4)
        End Sub
    End Class

    ''' <summary>
    ''' A scan's features are its grey levels averaged over a Side x Side grid and blurred over each
    ''' cell's neighbours, so that a shift of part of a cell changes little, then less their mean and
    ''' scaled to unit length. Two grids match when their correlation, at the best shift of up to
    ''' MaxShift cells each way, reaches Threshold.
    ''' </summary>
    Friend Module Pattern
        Public Const Side As Integer = 32
        Public Const Cells As Integer = Side * Side
        Public Const MaxShift As Integer = 2
        Public Const Threshold As Double = 0.9

        Public Function FromImage(ByVal image As Bitmap) As Single()
            Dim sums(Cells - 1) As Single
            Dim counts(Cells - 1) As Integer
            For y As Integer = 0 To image.Height - 1
                For x As Integer = 0 To image.Width - 1
                    Dim cell As Integer = (y * Side \ image.Height) * Side + x * Side \ image.Width
                    sums(cell) += image.GetPixel(x, y).GetBrightness()
                    counts(cell) += 1
                Next
            Next
            Dim blurred(Cells - 1) As Single
            For y As Integer = 0 To Side - 1
                For x As Integer = 0 To Side - 1
                    Dim near = From v In Enumerable.Range(y - 1, 3) From u In Enumerable.Range(x - 1, 3)
                               Where v >= 0 AndAlso v < Side AndAlso u >= 0 AndAlso u < Side
                               Select sums(v * Side + u) / Math.Max(counts(v * Side + u), 1)
                    blurred(y * Side + x) = near.Average()
                Next
            Next
            Return Normalize(blurred)
        End Function

        ''' <summary>Nothing for a flat grid, one with no pattern to match.</summary>
        Public Function Normalize(ByVal grid As Single()) As Single()
            Dim mean As Single = grid.Average()
            Dim length As Double = Math.Sqrt(grid.Sum(Function(v) (v - mean) * (v - mean)))
            If length / Math.Sqrt(Cells) < 0.02 Then Return Nothing
            Return grid.Select(Function(v) CSng((v - mean) / length)).ToArray()
        End Function

        Public Function Matches(ByVal a As Single(), ByVal b As Single()) As Boolean
            For dy As Integer = -MaxShift To MaxShift
                For dx As Integer = -MaxShift To MaxShift
                    Dim sum As Double = 0, na As Double = 0, nb As Double = 0
                    For y As Integer = Math.Max(0, -dy) To Side - 1 - Math.Max(0, dy)
                        For x As Integer = Math.Max(0, -dx) To Side - 1 - Math.Max(0, dx)
                            Dim va As Double = a(y * Side + x)
                            Dim vb As Double = b((y + dy) * Side + x + dx)
                            sum += va * vb
                            na += va * va
                            nb += vb * vb
                        Next
                    Next
                    If sum > 0 AndAlso sum * sum >= Threshold * Threshold * na * nb Then Return True
                Next
            Next
            Return False
        End Function
    End Module

    ''' <summary>The connected readers: the subfolders of the folder that DPFP_READERS names.</summary>
    Friend Module Readers
        Public Function Folders() As DirectoryInfo()
            Dim root As String = Environment.GetEnvironmentVariable("DPFP_READERS")
            If String.IsNullOrEmpty(root) OrElse Not Directory.Exists(root) Then Return New DirectoryInfo() {}
            Return New DirectoryInfo(root).GetDirectories().OrderBy(Function(d) d.Name).ToArray()
        End Function
    End Module

End Namespace

Namespace DPFP.Capture

    Public Enum Priority
        Normal
        High
    End Enum

    Public Enum CaptureFeedback
        None
        Good
        Blank
    End Enum

    Public Interface EventHandler
        Sub OnComplete(ByVal Capture As Object, ByVal ReaderSerialNumber As String, ByVal Sample As Sample)
        Sub OnFingerGone(ByVal Capture As Object, ByVal ReaderSerialNumber As String)
        Sub OnFingerTouch(ByVal Capture As Object, ByVal ReaderSerialNumber As String)
        Sub OnReaderConnect(ByVal Capture As Object, ByVal ReaderSerialNumber As String)
        Sub OnReaderDisconnect(ByVal Capture As Object, ByVal ReaderSerialNumber As String)
        Sub OnSampleQuality(ByVal Capture As Object, ByVal ReaderSerialNumber As String, ByVal CaptureFeedback As CaptureFeedback)
    End Interface

    ''' <summary>A reader: its serial number is its folder's name, the rest describes this stand-in.</summary>
    Public Class ReaderDescription
        Friend Sub New(ByVal serialNumber As String)
            Me.SerialNumber = serialNumber
        End Sub

        Public ReadOnly Property SerialNumber As String
        Public ReadOnly Property ProductName As String = "Folder reader (stand-in)"
        Public ReadOnly Property SerialNumberType As String = "Folder name"
        Public ReadOnly Property Technology As String = "Image files"
        Public ReadOnly Property FirmwareVersion As New Version(1, 0)
        Public ReadOnly Property HardwareVersion As New Version(1, 0)
        Public ReadOnly Property ImpressionType As String = "Touch"
        Public ReadOnly Property Vendor As String = "Fingerprint stand-in"
        Public ReadOnly Property Language As String = "English"
    End Class

    ''' <summary>The connected readers, keyed by a Guid made from each serial number.</summary>
    Public Class ReadersCollection
        Inherits Dictionary(Of Guid, ReaderDescription)

        Public Sub New()
            Using md5 As MD5 = MD5.Create()
                For Each folder As DirectoryInfo In Readers.Folders()
                    Add(New Guid(md5.ComputeHash(Encoding.UTF8.GetBytes(folder.Name))), New ReaderDescription(folder.Name))
                Next
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' Every reader's folder is watched while a capture runs. Each image file that lands there is one
    ''' touch: it is read, taken out of the folder and handed to the OnComplete of the capture started
    ''' last of those running, on the thread that started it, through the SynchronizationContext it had.
    ''' </summary>
    Public Class Capture
        Private Shared ReadOnly ImageFiles As String() = {".png", ".bmp", ".jpg"}
        Private Shared ReadOnly Running As New List(Of Capture)
        Private Shared ReadOnly Watch As New Timer(AddressOf Look, Nothing, 0, 100)
        Private _context As SynchronizationContext

        Public Sub New(ByVal priority As Priority)
        End Sub

        Public Property EventHandler As EventHandler

        Public Sub StartCapture()
            _context = If(SynchronizationContext.Current, New SynchronizationContext())
            SyncLock Running
                Running.Remove(Me)
                Running.Add(Me)
            End SyncLock
        End Sub

        Public Sub StopCapture()
            SyncLock Running
                Running.Remove(Me)
            End SyncLock
        End Sub

        Private Shared Function Latest() As Capture
            SyncLock Running
                Return Running.LastOrDefault()
            End SyncLock
        End Function

        Private Shared Sub Look(ByVal state As Object)
            If Not Monitor.TryEnter(Watch) Then Return
            Try
                If Latest() Is Nothing Then Return ' No capture runs: the folders need no reading.
                For Each folder As DirectoryInfo In Readers.Folders()
                    For Each file As FileInfo In folder.GetFiles().Where(Function(f) ImageFiles.Contains(f.Extension.ToLowerInvariant()))
                        Dim capture As Capture = Latest()
                        If capture Is Nothing Then Return
                        Dim sample As Sample
                        Try
                            Using image As Image = Image.FromStream(New MemoryStream(IO.File.ReadAllBytes(file.FullName)))
                                sample = New Sample(New Bitmap(image))
                            End Using
                            file.Delete()
                        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ArgumentException
                            Continue For ' Still being written: read again at the next look.
                        End Try
                        capture._context.Send(Sub(s) capture.EventHandler.OnComplete(capture, folder.Name, sample), Nothing)
                    Next
                Next
            Catch ex As IOException
                ' A reader's folder went away while it was read: the next look sees the readers anew.
            Finally
                Monitor.Exit(Watch)
            End Try
        End Sub
    End Class

    Public Class SampleConversion
        Public Sub ConvertToPicture(ByVal sample As Sample, ByRef picture As Bitmap)
            picture = New Bitmap(sample.Image)
        End Sub
    End Class

End Namespace

Namespace DPFP.Processing

    Public Enum DataPurpose
        Enrollment
        Verification
    End Enum

    Public Class FeatureExtraction
        ''' <summary>Fills features from the scan's pixels; feedback is Blank for a scan with no pattern.</summary>
        Public Sub CreateFeatureSet(ByVal sample As Sample, ByVal purpose As DataPurpose, ByRef feedback As Capture.CaptureFeedback, ByVal features As FeatureSet)
            Dim values As Single() = Pattern.FromImage(sample.Image)
            If values Is Nothing Then
                feedback = Capture.CaptureFeedback.Blank
            Else
                features.Values = values
                feedback = Capture.CaptureFeedback.Good
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Collects four feature sets; when they all match one another the template is their average,
    ''' otherwise the enrollment fails.
    ''' </summary>
    Public Class Enrollment
        Public Enum Status
            Insufficient
            Ready
            Failed
        End Enum

        Private Const Needed As Integer = 4
        Private ReadOnly _added As New List(Of Single())

        Public ReadOnly Property TemplateStatus As Status
        Public ReadOnly Property Template As Template

        Public ReadOnly Property FeaturesNeeded As Integer
            Get
                Return Needed - _added.Count
            End Get
        End Property

        Public Sub AddFeatures(ByVal features As FeatureSet)
            If FeaturesNeeded = 0 Then Throw New InvalidOperationException("No more fingerprint samples are needed.")
            _added.Add(features.Values)
            If FeaturesNeeded > 0 Then Return
            If _added.All(Function(a) _added.All(Function(b) Pattern.Matches(a, b))) Then
                _Template = New Template With {
                    .Values = Pattern.Normalize(Enumerable.Range(0, Pattern.Cells).Select(Function(i) _added.Sum(Function(a) a(i))).ToArray())}
                _TemplateStatus = Status.Ready
            Else
                _TemplateStatus = Status.Failed
            End If
        End Sub

        Public Sub Clear()
            _added.Clear()
            _Template = Nothing
            _TemplateStatus = Status.Insufficient
        End Sub
    End Class

End Namespace

Namespace DPFP.Verification

    Public Class Verification
        Public Class Result
            Public Property Verified As Boolean
        End Class

        Public Sub Verify(ByVal features As FeatureSet, ByVal template As Template, ByVal result As Result)
            result.Verified = Pattern.Matches(features.Values, template.Values)
        End Sub
    End Class

End Namespace

Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Works the program's windows as a user would: a reader folder to touch with drawn scans, and a
''' message loop that notes and closes each dialog that a window opens.
''' </summary>
Friend Class Ui
    Implements IDisposable

    Public ReadOnly Readers As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>Each dialog closed: a message box's text, or another window's name.</summary>
    Public ReadOnly Dialogs As New List(Of String)
    Private ReadOnly _seen As New HashSet(Of Form)
    Private ReadOnly _timer As New Windows.Forms.Timer With {.Interval = 50}

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Readers, "R1"))
        Environment.SetEnvironmentVariable("DPFP_READERS", Readers)
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        AddHandler _timer.Tick, AddressOf CloseDialogs
        _timer.Start()
    End Sub

    Private Sub CloseDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
            ' Mono's message box keeps its text in this field.
            Dim text As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
            If _seen.Add(dialog) Then Dialogs.Add(If(text Is Nothing, dialog.Name, CStr(text.GetValue(dialog))))
            ' A dialog that has opened another one closes once that one is closed.
            dialog.Close()
        Next
    End Sub

    ''' <summary>Runs the message loop until the condition holds, for ten seconds at most.</summary>
    Public Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While Not condition() AndAlso watch.Elapsed.TotalSeconds < 10
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        Assert.True(condition())
    End Sub

    ''' <summary>
    ''' A scan of one finger: its lines are drawn from the finger's number, moved by shift pixels.
    ''' Finger 0 is a blank scan.
    ''' </summary>
    Public Shared Function Scan(ByVal finger As Integer, Optional ByVal shift As Integer = 0) As Bitmap
        Dim bmp As New Bitmap(120, 140)
        Dim random As New Random(finger)
        Using g As Graphics = Graphics.FromImage(bmp), pen As New Pen(Color.Black, 4)
            g.Clear(Color.White)
            For i As Integer = 1 To If(finger = 0, 0, 10)
                g.DrawLine(pen, random.Next(120) + shift, random.Next(140) + shift, random.Next(120) + shift, random.Next(140) + shift)
            Next
        End Using
        Return bmp
    End Function

    ''' <summary>Drops the scan into reader R1's folder and waits until the reader has taken it.</summary>
    Public Sub Touch(ByVal scan As Bitmap)
        Dim drawn As String = Path.Combine(Readers, Path.GetRandomFileName())
        Dim file As String = Path.Combine(Readers, "R1", Path.GetRandomFileName() & ".png")
        scan.Save(drawn)
        IO.File.Move(drawn, file)
        WaitFor(Function() Not IO.File.Exists(file))
        Dim taken As Stopwatch = Stopwatch.StartNew()
        WaitFor(Function() taken.ElapsedMilliseconds > 300)
    End Sub

    ''' <summary>Enrolls four scans of the finger in the Test window; returns the template it raised.</summary>
    Public Function Enroll(ByVal frm As FrmTest, ByVal finger As Integer) As DPFP.Template
        Dim template As DPFP.Template = Nothing
        Dim handler As FrmTest.OnTemplateEventHandler = Sub(t) template = t
        AddHandler frm.OnTemplate, handler
        frm.BtnEnroll.PerformClick()
        For shift As Integer = 0 To 3
            Touch(Scan(finger, shift))
        Next
        WaitFor(Function() template IsNot Nothing)
        RemoveHandler frm.OnTemplate, handler
        Return template
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
        Directory.Delete(Readers, True)
    End Sub
End Class

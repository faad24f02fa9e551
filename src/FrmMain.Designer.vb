<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtnTest = New DevExpress.XtraEditors.SimpleButton
        Me.BtnBenchmark = New DevExpress.XtraEditors.SimpleButton
        Me.SuspendLayout()
        '
        'BtnTest
        '
        Me.BtnTest.Image = Global.Fingerprint.My.Resources.Resources.FPReader_24
        Me.BtnTest.Location = New System.Drawing.Point(12, 12)
        Me.BtnTest.Name = "BtnTest"
        Me.BtnTest.Size = New System.Drawing.Size(120, 40)
        Me.BtnTest.TabIndex = 0
        Me.BtnTest.Text = "Test"
        Me.BtnTest.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'BtnBenchmark
        '
        Me.BtnBenchmark.Image = Global.Fingerprint.My.Resources.Resources.Charts_and_Graphs_24
        Me.BtnBenchmark.Location = New System.Drawing.Point(138, 12)
        Me.BtnBenchmark.Name = "BtnBenchmark"
        Me.BtnBenchmark.Size = New System.Drawing.Size(120, 40)
        Me.BtnBenchmark.TabIndex = 1
        Me.BtnBenchmark.Text = "Benchmark"
        Me.BtnBenchmark.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(270, 64)
        Me.Controls.Add(Me.BtnBenchmark)
        Me.Controls.Add(Me.BtnTest)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Fingerprint"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnTest As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents BtnBenchmark As DevExpress.XtraEditors.SimpleButton
End Class

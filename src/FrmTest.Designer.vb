<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmTest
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmTest))
        Me.BtnEnroll = New DevExpress.XtraEditors.SimpleButton
        Me.PictureEdit1 = New DevExpress.XtraEditors.PictureEdit
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.BtnGetInfo = New DevExpress.XtraEditors.SimpleButton
        Me.TxtReaderInfo = New DevExpress.XtraEditors.MemoEdit
        Me.BtnVerify = New DevExpress.XtraEditors.SimpleButton
        Me.PictureEdit2 = New DevExpress.XtraEditors.PictureEdit
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TxtReaderInfo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnEnroll
        '
        Me.BtnEnroll.Location = New System.Drawing.Point(12, 137)
        Me.BtnEnroll.Name = "BtnEnroll"
        Me.BtnEnroll.Size = New System.Drawing.Size(100, 23)
        Me.BtnEnroll.TabIndex = 0
        Me.BtnEnroll.Text = "Enroll"
        '
        'PictureEdit1
        '
        Me.PictureEdit1.Location = New System.Drawing.Point(12, 12)
        Me.PictureEdit1.Name = "PictureEdit1"
        Me.PictureEdit1.Size = New System.Drawing.Size(100, 119)
        Me.PictureEdit1.TabIndex = 1
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Options.UseTextOptions = True
        Me.LabelControl1.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.LabelControl1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.LabelControl1.Location = New System.Drawing.Point(12, 166)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(206, 29)
        Me.LabelControl1.TabIndex = 2
        Me.LabelControl1.Text = "Press the enroll button to begin"
        '
        'BtnGetInfo
        '
        Me.BtnGetInfo.Location = New System.Drawing.Point(224, 231)
        Me.BtnGetInfo.Name = "BtnGetInfo"
        Me.BtnGetInfo.Size = New System.Drawing.Size(343, 23)
        Me.BtnGetInfo.TabIndex = 3
        Me.BtnGetInfo.Text = "Get Info From Readers"
        '
        'TxtReaderInfo
        '
        Me.TxtReaderInfo.Location = New System.Drawing.Point(224, 12)
        Me.TxtReaderInfo.Name = "TxtReaderInfo"
        Me.TxtReaderInfo.Properties.ReadOnly = True
        Me.TxtReaderInfo.Size = New System.Drawing.Size(343, 212)
        Me.TxtReaderInfo.TabIndex = 4
        '
        'BtnVerify
        '
        Me.BtnVerify.Enabled = False
        Me.BtnVerify.Location = New System.Drawing.Point(118, 137)
        Me.BtnVerify.Name = "BtnVerify"
        Me.BtnVerify.Size = New System.Drawing.Size(100, 23)
        Me.BtnVerify.TabIndex = 5
        Me.BtnVerify.Text = "Verify"
        '
        'PictureEdit2
        '
        Me.PictureEdit2.Location = New System.Drawing.Point(118, 12)
        Me.PictureEdit2.Name = "PictureEdit2"
        Me.PictureEdit2.Size = New System.Drawing.Size(100, 119)
        Me.PictureEdit2.TabIndex = 6
        '
        'FrmTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(579, 266)
        Me.Controls.Add(Me.PictureEdit2)
        Me.Controls.Add(Me.BtnVerify)
        Me.Controls.Add(Me.TxtReaderInfo)
        Me.Controls.Add(Me.BtnGetInfo)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.PictureEdit1)
        Me.Controls.Add(Me.BtnEnroll)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmTest"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Test"
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TxtReaderInfo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnEnroll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents BtnGetInfo As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents TxtReaderInfo As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents BtnVerify As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PictureEdit2 As DevExpress.XtraEditors.PictureEdit
End Class

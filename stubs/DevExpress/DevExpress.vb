' Stand-in for the DevExpress control suite, which no registry serves: each type is built on the
' Windows Forms control it stands for, with only the members that Fingerprint's forms use.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevExpress.Utils

    Public Enum WordWrap
        [Default]
        Wrap
    End Enum

    Public Enum HorzAlignment
        [Default]
        Center
    End Enum

    ''' <summary>How a control shows its text; each change is handed to the control at once.</summary>
    Public Class AppearanceObject
        Friend Sub New(ByVal changed As Action)
            Options = New AppearanceOptions(changed)
            TextOptions = New TextOptions(changed)
        End Sub

        Public ReadOnly Property Options As AppearanceOptions
        Public ReadOnly Property TextOptions As TextOptions
    End Class

    Public Class AppearanceOptions
        Private ReadOnly _changed As Action
        Private _useTextOptions As Boolean

        Friend Sub New(ByVal changed As Action)
            _changed = changed
        End Sub

        ''' <summary>Whether TextOptions apply at all.</summary>
        Public Property UseTextOptions As Boolean
            Get
                Return _useTextOptions
            End Get
            Set(ByVal value As Boolean)
                _useTextOptions = value
                _changed()
            End Set
        End Property
    End Class

    Public Class TextOptions
        Private ReadOnly _changed As Action
        Private _hAlignment As HorzAlignment

        Friend Sub New(ByVal changed As Action)
            _changed = changed
        End Sub

        ''' <summary>A label of fixed width wraps its text, so Wrap needs nothing more.</summary>
        Public Property WordWrap As WordWrap

        Public Property HAlignment As HorzAlignment
            Get
                Return _hAlignment
            End Get
            Set(ByVal value As HorzAlignment)
                _hAlignment = value
                _changed()
            End Set
        End Property
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Enum ButtonPredefines
        Combo
    End Enum

    Public Enum TextEditStyles
        Standard
        HideTextEditor
    End Enum

    Public Class EditorButton
        ''' <summary>A ComboBox draws its own drop-down button, so the kind needs no drawing here.</summary>
        Public Sub New(ByVal kind As ButtonPredefines)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors

    Public Enum LabelAutoSizeMode
        [Default]
        Vertical
    End Enum

    Public Enum HighlightStyle
        [Default]
        Skinned
    End Enum

    Public Class XtraForm
        Inherits Form
    End Class

    Public Class SimpleButton
        Inherits Button
    End Class

    Public NotInheritable Class XtraMessageBox
        Public Shared Function Show(ByVal text As String) As DialogResult
            Return MessageBox.Show(text)
        End Function

        Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(text, caption, buttons, icon)
        End Function
    End Class

    ''' <summary>
    ''' A Label. Its Default size mode fits the label to its text; Vertical keeps the width and fits
    ''' the height to the wrapped text.
    ''' </summary>
    Public Class LabelControl
        Inherits Label
        Private _autoSizeMode As LabelAutoSizeMode

        Public Sub New()
            AutoSize = True
            Appearance = New Utils.AppearanceObject(AddressOf ApplyAppearance)
        End Sub

        Public ReadOnly Property Appearance As Utils.AppearanceObject

        Public Shadows Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return _autoSizeMode
            End Get
            Set(ByVal value As LabelAutoSizeMode)
                _autoSizeMode = value
                AutoSize = value = LabelAutoSizeMode.Default
                FitHeight()
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            FitHeight()
        End Sub

        Private Sub FitHeight()
            If _autoSizeMode = LabelAutoSizeMode.Vertical Then Height = GetPreferredSize(New Size(Width, 0)).Height
        End Sub

        Private Sub ApplyAppearance()
            TextAlign = If(Appearance.Options.UseTextOptions AndAlso Appearance.TextOptions.HAlignment = Utils.HorzAlignment.Center,
                           ContentAlignment.TopCenter, ContentAlignment.TopLeft)
        End Sub
    End Class

    ''' <summary>An editor's Properties, which the designer sets between BeginInit and EndInit.</summary>
    Public Class EditProperties
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class PictureEdit
        Inherits PictureBox

        Public Sub New()
            BorderStyle = BorderStyle.FixedSingle
        End Sub

        Public ReadOnly Property Properties As New EditProperties
    End Class

    ''' <summary>A multi-line TextBox.</summary>
    Public Class MemoEdit
        Inherits TextBox

        Public Sub New()
            Multiline = True
            ScrollBars = ScrollBars.Vertical
            Properties = New MemoEditProperties(Me)
        End Sub

        Public ReadOnly Property Properties As MemoEditProperties
    End Class

    Public Class MemoEditProperties
        Inherits EditProperties
        Private ReadOnly _owner As TextBox

        Friend Sub New(ByVal owner As TextBox)
            _owner = owner
        End Sub

        Public Property [ReadOnly] As Boolean
            Get
                Return _owner.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                _owner.ReadOnly = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A ComboBox. EditValue is shown as its text, and shown again when the designer ends its
    ''' settings, once the list holds it.
    ''' </summary>
    Public Class ComboBoxEdit
        Inherits ComboBox
        Private _editValue As Object

        Public Sub New()
            Properties = New ComboBoxEditProperties(Me)
        End Sub

        Public ReadOnly Property Properties As ComboBoxEditProperties

        Public Property EditValue As Object
            Get
                Return _editValue
            End Get
            Set(ByVal value As Object)
                _editValue = value
                ShowEditValue()
            End Set
        End Property

        Friend Sub ShowEditValue()
            Text = Convert.ToString(_editValue)
        End Sub
    End Class

    Public Class ComboBoxEditProperties
        Inherits EditProperties
        Private ReadOnly _owner As ComboBoxEdit

        Friend Sub New(ByVal owner As ComboBoxEdit)
            _owner = owner
        End Sub

        Public ReadOnly Property Buttons As New List(Of Controls.EditorButton)
        Public Property HighlightedItemStyle As HighlightStyle

        Public ReadOnly Property Items As ComboBox.ObjectCollection
            Get
                Return _owner.Items
            End Get
        End Property

        ''' <summary>HideTextEditor leaves only the list to choose from.</summary>
        Public Property TextEditStyle As Controls.TextEditStyles
            Get
                Return If(_owner.DropDownStyle = ComboBoxStyle.DropDownList, Controls.TextEditStyles.HideTextEditor, Controls.TextEditStyles.Standard)
            End Get
            Set(ByVal value As Controls.TextEditStyles)
                _owner.DropDownStyle = If(value = Controls.TextEditStyles.HideTextEditor, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property

        Public Overrides Sub EndInit()
            _owner.ShowEditValue()
        End Sub
    End Class

End Namespace

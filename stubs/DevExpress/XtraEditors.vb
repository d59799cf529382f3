' Stand-in for DevExpress.XtraEditors: the forms, labels, buttons and editors that EVRERA and CoreFoundation use, each built on
' the WinForms control that does the same work. What the code sets through Properties and Appearance (text,
' font, colours, password char, max length, casing, items, values) is applied to that control.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    Public Enum LabelAutoSizeMode
        None = 0
        Vertical
    End Enum

    Public Class XtraForm
        Inherits Form

        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel()
    End Class

    Public Class XtraUserControl
        Inherits UserControl
    End Class

    Public Class LabelControl
        Inherits Label

        Private mAutoSizeMode As LabelAutoSizeMode

        ' A label fits its text unless the designer sets an AutoSizeMode (None, Vertical) to keep its width.
        Public Sub New()
            AutoSize = True
            Appearance = New AppearanceObject(Me)
        End Sub

        Public ReadOnly Property Appearance As AppearanceObject
        Public Property ShowToolTips As Boolean
        Public Property StyleController As Object

        ''' <summary>None and Vertical keep the width the designer gave; Vertical lets the height follow the text.</summary>
        Public Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return mAutoSizeMode
            End Get
            Set(ByVal value As LabelAutoSizeMode)
                mAutoSizeMode = value
                AutoSize = False
                FitHeight()
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            FitHeight()
        End Sub

        Private Sub FitHeight()
            If mAutoSizeMode = LabelAutoSizeMode.Vertical AndAlso Width > 0 Then
                Height = GetPreferredSize(New Size(Width, 0)).Height
            End If
        End Sub
    End Class

    Public Class SimpleButton
        Inherits Button

        Private mImageList As ImageCollection
        Private mImageIndex As Integer = -1

        ''' <summary>The button shows the collection's image at ImageIndex, when the collection holds it.</summary>
        Public Shadows Property ImageList As ImageCollection
            Get
                Return mImageList
            End Get
            Set(ByVal value As ImageCollection)
                mImageList = value
                ShowListImage()
            End Set
        End Property

        Public Shadows Property ImageIndex As Integer
            Get
                Return mImageIndex
            End Get
            Set(ByVal value As Integer)
                mImageIndex = value
                ShowListImage()
            End Set
        End Property

        Private Sub ShowListImage()
            If mImageList IsNot Nothing AndAlso mImageIndex >= 0 AndAlso mImageIndex < mImageList.ImageList.Images.Count Then
                Image = mImageList.ImageList.Images(mImageIndex)
            End If
        End Sub
    End Class

    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            Appearance = New AppearanceObject(Me)
        End Sub

        Public ReadOnly Property Appearance As AppearanceObject

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class TextEdit
        Inherits TextBox

        Public Sub New()
            Properties = New RepositoryItemTextEdit(Me)
        End Sub

        Public ReadOnly Property Properties As RepositoryItemTextEdit
    End Class

    Public Class ComboBoxEdit
        Inherits ComboBox

        Public Sub New()
            Properties = New RepositoryItemComboBox(Me)
        End Sub

        Public ReadOnly Property Properties As RepositoryItemComboBox
    End Class

    ''' <summary>
    ''' A list to pick from. EditValue is the picked item (its ValueMember value when the list is bound with
    ''' one), Nothing while nothing is picked; NullText shows while nothing is picked.
    ''' </summary>
    Public Class LookUpEdit
        Inherits ComboBox

        Public Sub New()
            Properties = New RepositoryItemLookUpEdit(Me)
        End Sub

        Public ReadOnly Property Properties As RepositoryItemLookUpEdit

        Public Property EditValue As Object
            Get
                If SelectedIndex < 0 Then Return Nothing
                Return If(String.IsNullOrEmpty(ValueMember), SelectedItem, SelectedValue)
            End Get
            Set(ByVal value As Object)
                If value Is Nothing OrElse IsDBNull(value) Then
                    SelectedIndex = -1
                ElseIf String.IsNullOrEmpty(ValueMember) Then
                    SelectedItem = value
                Else
                    SelectedValue = value
                End If
            End Set
        End Property

        Friend Sub ShowNullText()
            If SelectedIndex < 0 Then Text = Properties.NullText
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            ShowNullText()
        End Sub
    End Class

    ''' <summary>A number editor without limits (the code sets none). EditValue is Nothing while the box is empty.</summary>
    Public Class SpinEdit
        Inherits NumericUpDown

        Public Sub New()
            Minimum = Decimal.MinValue
            Maximum = Decimal.MaxValue
            Properties = New RepositoryItemSpinEdit()
        End Sub

        Public ReadOnly Property Properties As RepositoryItemSpinEdit

        Public Property EditValue As Object
            Get
                If Text.Trim() = String.Empty Then Return Nothing
                Return Value
            End Get
            Set(ByVal value As Object)
                If value Is Nothing OrElse IsDBNull(value) Then
                    Text = String.Empty
                Else
                    Me.Value = CDec(value)
                    UpdateEditText()
                End If
            End Set
        End Property
    End Class

    ''' <summary>A progress bar whose EditValue is its position (0 to 100).</summary>
    Public Class ProgressBarControl
        Inherits ProgressBar

        Public Sub New()
            Properties = New RepositoryItemProgressBar()
        End Sub

        Public ReadOnly Property Properties As RepositoryItemProgressBar
        Public Property ShowToolTips As Boolean
        Public Property StyleController As Object

        Public Property EditValue As Object
            Get
                Return Value
            End Get
            Set(ByVal value As Object)
                Me.Value = If(value Is Nothing OrElse IsDBNull(value), Minimum, CInt(value))
            End Set
        End Property
    End Class

    ''' <summary>A progress bar that only shows that work goes on; its EditValue is kept, not shown.</summary>
    Public Class MarqueeProgressBarControl
        Inherits ProgressBar

        Public Sub New()
            Style = ProgressBarStyle.Marquee
            Properties = New RepositoryItem()
        End Sub

        Public ReadOnly Property Properties As RepositoryItem
        Public Property ShowToolTips As Boolean
        Public Property StyleController As Object
        Public Property EditValue As Object
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Enum ButtonPredefines
        Combo = 0
    End Enum

    Public Enum BorderStyles
        Flat = 0
    End Enum

    ''' <summary>A button of an editor (drop-down, spin); the WinForms controls draw their own.</summary>
    Public Class EditorButton
        Public Sub New()
        End Sub

        Public Sub New(ByVal kind As ButtonPredefines)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>The Properties of an editor: settings that are applied to the editor control.</summary>
    Public Class RepositoryItem
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem

        Private ReadOnly mOwner As TextBox

        Friend Sub New(ByVal owner As TextBox)
            mOwner = owner
            Appearance = New AppearanceObject(owner)
        End Sub

        Public ReadOnly Property Appearance As AppearanceObject

        Public Property CharacterCasing As CharacterCasing
            Get
                Return mOwner.CharacterCasing
            End Get
            Set(ByVal value As CharacterCasing)
                mOwner.CharacterCasing = value
            End Set
        End Property

        Public Property MaxLength As Integer
            Get
                Return mOwner.MaxLength
            End Get
            Set(ByVal value As Integer)
                mOwner.MaxLength = value
            End Set
        End Property

        Public Property PasswordChar As Char
            Get
                Return mOwner.PasswordChar
            End Get
            Set(ByVal value As Char)
                mOwner.PasswordChar = value
            End Set
        End Property
    End Class

    Public Class RepositoryItemButtonEdit
        Inherits RepositoryItem

        Public ReadOnly Property Buttons As New List(Of EditorButton)
    End Class

    Public Class RepositoryItemComboBox
        Inherits RepositoryItemButtonEdit

        Private ReadOnly mOwner As ComboBox

        Friend Sub New(ByVal owner As ComboBox)
            mOwner = owner
        End Sub

        ''' <summary>The combo box's own item list.</summary>
        Public ReadOnly Property Items As ComboBox.ObjectCollection
            Get
                Return mOwner.Items
            End Get
        End Property
    End Class

    Public Class RepositoryItemLookUpEdit
        Inherits RepositoryItemButtonEdit

        Private ReadOnly mOwner As LookUpEdit
        Private mNullText As String = String.Empty

        Friend Sub New(ByVal owner As LookUpEdit)
            mOwner = owner
        End Sub

        Public Property NullText As String
            Get
                Return mNullText
            End Get
            Set(ByVal value As String)
                mNullText = value
                mOwner.ShowNullText()
            End Set
        End Property
    End Class

    Public Class RepositoryItemSpinEdit
        Inherits RepositoryItemButtonEdit

    End Class

    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem

        ''' <summary>Whether the percentage is written on the bar; WinForms bars show none, so it is only kept.</summary>
        Public Property ShowTitle As Boolean
    End Class

End Namespace

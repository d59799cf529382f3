' A splash control that centers itself over a parent control and shows a caption, a description
' and one of three indicators: an animated image, a progress bar or a marquee bar. Every
' constructor funnels into InitObject, which attaches the control to the parent, picks the visible
' layout items, hides the control and centers it. It can also re-center the control whenever the
' parent's client size changes. Callers then use Show to fill the labels and reveal the splash,
' and SetProgressValue to drive the bar. The read-only properties return the last values passed to
' these methods.
Namespace Controls
Public Class CTRL_LoadingSplash

    ''' <summary>
    ''' Chooses which layout item InitLayout makes visible.
    ''' </summary>
    Public Enum eLoadingType
        LoadingImage = 0
        ProgressBar = 1
        MarqueeProgressBar = 2
    End Enum

    Private _Caption As String
    Public ReadOnly Property Caption() As String
        Get
            Return _Caption
        End Get
    End Property

    Private _Description As String
    Public ReadOnly Property Description() As String
        Get
            Return _Description
        End Get
    End Property

    Private _LoadingType As eLoadingType
    Public ReadOnly Property LoadingType() As eLoadingType
        Get
            Return _LoadingType
        End Get
    End Property

    Private _ProgressValue As Integer
    Public ReadOnly Property ProgressValue() As Integer
        Get
            Return _ProgressValue
        End Get
    End Property

#Region "Costruttore"

    ''' <summary>
    ''' Defaults to the loading image, the default text alignment and re-centering on parent resize.
    ''' </summary>
    Public Sub New(ByVal Parent As Control)
        InitializeComponent()
        InitObject(Parent, eLoadingType.LoadingImage, DevExpress.Utils.HorzAlignment.Default, True)
    End Sub

    Public Sub New(ByVal Parent As Control, ByVal LoadingType As eLoadingType)
        InitializeComponent()
        InitObject(Parent, LoadingType, DevExpress.Utils.HorzAlignment.Default, True)
    End Sub

    Public Sub New(ByVal Parent As Control, ByVal LoadingType As eLoadingType, ByVal TextAlign As DevExpress.Utils.HorzAlignment)
        InitializeComponent()
        InitObject(Parent, LoadingType, TextAlign, True)
    End Sub

    Public Sub New(ByVal Parent As Control, ByVal LoadingType As eLoadingType, ByVal TextAlign As DevExpress.Utils.HorzAlignment, ByVal HandleParentSize As Boolean)
        InitializeComponent()
        InitObject(Parent, LoadingType, TextAlign, HandleParentSize)
    End Sub

#End Region

    ''' <summary>
    ''' Keeps the splash centered when the parent is resized, if HandleParentSize was True.
    ''' </summary>
    Private Sub Parent_Resize(ByVal sender As Object, ByVal e As EventArgs)
        CalculateCenter()
    End Sub

    ''' <summary>
    ''' Parent and _LoadingType must be assigned before InitLayout and CalculateCenter, because both
    ''' read them. With a Nothing parent, the hiding, centering and resize hook are all skipped.
    ''' </summary>
    Private Sub InitObject(ByVal Parent As Control, ByVal LoadingType As eLoadingType, ByVal TextAlign As DevExpress.Utils.HorzAlignment, ByVal HandleParentSize As Boolean)

        Me.Parent = Parent
        Me._LoadingType = LoadingType

        InitLayout()

        If Not Me.Parent Is Nothing Then
            ' The splash stays hidden until Show is called.
            Me.Hide()
            CalculateCenter()

            If HandleParentSize Then
                AddHandler Me.Parent.ClientSizeChanged, AddressOf Parent_Resize

            End If
        End If

        lblCaption.Appearance.TextOptions.HAlignment = TextAlign
        lblDescription.Appearance.TextOptions.HAlignment = TextAlign

        Me.BringToFront()

    End Sub

    ''' <summary>
    ''' Hides every optional item first, then shows only those for the current type. For example,
    ''' ProgressBar shows just LCI_Progress, while LoadingImage also shows both empty-space items
    ''' around the image. A value outside the enum leaves all of them hidden.
    ''' </summary>
    Private Sub InitLayout()
        LCI_Image.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        LCI_Progress.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        LCI_Marquee.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        EmptySpaceItem5.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        EmptySpaceItem1.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never

        Select Case LoadingType
            Case eLoadingType.LoadingImage
                LCI_Image.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                EmptySpaceItem5.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
                EmptySpaceItem1.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
            Case eLoadingType.ProgressBar
                LCI_Progress.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
            Case eLoadingType.MarqueeProgressBar
                LCI_Marquee.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
        End Select
    End Sub

    Public Sub SetCaption(ByVal Caption As String)
        Me._Caption = Caption
        lblCaption.Text = Me._Caption

    End Sub

    Public Sub SetDescription(ByVal Description As String)
        Me._Description = Description
        lblDescription.Text = Me._Description
    End Sub


    ''' <summary>
    ''' Imposta il valore del progress
    ''' </summary>
    Public Sub SetProgressValue(ByVal Value As Integer)

        ' Clamps the value to the 0 to 100 range, so -5 becomes 0 and 150 becomes 100.
        If Value <= 0 Then Value = 0
        If Value >= 100 Then Value = 100

        ' The property and the displayed bar always receive the same clamped value.
        Me._ProgressValue = Value
        CTRL_LoadingForeground.EditValue = Value
    End Sub

    Public Sub CalculateCenter()
        CalculateCenter_(Me.Parent)
    End Sub

    Private Sub CalculateCenter_(ByVal Parent As Control)

        If Not Parent Is Nothing Then
            ' With a parent of 800x600 and a control of 200x100, the location is (300, 250). CInt
            ' rounds half to even, so 300.5 becomes 300. If the control is larger than the parent,
            ' the coordinates are negative.
            Me.Location = New Point(CInt((Parent.ClientSize.Width - Me.Size.Width) / 2), CInt((Parent.ClientSize.Height - Me.Size.Height) / 2))
        End If

    End Sub

    ''' <summary>
    ''' Sets the labels before showing, so the splash never appears with stale text. BringToFront
    ''' puts it above sibling controls added after it was created.
    ''' </summary>
    Public Overloads Sub Show(ByVal Caption As String, ByVal Description As String)
        SetCaption(Caption)
        SetDescription(Description)

        Me.BringToFront()
        MyBase.Show()

    End Sub

End Class
End Namespace

' Stand-in for DevExpress.Utils (appearance, text options, image collections) and DevExpress.LookAndFeel
' (skins): only what the designers of EVRERA and CoreFoundation set. Appearance values are applied to the WinForms control
' that owns them.
Imports System.ComponentModel

Namespace DevExpress.Utils

    Public Enum HorzAlignment
        [Default] = 0
        Center
    End Enum

    Public Enum VertAlignment
        Top = 0
        Center
    End Enum

    Public Enum WordWrap
        NoWrap = 0
        Wrap
    End Enum

    ''' <summary>Font, colours and text options of a control; each value set is applied to the control.</summary>
    Public Class AppearanceObject
        Private ReadOnly mOwner As Control
        Private mFont As Font
        Private mForeColor As Color = Color.Empty
        Private mBackColor As Color = Color.Empty

        Friend Sub New(ByVal owner As Control)
            mOwner = owner
            Options = New AppearanceOptions()
            TextOptions = New TextOptions(Me)
        End Sub

        Public ReadOnly Property Options As AppearanceOptions
        Public ReadOnly Property TextOptions As TextOptions

        Public Property Font As Font
            Get
                Return If(mFont, mOwner.Font)
            End Get
            Set(ByVal value As Font)
                mFont = value
                mOwner.Font = value
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return mForeColor
            End Get
            Set(ByVal value As Color)
                mForeColor = value
                mOwner.ForeColor = value
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return mBackColor
            End Get
            Set(ByVal value As Color)
                mBackColor = value
                mOwner.BackColor = value
            End Set
        End Property

        ' Alignment reaches the controls that align their text (labels).
        Friend Sub ApplyTextOptions()
            Dim lbl As Label = TryCast(mOwner, Label)
            If lbl Is Nothing Then Return
            Dim h As Integer = If(TextOptions.HAlignment = HorzAlignment.Center, 1, 0)
            Dim v As Integer = If(TextOptions.VAlignment = VertAlignment.Center, 1, 0)
            Dim aligns As ContentAlignment(,) = {{ContentAlignment.TopLeft, ContentAlignment.TopCenter},
                                                 {ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter}}
            lbl.TextAlign = aligns(v, h)
        End Sub
    End Class

    Public Class AppearanceOptions
        Public Property UseFont As Boolean
        Public Property UseBackColor As Boolean
        Public Property UseTextOptions As Boolean
    End Class

    Public Class TextOptions
        Private ReadOnly mAppearance As AppearanceObject
        Private mHAlignment As HorzAlignment
        Private mVAlignment As VertAlignment

        Friend Sub New(ByVal appearance As AppearanceObject)
            mAppearance = appearance
        End Sub

        Public Property HAlignment As HorzAlignment
            Get
                Return mHAlignment
            End Get
            Set(ByVal value As HorzAlignment)
                mHAlignment = value
                mAppearance.ApplyTextOptions()
            End Set
        End Property

        Public Property VAlignment As VertAlignment
            Get
                Return mVAlignment
            End Get
            Set(ByVal value As VertAlignment)
                mVAlignment = value
                mAppearance.ApplyTextOptions()
            End Set
        End Property

        Public Property WordWrap As WordWrap
    End Class

    ''' <summary>The serialized images a designer keeps in its .resx (none ship here).</summary>
    <Serializable>
    Public Class ImageCollectionStreamer
    End Class

    ''' <summary>Images for buttons, held in a WinForms ImageList.</summary>
    Public Class ImageCollection
        Inherits Component
        Implements ISupportInitialize

        Friend ReadOnly ImageList As New ImageList()

        Public Sub New()
            Images = New Images(ImageList)
        End Sub

        Public Sub New(ByVal container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        Public Property ImageStream As ImageCollectionStreamer
        Public ReadOnly Property Images As Images

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then ImageList.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class Images
        Private ReadOnly mList As ImageList

        Friend Sub New(ByVal list As ImageList)
            mList = list
        End Sub

        ''' <summary>Names an image; a name given before its image exists is ignored, as there is nothing to name.</summary>
        Public Sub SetKeyName(ByVal index As Integer, ByVal name As String)
            If index >= 0 AndAlso index < mList.Images.Count Then mList.Images.SetKeyName(index, name)
        End Sub
    End Class

End Namespace

Namespace DevExpress.LookAndFeel

    ''' <summary>The skin of a form; skins are not drawn here, so the name is only kept.</summary>
    Public Class UserLookAndFeel
        Public Property SkinName As String
    End Class

End Namespace

' Stand-in for DevExpress.XtraLayout (layout control, groups and items) and DevExpress.XtraWaitForm
' (progress panel), as CTRL_LoadingSplash uses them. The controls keep the places the designer gives them;
' an item's Visibility shows or hides the control it holds.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraLayout.Utils

Namespace DevExpress.XtraLayout

    Public Enum SizeConstraintsType
        Custom = 0
    End Enum

    Public Class LayoutControl
        Inherits Panel
        Implements ISupportInitialize

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        End Sub

        Public Property Root As LayoutControlGroup
        Public ReadOnly Property OptionsView As New OptionsView()

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class OptionsView
        Public Property ItemBorderColor As Color
        Public Property UseDefaultDragAndDropRendering As Boolean
    End Class

    Public MustInherit Class BaseLayoutItem
        Implements ISupportInitialize

        Private mVisibility As LayoutVisibility = LayoutVisibility.Always

        Public Property Name As String
        Public Property Location As Point
        Public Property Size As Size
        Public Property TextSize As Size
        Public Property TextVisible As Boolean = True
        Public Property Padding As DevExpress.XtraLayout.Utils.Padding

        Public Property Visibility As LayoutVisibility
            Get
                Return mVisibility
            End Get
            Set(ByVal value As LayoutVisibility)
                mVisibility = value
                OnVisibilityChanged()
            End Set
        End Property

        Protected Overridable Sub OnVisibilityChanged()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class LayoutControlGroup
        Inherits BaseLayoutItem

        Public ReadOnly Property Items As New List(Of BaseLayoutItem)
    End Class

    ''' <summary>Holds one control; hiding the item hides the control.</summary>
    Public Class LayoutControlItem
        Inherits BaseLayoutItem

        Private mControl As Control

        ''' <summary>
        ''' Setting the control passes the item's Visibility on to it, but not the item's Location
        ''' or Size: the control keeps its own bounds, whereas a DevExpress layout item places and
        ''' sizes its control itself.
        ''' </summary>
        Public Property Control As Control
            Get
                Return mControl
            End Get
            Set(ByVal value As Control)
                mControl = value
                OnVisibilityChanged()
            End Set
        End Property

        Protected Overrides Sub OnVisibilityChanged()
            If mControl IsNot Nothing Then mControl.Visible = (Visibility = LayoutVisibility.Always)
        End Sub
    End Class

    Public Class EmptySpaceItem
        Inherits BaseLayoutItem

        Public Property AllowHotTrack As Boolean
        Public Property MinSize As Size
        Public Property SizeConstraintsType As SizeConstraintsType
    End Class

End Namespace

Namespace DevExpress.XtraLayout.Utils

    Public Enum LayoutVisibility
        Always = 0
        Never
    End Enum

    ''' <summary>Space around an item: left, right, top, bottom.</summary>
    Public Structure Padding
        Private ReadOnly mLeft, mRight, mTop, mBottom As Integer

        Public Sub New(ByVal left As Integer, ByVal right As Integer, ByVal top As Integer, ByVal bottom As Integer)
            mLeft = left
            mRight = right
            mTop = top
            mBottom = bottom
        End Sub
    End Structure

End Namespace

Namespace DevExpress.XtraWaitForm

    ''' <summary>The "please wait" indicator: a running (marquee) progress bar.</summary>
    Public Class ProgressPanel
        Inherits ProgressBar

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            Style = ProgressBarStyle.Marquee
            Appearance = New AppearanceObject(Me)
        End Sub

        Public ReadOnly Property Appearance As AppearanceObject
        Public Property AutoHeight As Boolean
        Public Property BarAnimationElementThickness As Integer
        ''' <summary>
        ''' ShowCaption and ShowDescription are only stored, and this stub draws no text, while the
        ''' DevExpress ProgressPanel shows its caption and description beside its animation.
        ''' </summary>
        Public Property ShowCaption As Boolean
        Public Property ShowDescription As Boolean
        Public Property ShowToolTips As Boolean
        Public Property StyleController As Object
    End Class

End Namespace

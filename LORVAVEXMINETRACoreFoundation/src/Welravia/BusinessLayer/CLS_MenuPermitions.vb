' Business-layer entry point for menu permissions: every member delegates to a single data-layer
' object of the same name, without adding logic of its own. Permissions are saved and read per
' user initials, position code or group code, each tied to a menu item id with an allow flag.
' GetAllUserPermitions takes all three keys at once.
Namespace Welravia.BusinessLayer
    Public Class CLS_MenuPermitions
        ''' <summary>
        ''' Created when the object is constructed, so it is never Nothing and the connection string
        ''' can be set at any time.
        ''' </summary>
        Private ObjDataLayer As New DataLayer.CLS_MenuPermitions

#Region "Propiedades"

        ''' <summary>
        ''' Has no backing field; reads and writes go straight to the data layer, so the two can
        ''' never disagree.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return Me.ObjDataLayer.ConnectionString
            End Get
            Set(ByVal value As String)
                Me.ObjDataLayer.ConnectionString = value
            End Set
        End Property

#End Region

#Region "Metodos"

        Public Function SaveMenuPermition(ByVal Initials As String, ByVal ItemId As Integer, ByVal Permition As Boolean) As Boolean
            Return Me.ObjDataLayer.SaveMenuPermition(Initials, ItemId, Permition)
        End Function

        Public Function SavePositionMenuPermition(ByVal PositionCode As String, ByVal ItemId As Integer, ByVal Permition As Boolean) As Boolean
            Return Me.ObjDataLayer.SavePositionMenuPermition(PositionCode, ItemId, Permition)
        End Function

        Public Function SaveGroupMenuPermition(ByVal GroupCode As String, ByVal ItemId As Integer, ByVal Permition As Boolean) As Boolean
            Return Me.ObjDataLayer.SaveGroupMenuPermition(GroupCode, ItemId, Permition)
        End Function

        Public Function GetMenuPermitionsByUser(ByVal Initials As String) As DataTable
            Return Me.ObjDataLayer.GetMenuPermitionsByUser(Initials)
        End Function

        Public Function GetMenuPermitionByPositionCode(ByVal PositionCode As String) As DataTable
            Return Me.ObjDataLayer.GetMenuPermitionByPositionCode(PositionCode)
        End Function

        Public Function GetMenuPermitionByGroupCode(ByVal GroupCode As String) As DataTable
            Return Me.ObjDataLayer.GetMenuPermitionByGroupCode(GroupCode)
        End Function

        ''' <summary>
        ''' All three keys are passed through unchanged; how they are combined is decided by the
        ''' data layer.
        ''' </summary>
        Public Function GetAllUserPermitions(ByVal Initials As String, PositionCode As String, GroupCode As String) As DataTable
            Return Me.ObjDataLayer.GetAllUserPermitions(Initials, PositionCode, GroupCode)
        End Function

        Public Function ActivateMenuForUser(ByVal Initials As String) As Boolean
            Return Me.ObjDataLayer.ActivateMenuForUser(Initials)
        End Function


#End Region

    End Class
End Namespace

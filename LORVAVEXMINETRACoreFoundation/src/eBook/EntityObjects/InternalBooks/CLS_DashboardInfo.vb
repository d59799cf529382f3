Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' One dashboard record. FieldName holds the database column each property maps to, so a
    ''' renamed constant changes the column read or written.
    ''' </summary>
    Public Class CLS_DashboardInfo
        Public Class FieldName
            ''' <summary>
            ''' The Id property maps to the column "num_doc", not "Id".
            ''' </summary>
            Public Const Id As String = "num_doc"
            Public Const Name As String = "name"
            Public Const Description As String = "description"
            Public Const XMLContent As String = "XMLContent"
            Public Const XMLName As String = "XMLName"
            Public Const UpdateByChk As String = "UpdateByChk"
            Public Const DashboardType As String = "DashboardType"
        End Class

#Region " Properties "

        ''' <summary>
        ''' Indicates the unique id assigned in database.
        ''' </summary>
        ''' <value>Unique Id</value>
        ''' <returns>Unique Id</returns>
        Public Property Id() As Integer

        ''' <summary>
        ''' Indicates the dashboard name.
        ''' </summary>
        ''' <value>Name</value>
        ''' <returns>Name or String.Empty</returns>
        Public Property Name() As String = String.Empty

        ''' <summary>
        ''' Indicates the dashboard description.
        ''' </summary>
        ''' <value>Description or String.Empty</value>
        ''' <returns>Description or String.Empty</returns>
        Public Property Description() As String = String.Empty

        ''' <summary>
        ''' Dashboard information in xml format.
        ''' </summary>
        ''' <value>XMLContent or String.Empty</value>
        ''' <returns>XMLContent or String.Empty</returns>
        Public Property XMLContent() As String = String.Empty

        ''' <summary>
        ''' Indicates the folder name in xml files.
        ''' </summary>
        ''' <value>XMLName or String.Empty</value>
        ''' <returns>XMLName or String.Empty</returns>
        Public Property XMLName() As String = String.Empty

        ''' <summary>
        ''' Starts as True, so a new instance has this set until it is cleared.
        ''' </summary>
        Public Property UpdateByChk As Boolean = True

        ''' <summary>
        ''' The values are fixed explicitly. Renumbering a member changes the integer it stands for.
        ''' </summary>
        Public Enum eDashboardType
            DashboardsDeUsuario = 0
            DashboardsDeLosModulos = 1
            DashboardsInternos = 2
        End Enum


        ''' <summary>
        ''' With no initializer, a new instance is DashboardsDeUsuario (0).
        ''' </summary>
        Public Property DashboardType() As eDashboardType

#End Region

    End Class
End Namespace

Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' Configuración de un subconjunto (libro SubSet_Sist): encabezado.
    ''' </summary>
    Public Class CLS_SubsetInfo
        ''' <summary>
        ''' Book and Libro share the value 1, so they are aliases. ToString of 1 may return either
        ''' name, so compare values rather than names.
        ''' </summary>
        Public Enum eSubSetSourceType
            Book = 1
            Libro = 1
            Report = 2
            View = 3
            SubSet = 4
            ''' <summary>
            ''' No member has the value 0, so SourceType and SourceTypeDetail on a new instance
            ''' match none of these members until they are set.
            ''' </summary>
            Custom = 5
        End Enum

        Public Property Id As Integer
        ''' <summary>
        ''' The string properties start as String.Empty, not Nothing.
        ''' </summary>
        Public Property Code As String = String.Empty
        Public Property Title As String = String.Empty
        Public Property SourceType As eSubSetSourceType
        Public Property SourceId As Integer
        Public Property FilterId As Integer
        Public Property AllowNew As Boolean
        Public Property AllowEdit As Boolean
        Public Property AllowDelete As Boolean
        Public Property AllowEditOnGrid As Boolean
        Public Property DisplayExcelButton As Boolean
        Public Property DisplayEmailButton As Boolean
        Public Property DisplayPreviewButton As Boolean
        Public Property MultiSelect As Boolean
        Public Property [ReadOnly] As Boolean
        Public Property EmailTemplate As Integer
        Public Property IdCicloDeFirmas As Integer
        Public Property PermisoABC As Integer
        Public Property GenerateFile As Integer
        ''' <summary>
        ''' The detail source is described the same way as SourceType and SourceId, using the same
        ''' enum.
        ''' </summary>
        Public Property SourceTypeDetail As eSubSetSourceType
        Public Property SourceIdDetail As Integer
        Public Property SourceDetail As Boolean
        Public Property RelationShipFieldEnc As String = String.Empty
        Public Property RelationShipFieldDet As String = String.Empty
        ''' <summary>
        ''' Processes has no initializer, so it is Nothing on a new instance. A list must be
        ''' assigned before any process is added.
        ''' </summary>
        Public Property Processes As List(Of CLS_SubsetProcessInfo)
    End Class

    ''' <summary>
    ''' Proceso de un subconjunto (detalle del libro SubSet_Sist).
    ''' </summary>
    Public Class CLS_SubsetProcessInfo
        Public Property Id As Integer
        Public Property ProcessName As String = String.Empty
        Public Property FullPath As String = String.Empty
        Public Property Parameters As String = String.Empty
        ''' <summary>
        ''' Both flags start False, so a new process is hidden and has UpdateAfterExecution off
        ''' until they are set.
        ''' </summary>
        Public Property UpdateAfterExecution As Boolean
        Public Property Visible As Boolean
    End Class
End Namespace

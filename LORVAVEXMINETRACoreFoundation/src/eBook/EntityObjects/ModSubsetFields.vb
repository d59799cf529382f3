Namespace eBook.EntityObjects.Modules
    ''' <summary>
    ''' Columnas del libro de subconjuntos (SubSet_Sist): encabezado y detalle de procesos.
    ''' </summary>
    Public Module ModSubsetFields
        ''' <summary>
        ''' Header columns of a subset: the source it reads, its filter, which grid actions and
        ''' buttons are allowed, and its e-mail template.
        ''' </summary>
        Public Const SUBSET_ID As String = "Id"
        Public Const SUBSET_CODE As String = "Clave"
        Public Const SUBSET_TITLE As String = "Title"
        ''' <summary>
        ''' SourceType and SourceId name the object the header rows come from. SourceTypeDetail,
        ''' SourceIdDetail and SourceDetail do the same for the detail, and RelationShipFieldEnc and
        ''' RelationShipFieldDet hold the field on each side that links them.
        ''' </summary>
        Public Const SUBSET_SOURCE_TYPE As String = "SourceType"
        Public Const SUBSET_SOURCE_ID As String = "SourceId"
        Public Const SUBSET_FILTER_ID As String = "FilterId"
        Public Const SUBSET_ALLOW_NEW As String = "AllowNew"
        Public Const SUBSET_ALLOW_EDIT As String = "AllowEdit"
        Public Const SUBSET_ALLOW_DELETE As String = "AllowDelete"
        Public Const SUBSET_ALLOW_EDIT_ON_GRID As String = "AllowEditOnGrid"
        Public Const SUBSET_DISPLAY_EXCEL As String = "DisplayExcelButton"
        Public Const SUBSET_DISPLAY_EMAIL As String = "DisplayEmailButton"
        Public Const SUBSET_DISPLAY_PREVIEW As String = "DisplayPreviewButton"
        Public Const SUBSET_MULTISELECT As String = "MultiSelect"
        Public Const SUBSET_READONLY As String = "ReadOnly"
        Public Const SUBSET_EMAIL_TEMPLATE As String = "EmailTemplate"
        ''' <summary>
        ''' Id of the signing cycle tied to the subset.
        ''' </summary>
        Public Const SUBSET_ID_CICLO_DE_FIRMAS As String = "IdCicloDeFirmas"
        Public Const SUBSET_PERMISOABC As String = "PermisoABC"
        Public Const SUBSET_GENERATE_FILE As String = "GenerateFile"
        Public Const SUBSET_SOURCE_TYPE_DETAIL As String = "SourceTypeDetail"
        Public Const SUBSET_SOURCE_ID_DETAIL As String = "SourceIdDetail"
        Public Const SUBSET_SOURCE_DETAIL As String = "SourceDetail"
        Public Const SUBSET_RELATIONSHIP_FIELD_ENC As String = "RelationShipFieldEnc"
        Public Const SUBSET_RELATIONSHIP_FIELD_DET As String = "RelationShipFieldDet"

        ''' <summary>
        ''' Columns of the process detail rows: the process name, its full path, the parameters
        ''' passed to it, the UpdateAfterExecution flag and whether it is visible.
        ''' </summary>
        Public Const PROCESS_NAME As String = "ProcessName"
        Public Const PROCESS_PATH As String = "FullPath"
        Public Const PROCESS_PARAMETERS As String = "Parameters"
        Public Const PROCESS_UPDATE As String = "UpdateAfterExecution"
        Public Const PROCESS_VISIBLE As String = "Visible"

        ''' <summary>
        ''' ListOfBiteFields.ID is defined as SUBSET_ID, so it always names the same column, "Id".
        ''' Changing SUBSET_ID changes this constant too.
        ''' </summary>
        Public Class ListOfBiteFields
            Public Const ID As String = SUBSET_ID
        End Class
    End Module
End Namespace

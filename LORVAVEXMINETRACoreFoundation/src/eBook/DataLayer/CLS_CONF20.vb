Namespace eBOOK.DataLayer
    ''' <summary>
    ''' Columnas de la tabla CONF20 (tableros).
    ''' </summary>
    Public Class CLS_CONF20
        ''' <summary>
        ''' Each constant carries the exact CONF20 column name. The value, not the constant's name,
        ''' must match the database, as with str_CONF20_Prompt20 holding "BDPrompt20".
        ''' </summary>
        Public Const str_CONF20_BDId20 As String = "BDId20"
        Public Const str_CONF20_BDDepto20 As String = "BDDepto20"
        Public Const str_CONF20_BDNombre20 As String = "BDNombre20"
        Public Const str_CONF20_Prompt20 As String = "BDPrompt20"
        Public Const str_CONF20_BDNomRep20 As String = "BDNomRep20"
        Public Const str_CONF20_BDNumEmp20 As String = "BDNumEmp20"
        Public Const str_CONF20_BDCveTin20 As String = "BDCveTin20"
        Public Const str_CONF20_Menu20 As String = "Menu20"
        Public Const str_CONF20_Estatus As String = "Estatus"
        Public Const str_CONF20_ForRep20 As String = "ForRep20"
        Public Const str_CONF20_Cvebloq20 As String = "Cvebloq20"
        Public Const str_CONF20_RutaXls20 As String = "RutaXls20"
        Public Const str_CONF20_XlsFormateado20 As String = "XlsFormateado20"
        Public Const str_CONF20_crystalReports As String = "crystalReports"
        Public Const str_CONF20_BDMaximoDetalleCaroneERP As String = "BDMaximoDetalleCaroneERP"
        Public Const str_CONF20_BDIdReportCaroneERP As String = "BDIdReportCaroneERP"
        ''' <summary>
        ''' Here too the value "Attach20" differs from the constant's name, so a search by column
        ''' name must use the value.
        ''' </summary>
        Public Const str_CONF20_AttachFormateado20 As String = "Attach20"
        Public Const str_CONF20_Procedure20 As String = "BDProcedure20"
        Public Const str_CONF20_BloqDet20 As String = "BDBloqDet20"
        Public Const str_CONF20_VistaDet20 As String = "BDVistaDet20"
        Public Const str_CONF20_ColNumDoc20 As String = "ColNumDoc20"
        Public Const str_CONF20_AllowZeros As String = "AllowZeros"
    End Class

    ''' <summary>
    ''' Mensajes de la configuración de los tableros.
    ''' </summary>
    Public Class CLS_CONFIG_MESSAGES
        Public Const str_MSG_INEXISTENT_RECORD As String = "El registro no existe."
        ''' <summary>
        ''' The text ends with ": " so the error detail can be appended directly after it.
        ''' </summary>
        Public Const str_MSG_CRITICAL_LOAD_FROM_DB As String = "Error al leer el registro de la base de datos: "
    End Class

    Partial Public Class CLS_EFCONF20
        ''' <summary>
        ''' The statement ends with "= " and expects an id to be appended; for example, id 5 gives
        ''' "SELECT * FROM CONF20 WHERE BDId20 = 5". Because it is a Const, the concatenation is
        ''' fixed at compile time.
        ''' </summary>
        Private Const mc_strSELECT_ROW As String = "SELECT * FROM CONF20 WHERE " & CLS_CONF20.str_CONF20_BDId20 & " = "
    End Class

    Partial Public Class CLS_CONF_NIVEL
        ' Columnas de la tabla confignivel.
        Public Const str_CONF_NIVEL_Columna As String = "Columna"
        ''' <summary>
        ''' The value keeps the underscore of the column, "Col_Descri", unlike the constant's name.
        ''' </summary>
        Public Const str_CONF_NIVEL_ColDescri As String = "Col_Descri"
        Public Const str_CONF_NIVEL_Tipo As String = "Tipo"
        Public Const str_CONF_NIVEL_Orden As String = "Orden"
        Public Const str_CONF_NIVEL_Ocultar As String = "Ocultar"
        Public Const str_CONF_NIVEL_ShowPercentage As String = "ShowPercentage"
    End Class

    Partial Public Class CLS_DashBoardOperationConfig
        ' Columnas de la tabla de operaciones de un tablero (<NomRep20>0).
        Public Const COL_Encabezado As String = "Encabezado"
        ''' <summary>
        ''' Each value names a column of the operation table described above, and the constant names
        ''' mirror them with a COL_ prefix.
        ''' </summary>
        Public Const COL_CNivelD As String = "CNivelD"
        Public Const COL_Departamento As String = "Departamento"
        ''' <summary>
        ''' Oper1 to Oper3 are three numbered columns of the same table, as are CampoCrystal1 to
        ''' CampoCrystal3 below.
        ''' </summary>
        Public Const COL_Oper1 As String = "Oper1"
        Public Const COL_Oper2 As String = "Oper2"
        Public Const COL_Oper3 As String = "Oper3"
        Public Const COL_Print_Row As String = "Print_Row"
        Public Const COL_C100 As String = "C100"
        Public Const COL_D100 As String = "D100"
        ''' <summary>
        ''' The value is "nVar" with a lowercase n, unlike the constant COL_NVar.
        ''' </summary>
        Public Const COL_NVar As String = "nVar"
        Public Const COL_Renglon As String = "Renglon"
        Public Const COL_Anexo As String = "Anexo"
        Public Const COL_CampoCrystal1 As String = "CampoCrystal1"
        Public Const COL_CampoCrystal2 As String = "CampoCrystal2"
        Public Const COL_CampoCrystal3 As String = "CampoCrystal3"
        Public Const COL_CuentaContable As String = "CuentaContable"
    End Class
End Namespace

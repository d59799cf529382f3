Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK

Namespace eBook.DataLayer


''' <summary>
''' CLS_EFCONF20: Fichero de mapeo objeto-relacional unico de la tabla BASE CONF20.
''' Facilita las operaciones comunes sobre la tabla.
''' </summary>

Partial Public Class CLS_EFCONF20

#Region "   PROPIEDADES MPF  "

#Region " Constantes MPF "

  Public Const BaseStoredProcedurePrefix As String = "usp_DASHBOARD_"

#End Region ' Constantes MPF

#Region " Contructores MPF "


    ''' <summary>
    ''' CLS_EFCONF20: Constructor vacio.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' CLS_EFCONF20: Constructor que carga el registro desde la base de datos.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub New(ByVal Id As Integer)
        MyBase.New()
        LoadPropertiesFromDB(Id)
    End Sub

#End Region ' Contructores MPF

#Region " Propiedades Apuntadoras a Campos MPF y Personalizadas "

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo BDId20 de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property Id() As Integer

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo BDDepto20 de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property Depto20() As Integer

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo BDNombre20 de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property Nombre20() As String = String.Empty

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo BDPrompt20 de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property Prompt20() As String

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo BDNomRep20 de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property NomRep20() As String = String.Empty

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo BDNumEmp20 de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property NumEmp20() As Integer

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo BDCveTin20 de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property CveTin20() As Integer

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo Menu20 de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property Menu20() As Integer

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo Estatus de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property Estatus() As String = String.Empty

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo ForRep20 de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property ForRep20() As String = String.Empty

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo Cvebloq20 de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property Cvebloq20() As Integer

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo RutaXls20 de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property RutaXls20() As String = String.Empty

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo XlsFormateado20 de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property XlsFormateado20() As String = String.Empty

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo crystalReports de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property crystalReports() As String

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo BDMaximoDetalleCaroneERP de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property maximoDetalleCaroneERP() As Boolean = False

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo BDIdReportCaroneERP de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property idReportCaroneERP() As Integer = 0

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo Attach20 de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property AttachFormateado20() As Boolean

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo BDProcedure20 de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property Procedure20() As String = String.Empty

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo BDBloqDet20 de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property BloqDet20() As Integer


    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo BDVistaDet20 de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property VistaDet20() As Integer

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo ColNumDoc20 de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property ColNumDoc20() As String = String.Empty

    ''' <summary>
    ''' Propiedad Public con la funcionalidad Get y Set para la escritura
    ''' y lectura del campo AllowZeros de la tabla CONF20.
    ''' </summary>
    ''' <remarks>Standard.</remarks>
    Public Property AllowZeros() As Boolean

#End Region ' Propiedades Apuntadoras a Campos MPF y Personalizadas

#End Region

#Region " Métodos MPF "

#Region " Métodos MPF Utilitarios "

    ''' <summary>
    ''' LoadPropertiesFromDB: Carga las propiedades del objeto utilizando la llave 
    ''' primaria de la tabla.
    ''' </summary>
    ''' <remarks>Carga las propiedades del objeto por medio de los parametros recibidos 
    ''' los cuales son los que se utilizan para la cargar el objeto.
    ''' </remarks>
    Private Sub LoadPropertiesFromDB(ByVal Id As Integer)
        Dim strQuery As String
        Dim dtCONF20 As DataTable
        Dim drCONF20 As DataRow
        Dim blnReadOneOK As Boolean
        Dim blnReadBDId20 As Boolean
        Dim blnReadBDDepto20 As Boolean
        Dim strError As String

        Try
            ' - Crea la cadena con la instrucción de selección (Select).
            strQuery = mc_strSELECT_ROW & CStr(Id)
            dtCONF20 = SQL.SQLDisconectedSchema.ExecuteDatatable(strQuery, CONFIG.SystemConnectionString)
            blnReadOneOK = dtCONF20 IsNot Nothing AndAlso _
                           dtCONF20.Rows.Count > 0

            If blnReadOneOK Then
                drCONF20 = dtCONF20.Rows(0)
                ' - Lee los valores del registro y los carga en las propiedades del objeto.
                blnReadBDId20 = Not IsDBNull(drCONF20(CLS_CONF20.str_CONF20_BDId20))
                If (blnReadBDId20) Then Me.Id = CInt(drCONF20(CLS_CONF20.str_CONF20_BDId20))

                blnReadBDDepto20 = Not IsDBNull(drCONF20(CLS_CONF20.str_CONF20_BDDepto20))
                If (blnReadBDDepto20) Then Me.Depto20 = CInt(drCONF20(CLS_CONF20.str_CONF20_BDDepto20))

                Me.Nombre20 = drCONF20(CLS_CONF20.str_CONF20_BDNombre20).ToString().Trim()
                Me.NomRep20 = drCONF20(CLS_CONF20.str_CONF20_BDNomRep20).ToString().Trim()

                If Not (IsDBNull(drCONF20(CLS_CONF20.str_CONF20_BDNumEmp20))) Then
                    Me.NumEmp20 = CInt(drCONF20(CLS_CONF20.str_CONF20_BDNumEmp20))
                End If

                If Not (IsDBNull(drCONF20(CLS_CONF20.str_CONF20_BDCveTin20))) Then
                    Me.CveTin20 = CInt(drCONF20(CLS_CONF20.str_CONF20_BDCveTin20))
                End If

                If Not (IsDBNull(drCONF20(CLS_CONF20.str_CONF20_Menu20))) Then
                    Me.Menu20 = CInt(drCONF20(CLS_CONF20.str_CONF20_Menu20))
                End If

                Me.Estatus = drCONF20(CLS_CONF20.str_CONF20_Estatus).ToString().Trim()
                Me.ForRep20 = drCONF20(CLS_CONF20.str_CONF20_ForRep20).ToString().Trim()

                If Not (IsDBNull(drCONF20(CLS_CONF20.str_CONF20_Cvebloq20))) Then
                    Me.Cvebloq20 = CInt(drCONF20(CLS_CONF20.str_CONF20_Cvebloq20))
                End If

                Me.RutaXls20 = drCONF20(CLS_CONF20.str_CONF20_RutaXls20).ToString().Trim()
            
            Me.XlsFormateado20 = drCONF20(CLS_CONF20.str_CONF20_XlsFormateado20).ToString().Trim()

                If Not (IsDBNull(drCONF20(CLS_CONF20.str_CONF20_AttachFormateado20))) Then
                    Me.AttachFormateado20 = CBool(drCONF20(CLS_CONF20.str_CONF20_AttachFormateado20))
                End If

                Me.Procedure20 = drCONF20(CLS_CONF20.str_CONF20_Procedure20).ToString().Trim()

                If Not (IsDBNull(drCONF20(CLS_CONF20.str_CONF20_BloqDet20))) Then
                    Me.BloqDet20 = CInt(drCONF20(CLS_CONF20.str_CONF20_BloqDet20))
                End If

                If Not (IsDBNull(drCONF20(CLS_CONF20.str_CONF20_VistaDet20))) Then
                    Me.VistaDet20 = CInt(drCONF20(CLS_CONF20.str_CONF20_VistaDet20))
                End If

                Me.ColNumDoc20 = drCONF20(CLS_CONF20.str_CONF20_ColNumDoc20).ToString().Trim()

                If Not (IsDBNull(drCONF20(CLS_CONF20.str_CONF20_AllowZeros))) Then
                    Me.AllowZeros = CBool(drCONF20(CLS_CONF20.str_CONF20_AllowZeros))
                End If

                Me.Prompt20 = drCONF20(CLS_CONF20.str_CONF20_Prompt20).ToString().Trim()
                Me.crystalReports = drCONF20(CLS_CONF20.str_CONF20_crystalReports).ToString().Trim()

                ' sacar el BDIdReportCaroneERP y el BDMaximoDetalleCaroneERP
                If Not (IsDBNull(drCONF20(CLS_CONF20.str_CONF20_BDIdReportCaroneERP))) Then Me.idReportCaroneERP = CInt(drCONF20(CLS_CONF20.str_CONF20_BDIdReportCaroneERP))
                If Not (IsDBNull(drCONF20(CLS_CONF20.str_CONF20_BDMaximoDetalleCaroneERP))) Then Me.maximoDetalleCaroneERP = CBool(drCONF20(CLS_CONF20.str_CONF20_BDMaximoDetalleCaroneERP))
            Else
                Throw New Exception(CLS_CONFIG_MESSAGES.str_MSG_INEXISTENT_RECORD)
            End If
        Catch objException As Exception
            strError = CLS_CONFIG_MESSAGES.str_MSG_CRITICAL_LOAD_FROM_DB & objException.Message
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Sub

#End Region ' Métodos MPF Utilitarios

#End Region ' Métodos MPF

#Region " Methods "

    Public Function GetOperationConfig() As List(Of CLS_DashBoardOperationConfig)
        Dim op As CLS_DashBoardOperationConfig

        Try
            Dim blnContinue As Boolean = (Not String.IsNullOrEmpty(NomRep20))
            If Not blnContinue Then Exit Function

            Dim strQuery As String = "Select * from " & NomRep20 & "0"
            Dim dt As DataTable = SQL.SQLDisconectedSchema.ExecuteDatatable(strQuery, CONFIG.SystemConnectionString)
            Dim hasRows As Boolean = (dt IsNot Nothing AndAlso dt.Rows.Count > 0)

            If Not hasRows Then Exit Function

            Dim collOperations As New List(Of CLS_DashBoardOperationConfig)

            For Each dr As DataRow In dt.Rows

                op = New CLS_DashBoardOperationConfig

                op.Anexo = dr(CLS_DashBoardOperationConfig.COL_Anexo).ToString().Trim()
                op.C100 = dr(CLS_DashBoardOperationConfig.COL_C100).ToString().Trim()
                op.CNivelD = dr(CLS_DashBoardOperationConfig.COL_CNivelD).ToString().Trim()
                op.D100 = dr(CLS_DashBoardOperationConfig.COL_D100).ToString().Trim()
                op.Departamento = dr(CLS_DashBoardOperationConfig.COL_Departamento).ToString().Trim()
                op.Encabezado = dr(CLS_DashBoardOperationConfig.COL_Encabezado).ToString().Trim()


                If Not IsDBNull(dr(CLS_CONF20.str_CONF20_BDId20)) Then op.Id = CInt(dr(CLS_CONF20.str_CONF20_BDId20))


                If Not IsDBNull(dr(CLS_DashBoardOperationConfig.COL_NVar)) Then op.nVar = CInt(dr(CLS_DashBoardOperationConfig.COL_NVar))

                If Not IsDBNull(dr(CLS_DashBoardOperationConfig.COL_Oper1)) Then op.Oper1 = CStr(dr(CLS_DashBoardOperationConfig.COL_Oper1))
                If Not IsDBNull(dr(CLS_DashBoardOperationConfig.COL_Oper2)) Then op.Oper2 = CStr(dr(CLS_DashBoardOperationConfig.COL_Oper2))
                If Not IsDBNull(dr(CLS_DashBoardOperationConfig.COL_Oper3)) Then op.Oper3 = CStr(dr(CLS_DashBoardOperationConfig.COL_Oper3))


                op.Print_Row = CBool(dr(CLS_DashBoardOperationConfig.COL_Print_Row))

                If Not IsDBNull(dr(CLS_DashBoardOperationConfig.COL_Renglon)) Then op.Renglon = CInt(dr(CLS_DashBoardOperationConfig.COL_Renglon))
                If dt.Columns.Contains(CLS_DashBoardOperationConfig.COL_CampoCrystal1) AndAlso Not IsDBNull(dr(CLS_DashBoardOperationConfig.COL_CampoCrystal1)) Then op.CampoCrystal1 = dr(CLS_DashBoardOperationConfig.COL_CampoCrystal1).ToString().Trim()
                If dt.Columns.Contains(CLS_DashBoardOperationConfig.COL_CampoCrystal2) AndAlso Not IsDBNull(dr(CLS_DashBoardOperationConfig.COL_CampoCrystal2)) Then op.CampoCrystal2 = dr(CLS_DashBoardOperationConfig.COL_CampoCrystal2).ToString().Trim()
                If dt.Columns.Contains(CLS_DashBoardOperationConfig.COL_CampoCrystal3) AndAlso Not IsDBNull(dr(CLS_DashBoardOperationConfig.COL_CampoCrystal3)) Then op.CampoCrystal3 = dr(CLS_DashBoardOperationConfig.COL_CampoCrystal3).ToString().Trim()
                If dt.Columns.Contains(CLS_DashBoardOperationConfig.COL_CuentaContable) AndAlso Not IsDBNull(dr(CLS_DashBoardOperationConfig.COL_CuentaContable)) Then op.CuentaContable = dr(CLS_DashBoardOperationConfig.COL_CuentaContable).ToString().Trim()
                collOperations.Add(op)
                op = Nothing
            Next

            Return collOperations

        Catch ex As Exception
            Dim errString As String = "Load Config Error: " & ex.Message & ": " & NomRep20
            Console.WriteLine(errString)
            Throw New Exception(errString)
        End Try

    End Function

#Region " Summarizing Procedure  "

    ''' <summary>
    ''' Genera y Retorna el datatable que contiene los datos resultantes del reporte traducidos 
    ''' a través de las sumas del stored procedure asociado.
    ''' </summary>
    ''' <param name="Levels"></param>
    ''' <returns></returns>
    Public Function LoadSummatoriesFromStoredProcedure(Levels As List(Of CLS_CONF_NIVEL)) As DataTable

        Dim dtResult As DataTable = Nothing
        Dim sqlCommand As New Text.StringBuilder


        Try

            ' 0.- Verificar si existe el Procedimiento de sumas.
            sqlCommand.AppendFormat("Select dbo.GetBaseSummarizingStoredProcedure({0})", Cvebloq20)
            Dim spName As String = SQL.SQLDisconectedSchema.ExecuteScalar(sqlCommand.ToString(), CONFIG.SystemConnectionString).ToString().Trim()

            ' 1.- Verificar si Existe y Ejecutar.
            If Not String.IsNullOrEmpty(spName) Then
                Dim exists As Boolean = SQL.SQLDisconectedSchema.TableExists(spName & "" & gUsuario.Iniciales, CONFIG.SystemConnectionString)
                If exists Then
                    CreateBaseStoredProcedure(Levels, spName & "" & gUsuario.Iniciales, NomRep20,
                                              BaseStoredProcedurePrefix & CStr(Id) & "" & gUsuario.Iniciales)
                    ' Ejecutar.
                    dtResult = SQL.SQLDisconectedSchema.GetTableFromStoredProcedure(BaseStoredProcedurePrefix & CStr(Id) & "" & gUsuario.Iniciales, CONFIG.SystemConnectionString)
                Else
                    ' 2.- Llamar al SP tal cual esta definido --> Mapeo estático.
                    dtResult = SQL.SQLDisconectedSchema.GetTableFromStoredProcedure(Me.Procedure20, CONFIG.SystemConnectionString)
                End If
            Else
                Throw New Exception("No existe el procedimiento creador del reporte del Tablero especificado.")
            End If

        Catch ex As Exception
            Dim exceptionMessage As String = "LoadSummatoriesFromStoredProcedure: Fehler: " & ex.Message
            Console.WriteLine(exceptionMessage)
            Throw New Exception(exceptionMessage)
        End Try
        Return dtResult
    End Function

    ''' <summary>
    ''' Crea y/o Modifica el stored procedure encargado de calcular las sumas del 
    ''' Reporte especificado a partir de la tabla de niveles.
    ''' </summary>
    ''' <param name="dtNiveles"></param>
    ''' <param name="WSTable">Tabla de trabajo donde están los datos del cálculo.</param>
    ''' <param name="ConfigTable"></param>
    ''' <param name="SPName">Nombre del procedimiento generado.</param>
    Public Function CreateBaseStoredProcedure(ByVal dtNiveles As DataTable,
                                           ByVal WSTable As String,
                                           ByVal ConfigTable As String,
                                           ByVal SPName As String) As Integer

        Dim Fields As New Text.StringBuilder
        Dim Sums As New Text.StringBuilder
        Dim SegNulo As New Text.StringBuilder
        Dim Insert As New Text.StringBuilder

        Dim NombreSP As New Text.StringBuilder
        Dim Coln As New Text.StringBuilder

        Dim ClearFilter As New Text.StringBuilder
        Dim x As Integer


        Dim Colss As String
        Dim Colss2 As String
        Dim FullSPct As New Text.StringBuilder
        Dim strInstrucciones2 As New Text.StringBuilder
        Dim sqlcmd As New Text.StringBuilder


        Try

            If Not dtNiveles Is Nothing Then

                Dim Rows As DataRow() = dtNiveles.Select("Columna Like '%C%'", "Orden", DataViewRowState.CurrentRows)
                If Rows.Length > 0 Then
                    For Each row As DataRow In Rows
                        Fields.Append(IIf(Fields.ToString.Trim = String.Empty, "[" & row("Columna").ToString.Trim & "] Nvarchar(max)", "," & "[" & row("Columna").ToString.Trim & "] Nvarchar(max)"))
                        Sums.Append(IIf(Sums.ToString.Trim = String.Empty, "[" & row("Columna").ToString.Trim & "] MONEY", "," & "[" & row("Columna").ToString.Trim & "] MONEY"))
                        SegNulo.Append(IIf(SegNulo.ToString.Trim = String.Empty, "[" & row("Columna").ToString.Trim & "]", "," & "[" & row("Columna").ToString.Trim & "]"))
                    Next
                Else
                    MessageBox.Show("Debe de haber mínimo 1 Campo Cantidad")
                    Exit Function
                End If

                Rows = dtNiveles.Select("Columna not Like '%C%'", "Orden", DataViewRowState.CurrentRows)
                If Rows.Length > 0 Then
                    ClearFilter.Append("," & "[" & Rows(0)("Columna").ToString.Trim & " not like ''")
                    Coln.Append("," & "[" & Rows(0)("Columna").ToString.Trim & "")
                End If

                Rows = dtNiveles.Select("Oper1 <> ''", "Orden", DataViewRowState.CurrentRows)
                If Rows.Length > 0 Then
                    Colss = "" & Sums.ToString & "" & SegNulo.ToString & "" & WSTable & ""
                    Colss2 = "" & Sums.ToString & "" & SegNulo.ToString & "" & WSTable & ""
                    For x = 0 To Rows.Length - 1
                        Insert.Append(IIf(x = 0, "[" & Rows(x)("Columna").ToString.Trim & "] as [" & x + 1, "," & "[" & Rows(x)("Columna").ToString.Trim & "] as [" & x + 1))

                        If ClearFilter.ToString.Trim <> "" Then
                            FullSPct.AppendLine("DECLARE @tempCT" & x + 1)
                            FullSPct.AppendLine("")
                            FullSPct.AppendLine("")
                            FullSPct.AppendLine(Colss & Insert.ToString)
                            FullSPct.AppendLine("")
                            FullSPct.AppendLine(Colss & Insert.ToString & Coln.ToString)
                            FullSPct.AppendLine("")
                            FullSPct.AppendLine()

                            strInstrucciones2.AppendLine("DECLARE @tempCT" & x + 1)
                            strInstrucciones2.AppendLine("")
                            strInstrucciones2.AppendLine("")
                            strInstrucciones2.AppendLine(Colss2 & Insert.ToString)
                            strInstrucciones2.AppendLine("")
                            strInstrucciones2.AppendLine(Colss2 & Insert.ToString & ClearFilter.ToString)
                            strInstrucciones2.AppendLine("")
                            strInstrucciones2.AppendLine()
                        Else
                            FullSPct.AppendLine("DECLARE @tempCT" & x + 1)
                            FullSPct.AppendLine(Colss & Insert.ToString)
                            FullSPct.AppendLine()

                            strInstrucciones2.AppendLine("DECLARE @tempCT" & x + 1)
                            strInstrucciones2.AppendLine(Colss2 & Insert.ToString)
                            strInstrucciones2.AppendLine()
                        End If
                    Next
                Else
                    MessageBox.Show("Debe de haber mínimo 1 Campo con Cuenta de Origen asignada!", "SUMAS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                End If

                sqlcmd.AppendLine("SELECT COUNT(*) from [dbo].sysobjects WHERE NAME = '" & SPName & "'")
                sqlcmd.AppendLine("AND type = 'P'")

                Dim consist As Integer = CType(SQL.SQLDisconectedSchema.ExecuteScalar(sqlcmd.ToString, CONFIG.SystemConnectionString), Integer)
                Dim creating As String
                If consist > 0 Then
                    creating = "alter proc dbo." & SPName & ""
                Else
                    creating = "create proc dbo." & SPName & ""
                End If

                ' Construye el encabezado y el cuerpo del stored.
                NombreSP.AppendLine("")
                NombreSP.AppendLine("" & CStr(Now))
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine(creating)
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("(")
                NombreSP.AppendLine("")
                NombreSP.AppendLine(")")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("(")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine(Fields.ToString)
                NombreSP.AppendLine(")")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("" & ConfigTable & "")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine(strInstrucciones2.ToString)
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine(FullSPct.ToString)
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")
                NombreSP.AppendLine("")
                NombreSP.AppendLine()
                NombreSP.AppendLine("")

                'Ejecuta
                Dim val As Integer = SQL.SQLDisconectedSchema.ExecuteNonQuery(NombreSP.ToString, CONFIG.CONN_STRING_BOOK)
                Return val
            Else
                MessageBox.Show("Config20 es vacio", "SUMAS", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.TargetSite.Name & vbNewLine & vbNewLine & ex.Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function


    ''' <summary>
    ''' Crear y/o Modifica el stored procedure encargado de calcular las sumas del 
    ''' Reporte especificado.    
    ''' </summary>
    ''' <param name="Levels"></param>
    ''' <param name="WSTable">Tabla de trabajo donde están los datos del cálculo.</param>
    ''' <param name="ConfigTable"></param>
    ''' <param name="SPName">Nombre del procedimiento generado.</param>
    ''' <returns></returns>
    Public Function CreateBaseStoredProcedure(ByVal Levels As List(Of CLS_CONF_NIVEL),
                                           ByVal WSTable As String,
                                           ByVal ConfigTable As String,
                                           ByVal SPName As String) As Integer

        Dim RetValue As Integer
        Dim DtNiveles As DataTable

        Try
            If Not Levels Is Nothing Then

                DtNiveles = New DataTable("BDConfig20New")
                ' Levels
                DtNiveles.Columns.Add(CLS_CONF_NIVEL.str_CONF_NIVEL_Columna, GetType(String))
                DtNiveles.Columns.Add(CLS_CONF_NIVEL.str_CONF_NIVEL_ColDescri, GetType(String))
                DtNiveles.Columns.Add(CLS_CONF_NIVEL.str_CONF_NIVEL_Tipo, GetType(String))
                DtNiveles.Columns.Add(CLS_CONF_NIVEL.str_CONF_NIVEL_Orden, GetType(Integer))
                DtNiveles.Columns.Add(CLS_CONF_NIVEL.str_CONF_NIVEL_Ocultar, GetType(Boolean))
                DtNiveles.Columns.Add(CLS_CONF_NIVEL.str_CONF_NIVEL_ShowPercentage, GetType(Boolean))

                Dim objNivel As CLS_CONF_NIVEL = Nothing
                Dim drNew As DataRow = Nothing
                For Each _lvl As CLS_CONF_NIVEL In Levels
                    If _lvl IsNot Nothing Then
                        drNew = DtNiveles.NewRow()
                        objNivel = _lvl
                        drNew(CLS_CONF_NIVEL.str_CONF_NIVEL_Columna) = objNivel.Columna
                        drNew(CLS_CONF_NIVEL.str_CONF_NIVEL_ColDescri) = objNivel.Col_Descri
                        drNew(CLS_CONF_NIVEL.str_CONF_NIVEL_Tipo) = objNivel.Tipo
                        drNew(CLS_CONF_NIVEL.str_CONF_NIVEL_Orden) = objNivel.Orden
                        drNew(CLS_CONF_NIVEL.str_CONF_NIVEL_Ocultar) = objNivel.Ocultar
                        drNew(CLS_CONF_NIVEL.str_CONF_NIVEL_ShowPercentage) = objNivel.ShowPercentage
                        DtNiveles.Rows.Add(drNew)
                    End If
                Next
                RetValue = Me.CreateBaseStoredProcedure(DtNiveles, WSTable, ConfigTable, SPName)
            Else
                MessageBox.Show("Config20 es vacio", "SUMAS", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.TargetSite.Name & vbNewLine & vbNewLine & ex.Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return RetValue
    End Function

#End Region ' Summarizing Procedure 

#End Region ' Methods


#Region " Methods "


    Public Shared Function FindBy(ByVal Tablero As CLS_EFCONF20) As List(Of CLS_EFCONF20)

        Dim strQuery As String = String.Empty
        Dim sb As New Text.StringBuilder
        Dim Temp1 As New Text.StringBuilder
        Dim dr As DataRow
        Dim dtResult As DataTable

        Try
            If Tablero IsNot Nothing Then
                Dim CONF20 As CLS_EFCONF20 = New CLS_EFCONF20
                Dim TableroComp As CLS_EFCONF20 = Tablero
                Dim DetFromCont As Boolean
                Dim QDF As Boolean


                'Revisa si tiene bloqueo por Detalle
                If (TableroComp.BloqDet20 <> CONF20.BloqDet20) Then
                    DetFromCont = True
                End If
                '----Bloqueo por Detalle
                If DetFromCont Then
                    If sb.ToString.Trim = String.Empty Then
                        sb.Append("  WHERE " & " BDBloqDet20 = " & TableroComp.BloqDet20)
                    Else
                        sb.Append(" AND " & " BDBloqDet20 = " & TableroComp.BloqDet20)
                    End If
                End If
                '----Fin Bloqueo por Detalle

                'Revisa si viene ColNumDoc20
                If TableroComp.ColNumDoc20.Trim.ToUpper <> CONF20.ColNumDoc20.Trim.ToUpper Then
                    QDF = True
                End If
                '----Columna ColNumDoc20
                If QDF Then
                    If sb.ToString.Trim = String.Empty Then
                        sb.Append("  WHERE " & " ColNumDoc20 like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(TableroComp.ColNumDoc20) & "'")
                    Else
                        sb.Append(" AND " & " ColNumDoc20 like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(TableroComp.ColNumDoc20) & "'")
                    End If
                End If
                '----Fin Columna ColNumDoc20


                'Revisa si viene CveBloq20
                If (TableroComp.Cvebloq20 <> CONF20.Cvebloq20) Then
                    If sb.ToString.Trim = String.Empty Then
                        sb.Append("  WHERE " & " Cvebloq20 = " & TableroComp.Cvebloq20)
                    Else
                        sb.Append(" AND " & " Cvebloq20 = " & TableroComp.Cvebloq20)
                    End If
                End If
                '----Fin CveBloq20

                'Revisa si viene Clave Tin20
                If TableroComp.CveTin20 <> CONF20.CveTin20 Then
                    If sb.ToString.Trim = String.Empty Then
                        sb.Append("  WHERE " & " BDCveTin20 = " & TableroComp.CveTin20)
                    Else
                        sb.Append(" AND " & " BDCveTin20 = " & TableroComp.CveTin20)
                    End If
                End If
                '----Fin Clave Tin20

                'Revisa si viene el depto20
                If TableroComp.Depto20 <> CONF20.Depto20 Then
                    If sb.ToString.Trim = String.Empty Then
                        sb.Append("  WHERE " & " BDDepto20 = " & TableroComp.Depto20)
                    Else
                        sb.Append(" AND " & " BDDepto20 = " & TableroComp.Depto20)
                    End If
                End If
                '----Fin Depto20

            'Revisa si viene el estatus
            If TableroComp.Estatus.Trim.ToUpper <> CONF20.Estatus.Trim.ToUpper Then
                If sb.ToString.Trim = String.Empty Then
                    sb.Append("  WHERE " & " Estatus like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(TableroComp.Estatus) & "'")
                Else
                    sb.Append(" AND " & " Estatus like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(TableroComp.Estatus) & "'")
                End If
            End If
            '----Fin Estatus

            'Revisa si viene ForRep20
            If TableroComp.ForRep20.Trim.ToUpper <> CONF20.ForRep20.Trim.ToUpper Then
                    If sb.ToString.Trim = String.Empty Then
                        sb.Append("  WHERE " & " ForRep20 like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(TableroComp.ForRep20) & "'")
                    Else
                        sb.Append(" AND " & " ForRep20 like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(TableroComp.ForRep20) & "'")
                    End If
                End If
                '----Fin ForRep20

                'Revisa si viene Id
                If TableroComp.Id <> CONF20.Id Then
                    If sb.ToString.Trim = String.Empty Then
                        sb.Append("  WHERE " & " BDId20 = " & TableroComp.Id)
                    Else
                        sb.Append(" AND " & " BDId20 = " & TableroComp.Id)
                    End If
                End If
                '----Fin Id

                'Revisa si viene Menu20
                If TableroComp.Menu20 <> CONF20.Menu20 Then
                    If sb.ToString.Trim = String.Empty Then
                        sb.Append("  WHERE " & " Menu20 = " & TableroComp.Menu20)
                    Else
                        sb.Append(" AND " & " Menu20 = " & TableroComp.Menu20)
                    End If
                End If
                '----Fin Menu20

                'Revisa si viene Nombre20
            If TableroComp.Nombre20.Trim.ToUpper <> CONF20.Nombre20.Trim.ToUpper Then
                    If sb.ToString.Trim = String.Empty Then
                        sb.Append("  WHERE " & " BDNombre20 like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(TableroComp.Nombre20) & "'")
                    Else
                        sb.Append(" AND " & " BDNombre20 like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(TableroComp.Nombre20) & "'")
                    End If
                End If
                '----Fin Nombre20

                'Revisa si viene NomRep20
            If TableroComp.NomRep20.Trim.ToUpper <> CONF20.NomRep20.Trim.ToUpper Then
                    If sb.ToString.Trim = String.Empty Then
                        sb.Append("  WHERE " & " BDNomRep20 like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(TableroComp.NomRep20) & "'")
                    Else
                        sb.Append(" AND " & " BDNomRep20 like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(TableroComp.NomRep20) & "'")
                    End If
                End If
                '----Fin NomRep20

                'Revisa si viene NumEmp20
                If TableroComp.NumEmp20 <> CONF20.NumEmp20 Then
                    If sb.ToString.Trim = String.Empty Then
                        sb.Append("  WHERE " & " BDNumEmp20 = " & TableroComp.NumEmp20)
                    Else
                        sb.Append(" AND " & " BDNumEmp20 = " & TableroComp.NumEmp20)
                    End If
                End If
                '----Fin NumEmp20

                'Revisa si viene Procedure20
            If TableroComp.Procedure20.Trim.ToUpper <> CONF20.Procedure20.Trim.ToUpper Then
                    If sb.ToString.Trim = String.Empty Then
                        sb.Append("  WHERE " & " BDProcedure20 like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(TableroComp.Procedure20) & "'")
                    Else
                        sb.Append(" AND " & " BDProcedure20 like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(TableroComp.Procedure20) & "'")
                    End If
                End If
                '----Fin Procedure20

                'Revisa si viene RutaXls20
            If TableroComp.RutaXls20.Trim.ToUpper <> CONF20.RutaXls20.Trim.ToUpper Then
                    If sb.ToString.Trim = String.Empty Then
                        sb.Append("  WHERE " & " RutaXls20 like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(TableroComp.RutaXls20) & "'")
                    Else
                        sb.Append(" AND " & " RutaXls20 like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(TableroComp.RutaXls20) & "'")
                    End If
                End If
                '----Fin RutaXls20

                'Revisa si viene VistaDet20
                If TableroComp.VistaDet20 <> CONF20.VistaDet20 Then
                    If sb.ToString.Trim = String.Empty Then
                        sb.Append("  WHERE " & " BDVistaDet20 = " & TableroComp.VistaDet20)
                    Else
                        sb.Append(" AND " & " BDVistaDet20 = " & TableroComp.VistaDet20)
                    End If
                End If
                '----Fin VistaDet20

                'Revisa si viene XlsFormateado20
            If TableroComp.XlsFormateado20.Trim.ToUpper <> CONF20.XlsFormateado20.Trim.ToUpper Then
                    If sb.ToString.Trim = String.Empty Then
                        sb.Append("  WHERE " & " XlsFormateado20 like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(TableroComp.XlsFormateado20) & "'")
                    Else
                        sb.Append(" AND " & " XlsFormateado20 like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(TableroComp.XlsFormateado20) & "'")
                    End If
                End If
                '----Fin XlsFormateado20

                If sb.ToString.Trim <> String.Empty Then Temp1.Append(sb.ToString)
                strQuery = " Select * from CONF20 " & Temp1.ToString()
                dtResult = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(strQuery, CONFIG.SystemConnectionString)

                If dtResult IsNot Nothing AndAlso dtResult.Rows.Count > 0 Then
                    Dim lstDashBoards As List(Of CLS_EFCONF20) = New List(Of CLS_EFCONF20)

                    For Each dr In dtResult.Rows
                        If (Not IsDBNull(dr(CLS_CONF20.str_CONF20_BDId20))) Then
                            lstDashBoards.Add(New CLS_EFCONF20(CInt(dr(CLS_CONF20.str_CONF20_BDId20))))
                        End If
                    Next
                    Return lstDashBoards
                End If
            Else
                Throw New Exception("El objeto de búsqueda no debe ser nulo")
            End If
        Catch ex As Exception
            Console.WriteLine("" & ex.Message)
            Throw ex
        End Try

        Return Nothing
    End Function

#End Region ' Methods statics

End Class

End Namespace

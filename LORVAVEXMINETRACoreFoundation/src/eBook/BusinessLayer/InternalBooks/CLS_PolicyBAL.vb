' Business layer for the policy book: two data-access objects share one connection string, and
' this class validates, saves, soft-deletes and looks up policy configurations and their field
' lists. Save first calls ConfigurationIsValid, which uses the four field lookups to require a
' group, charge, credit and capture-id field. It then writes the header and replaces its fields
' under the header Id. GetNextFolio_Serie_AnioMesProceso builds a year-month series, asks
' CLS_MatriculaBAL for its next folio and joins both into one number. GetTemplateFieldStruct
' returns a fixed header template of seven fields.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Implements IInternalBook through the four read-only properties near the end, which return
    ''' fixed values.
    ''' </summary>
    Public Class CLS_PolicyBAL : Inherits CLS_InternalBook : Implements IInternalBook


        ''' <summary>
        ''' Header data access, used for reads, insert, update and the soft delete.
        ''' </summary>
        Private m_DAL As CLS_PolicyDAL
        ''' <summary>
        ''' Field data access, used to read, clear and insert the field rows of a configuration.
        ''' </summary>
        Private m_PolicyFieldsDAL As CLS_PolicyFieldConfigDAL


        ''' <summary>
        ''' Both data-access objects exist from construction, so ConnectionString can be assigned
        ''' right after New without null checks.
        ''' </summary>
        Public Sub New()
            m_DAL = New CLS_PolicyDAL
            m_PolicyFieldsDAL = New CLS_PolicyFieldConfigDAL
        End Sub


        ''' <summary>
        ''' Returned by FixedHeaderTable; as a Const it is the same for every instance.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

        ''' <summary>
        ''' The setter writes the value to both data-access objects so they use the same database.
        ''' The getter reads it back from the header object only.
        ''' </summary>
        Public Property ConnectionString As String
            Set(value As String)
                m_DAL.ConnectionString = value
                m_PolicyFieldsDAL.ConnectionString = value
            End Set
            Get
                Return m_DAL.ConnectionString
            End Get
        End Property

        ''' <summary>
        ''' Gets all document's configuration
        ''' </summary>
        ''' <returns>Collection containing all Pólicy's Configurations</returns>
        Public Function GetAllConfigurations() As List(Of CLS_PolicyConfigInfo)
            Return m_DAL.GetAllConfigurations
        End Function
        ''' <summary>
        ''' Gets the Pólicy's information
        ''' </summary>
        ''' <param name="ConfigId">Pólicy's configuration Id.</param>
        ''' <returns>CLS_PolicyConfigInfo</returns>
        Public Function GetPolicyInfo(ByVal ConfigId As Integer) As CLS_PolicyConfigInfo
            Return m_DAL.GetPolicyInfo(ConfigId)
        End Function
        ''' <summary>
        ''' Gets the Pólicy's information
        ''' </summary>
        ''' <param name="Code">Pólicy's Code.</param>
        ''' <returns>CLS_PolicyConfigInfo</returns>
        Public Function GetPolicyInfo(ByVal Code As String) As CLS_PolicyConfigInfo
            Return m_DAL.GetPolicyInfo(Code)
        End Function

        ''' <summary>
        ''' Gets the PolicyFieldConfiguration item collection
        ''' </summary>
        ''' <param name="ConfigurationId">Polcy's Document Id.</param>
        ''' <returns>Collection containing all Pólicy's information</returns>
        Public Function GetFieldsConfiguration(ByVal ConfigurationId As String) As List(Of CLS_PolicyFieldConfigInfo)
            Return m_PolicyFieldsDAL.GetFieldsConfiguration(ConfigurationId)
        End Function

        ''' <summary>
        ''' Validates if the Pólicy's Configuration is valid.
        ''' </summary>
        ''' <param name="PolicyConfig">Pólicy's configuration Info to be validated.</param>
        ''' <param name="PolicyFieldConfig">Pólicy's field configuration Info to be validated.</param>
        Public Function ConfigurationIsValid(ByVal PolicyConfig As CLS_PolicyConfigInfo, ByVal PolicyFieldConfig As List(Of CLS_PolicyFieldConfigInfo)) As Boolean
            ' The checks run in order and the first failure throws, so the function either returns
            ' True or raises an exception carrying a Spanish message; it never returns False.
            If PolicyConfig Is Nothing Then Throw New Exception("El tipo de documento no ha sido definido.")
            '- debe contener un código único
            If String.IsNullOrEmpty(PolicyConfig.Code) Then Throw New Exception("El código se encuentra vacío.")
            '- No debe llegar vacío.
            If (PolicyFieldConfig Is Nothing OrElse PolicyFieldConfig.Count <= 0) Then Throw New Exception("El tipo de documento debe contener al menos una unidad de captura.")

            ' Each lookup returns the first field in the list with its flag set. A list with no
            ' field flagged that way yields Nothing, which is turned into the error that follows.
            Dim vw_Group As CLS_PolicyFieldConfigInfo = Me.GetGroupField(PolicyFieldConfig)
            If vw_Group Is Nothing Then Throw New Exception("No se encontró el campo de Descripción.")

            Dim vw_Charge As CLS_PolicyFieldConfigInfo = Me.GetChargeField(PolicyFieldConfig)
            If vw_Charge Is Nothing Then Throw New Exception("No se encontró el campo de Cargo.")

            Dim vw_Credit As CLS_PolicyFieldConfigInfo = Me.GetCreditField(PolicyFieldConfig)
            If vw_Credit Is Nothing Then Throw New Exception("No se encontró el campo de Abono.")

            Dim vw_IdCaptura As CLS_PolicyFieldConfigInfo = Me.GetIdCapturaField(PolicyFieldConfig)
            If vw_IdCaptura Is Nothing Then Throw New Exception("No se encontró el campo de Número de Captura.")

            Return True
        End Function


        ''' <summary>
        ''' Scans the list in order and returns the first item whose IsGroup is True. It returns
        ''' Nothing for a Nothing list or when no item matches.
        ''' </summary>
        Public Function GetGroupField(ByVal PolicyFieldConfig As List(Of CLS_PolicyFieldConfigInfo)) As CLS_PolicyFieldConfigInfo
            Dim FieldMatch As CLS_PolicyFieldConfigInfo = Nothing
            Try
                ' Exit Function leaves before FieldMatch is set, so the result is Nothing.
                If (PolicyFieldConfig Is Nothing) Then Exit Function
                For Each item As CLS_PolicyFieldConfigInfo In PolicyFieldConfig
                    If item.IsGroup Then
                        FieldMatch = item
                        Exit For
                    End If
                Next
            Catch ex As Exception
                Dim vl_ErrMsg As String = String.Format("No se pudo obtener el campo Group. {0}.", ex.Message)
                Console.WriteLine(vl_ErrMsg)
                Throw New Exception(vl_ErrMsg)
            End Try
            Return FieldMatch
        End Function

        ''' <summary>
        ''' Same first-match scan as GetGroupField, keyed on IsCharge; Nothing when the list is
        ''' Nothing or has no charge field.
        ''' </summary>
        Public Function GetChargeField(ByVal PolicyFieldConfig As List(Of CLS_PolicyFieldConfigInfo)) As CLS_PolicyFieldConfigInfo
            Dim FieldMatch As CLS_PolicyFieldConfigInfo = Nothing
            Try
                If (PolicyFieldConfig Is Nothing) Then Exit Function
                For Each item As CLS_PolicyFieldConfigInfo In PolicyFieldConfig
                    If item.IsCharge Then
                        FieldMatch = item
                        Exit For
                    End If
                Next
            Catch ex As Exception
                Dim vl_ErrMsg As String = String.Format("No se pudo obtener el campo Cargo. {0}.", ex.Message)
                Console.WriteLine(vl_ErrMsg)
                Throw New Exception(vl_ErrMsg)
            End Try
            Return FieldMatch
        End Function

        ''' <summary>
        ''' Same first-match scan, keyed on IsCredit; Nothing when the list is Nothing or has no
        ''' credit field.
        ''' </summary>
        Public Function GetCreditField(ByVal PolicyFieldConfig As List(Of CLS_PolicyFieldConfigInfo)) As CLS_PolicyFieldConfigInfo
            Dim FieldMatch As CLS_PolicyFieldConfigInfo = Nothing
            Try
                If (PolicyFieldConfig Is Nothing) Then Exit Function
                For Each item As CLS_PolicyFieldConfigInfo In PolicyFieldConfig
                    If item.IsCredit Then
                        FieldMatch = item
                        Exit For
                    End If
                Next
            Catch ex As Exception
                Dim vl_ErrMsg As String = String.Format("No se pudo obtener el campo Abono. {0}.", ex.Message)
                Console.WriteLine(vl_ErrMsg)
                Throw New Exception(vl_ErrMsg)
            End Try
            Return FieldMatch
        End Function

        ''' <summary>
        ''' Same first-match scan, keyed on IsIdCaptura; Nothing when the list is Nothing or has no
        ''' capture-id field.
        ''' </summary>
        Public Function GetIdCapturaField(ByVal PolicyFieldConfig As List(Of CLS_PolicyFieldConfigInfo)) As CLS_PolicyFieldConfigInfo
            Dim FieldMatch As CLS_PolicyFieldConfigInfo = Nothing
            Try
                If (PolicyFieldConfig Is Nothing) Then Exit Function
                For Each item As CLS_PolicyFieldConfigInfo In PolicyFieldConfig
                    If item.IsIdCaptura Then
                        FieldMatch = item
                        Exit For
                    End If
                Next
            Catch ex As Exception
                Dim vl_ErrMsg As String = String.Format("No se pudo obtener el campo Número de Captura. {0}.", ex.Message)
                Console.WriteLine(vl_ErrMsg)
                Throw New Exception(vl_ErrMsg)
            End Try
            Return FieldMatch
        End Function

        ''' <summary>
        ''' Gets a simple table with Code and Description
        ''' </summary>
        Function GetSimpleHelpTable() As DataTable
            Return m_DAL.GetSimpleHelpTable
        End Function

        ''' <summary>
        ''' Returns a Long made of a four-digit year-month prefix followed by the folio, padded to
        ''' at least five digits. The folio comes from a matricula record keyed either by that
        ''' prefix or by a longer dotted series.
        ''' </summary>
        Public Function GetNextFolio_Serie_AnioMesProceso(ByVal AnioProceso As Integer, ByVal MesProceso As Integer, ByVal m_IdCapturaContable As Integer) As Long
            Dim SerieAndFolio As Long = 0
            Try
                ' The Integer year is converted implicitly to text, and characters 3 and 4 are
                ' taken, so 2024 gives "24".
                Dim AnioProcesoStr As String = Mid(AnioProceso, 3, 2)
                ' A month below 10 yields one character here and is zero-padded below, so 3
                ' becomes "03" and 11 stays "11".
                Dim MesProcesoStr As String = Mid(MesProceso, 1, 2)
                If (Len(MesProcesoStr) = 1) Then
                    MesProcesoStr = "0" & MesProceso.ToString().Trim()
                End If
                Dim vl_PreSerie As String = AnioProcesoStr.ToString().Trim() & MesProcesoStr.ToString().Trim()
                Dim vl_Serie As String = String.Format("12.{0}.{1}.{2}", m_IdCapturaContable, AnioProcesoStr, MesProcesoStr)
                Dim vl_FolioAsig As Integer = 0
                Dim vl_MatriculaBAL As New CLS_MatriculaBAL
                ' A matricula keyed by the short prefix, such as "2403", takes priority. Only when
                ' none exists is the dotted series looked up.
                Dim vl_Matricula As CLS_MatriculaInfo = vl_MatriculaBAL.GetMatriculas(vl_PreSerie)
                If (vl_Matricula Is Nothing) Then
                    vl_Matricula = vl_MatriculaBAL.GetMatriculas(vl_Serie)
                    ' When neither key exists, a record for the dotted series is created with
                    ' NextFol 1 before its folio is read.
                    If (vl_Matricula Is Nothing) Then
                        vl_Matricula = New CLS_MatriculaInfo
                        vl_Matricula.Serie = vl_Serie
                        vl_Matricula.Descripcion = "Clase " & Mid(vl_Serie, 1, 1) & " " & Mid(vl_Serie, 2, 10)
                        vl_Matricula.NextFol = 1
                        vl_MatriculaBAL.Insert(vl_Matricula)
                    End If
                    ' The folio is read before UpdateFol is called on the same key, so the value
                    ' returned here is the one read before the update.
                    vl_FolioAsig = vl_MatriculaBAL.GetFolio(vl_Serie)
                    vl_MatriculaBAL.UpdateFol(vl_Serie)
                Else
                    vl_FolioAsig = vl_MatriculaBAL.GetFolio(vl_PreSerie)
                    vl_MatriculaBAL.UpdateFol(vl_PreSerie)
                End If
                ' Both branches build the result from vl_PreSerie, even when the folio came from
                ' the dotted series.
                Dim vl_folio = vl_FolioAsig.ToString.Trim
                ' PadLeft never truncates: from folio 100000 the string grows to ten digits, e.g.
                ' "2403100000", which is past Integer.MaxValue and so is read as a Long.
                Dim vl_Serie_Folio_Str As String = (vl_PreSerie + vl_folio.PadLeft(5, "0"c))
                SerieAndFolio = CLng(vl_Serie_Folio_Str)

                Return SerieAndFolio
            Catch ex As Exception
                ' Any error, including a failed CLng conversion, is logged and rethrown as a plain
                ' Exception with a Spanish prefix.
                Dim vl_ErrMsg As String = String.Format("No se pudo obtener la Serie. {0}.", ex.Message)
                Console.WriteLine(vl_ErrMsg)
                Throw New Exception(vl_ErrMsg)
            End Try
        End Function


        ''' <summary>
        ''' Adds the Pólicy's Configuration
        ''' </summary>
        ''' <param name="PolicyConfigInfo">Pólicy's configuration Info to be added</param>
        ''' <returns> Added Configuration ' Id</returns>
        Public Function Save(ByVal PolicyConfigInfo As CLS_PolicyConfigInfo, ByVal Fields As List(Of CLS_PolicyFieldConfigInfo)) As Integer
            ' Validation throws on failure, so the save steps below run only for a configuration
            ' with a code and all four required field kinds.
            Try
                '- Validates the Pólicy type
                If ConfigurationIsValid(PolicyConfigInfo, Fields) Then
                    '- Add a new record
                    If PolicyConfigInfo.Id = 0 Then
                        ' An Id of 0 marks a new header. The Id returned by the insert is written
                        ' back into the caller's object, so the fields below and the return value
                        ' use it.
                        PolicyConfigInfo.Id = m_DAL.Insert(PolicyConfigInfo)
                    Else
                        '- Update the register
                        m_DAL.Update(PolicyConfigInfo)
                    End If

                    '- Saves the Configuration of each field.
                    If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                        '- Delete records prior to current record.
                        m_PolicyFieldsDAL.ClearFields(PolicyConfigInfo.Id)

                        '- Insert each field into the database
                        For Each fld As CLS_PolicyFieldConfigInfo In Fields
                            ' Each field is stamped with the header Id, which matters for a new
                            ' header whose fields could not know its Id beforehand.
                            fld.ConfigurationId = PolicyConfigInfo.Id
                            m_PolicyFieldsDAL.Insert(fld)
                        Next

                    End If

                    '- returned message
                    Return PolicyConfigInfo.Id
                End If

            Catch ex As Exception
                ' Any failure, including a validation exception, is logged and rethrown as a plain
                ' Exception with this prefix.
                Dim vl_ErrMsg As String = String.Format("No se pudo obtener la Serie. {0}.", ex.Message)
                Console.WriteLine(vl_ErrMsg)
                Throw New Exception(vl_ErrMsg)
            End Try
        End Function

        ''' <summary>
        ''' Deletes the Pólicy's Configuration
        ''' </summary>
        ''' <param name="PolicyConfigInfo">Pólicy's configuration Info to be deleted</param>
        Public Function Delete(ByVal PolicyConfigInfo As CLS_PolicyConfigInfo) As Boolean
            ' Deletion is logical: the header row is kept and rewritten with a negative Id.
            Try
                '- Validates the existense of a valid configuration.
                If PolicyConfigInfo IsNot Nothing AndAlso PolicyConfigInfo.Id <> 0 Then

                    ' A positive Id is negated, for example 15 becomes -15. An Id that is already
                    ' negative is left unchanged, so deleting twice sends the same update again.
                    If PolicyConfigInfo.Id > 0 Then PolicyConfigInfo.Id *= -1

                    '- Update the register
                    m_DAL.Update(PolicyConfigInfo)

                    ' Field rows are not touched. Only the header Id changes.
                    Return True

                Else
                    ' A Nothing object or an Id of 0 ends up here, and the catch below wraps this
                    ' message in the "No se pudo eliminar" prefix.
                    Throw New Exception("No se encontró la configuración a eliminar.")
                End If
            Catch ex As Exception
                Dim vl_ErrMsg As String = String.Format("No se pudo eliminar la configuración. {0}.", ex.Message)
                Console.WriteLine(vl_ErrMsg)
                Throw New Exception(vl_ErrMsg)
            End Try
        End Function


        ''' <summary>
        ''' Gets the simple help table 
        ''' </summary>
        Public Function GetGroupHelpDocuments(ByVal PolicyConfigInfo As CLS_PolicyConfigInfo, ByVal PolicyFieldList As List(Of CLS_PolicyFieldConfigInfo)) As DataTable
            ' Passes the header and its field list straight to the data layer, which builds the
            ' table.
            Return m_DAL.GetGroupHelpDocuments(PolicyConfigInfo, PolicyFieldList)
        End Function


        ''' <summary>
        ''' Fixed book name reported through IInternalBook.
        ''' </summary>
        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return "POLIZA"
            End Get
        End Property

        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return "LIBRO DE POLIZAS"
            End Get
        End Property

        ''' <summary>
        ''' Fixed string returned for IInternalBook.Version.
        ''' </summary>
        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return "20070730"
            End Get
        End Property

        ''' <summary>
        ''' Exposes the Const m_FixedTableName through the interface, so it is always True.
        ''' </summary>
        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        ''' <summary>
        ''' Builds a fresh collection on each call. All seven fields are read-only, mandatory, 50
        ''' long and in section "E". Coord_Y steps by 20 from 5 to 125 so the fields stack
        ''' vertically.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Dim vl_Fields As CLS_Template_Fields
            Try
                Dim vl_Template_Fields As New CLS_Template_Field_Collection

                vl_Fields = New CLS_Template_Fields
                With vl_Fields
                    ' Only this first field sets BaseField and Unique; the other six keep whatever
                    ' defaults CLS_Template_Fields has.
                    .BaseField = 1
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "IDENTIFICADOR DE CAPTURA"
                    .FieldName = "IdCaptura"
                    .FieldType = "N"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 0
                    .Unique = True
                End With
                vl_Template_Fields.Add(vl_Fields)

                vl_Fields = New CLS_Template_Fields
                With vl_Fields
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "GROUP BY"
                    .FieldName = "GROUP BY"
                    .FieldType = "C"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    ' TabIndex rises by 4 per field (0, 4, 8, 12, 16, 20), but the last two fields
                    ' both use 20.
                    .TabIndex = 4
                End With
                vl_Template_Fields.Add(vl_Fields)

                vl_Fields = New CLS_Template_Fields
                With vl_Fields
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "CARGO"
                    .FieldName = "CARGO"
                    .FieldType = "B"
                    .isMandatory = True
                    .Length = 50
                    ' The charge prefix is "$ " with a trailing space, while the credit field
                    ' below uses "$" without one.
                    .Letter = "$ "
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 8
                End With
                vl_Template_Fields.Add(vl_Fields)

                vl_Fields = New CLS_Template_Fields
                With vl_Fields
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "ABONO"
                    .FieldName = "ABONO"
                    .FieldType = "B"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "$"
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 12
                End With
                vl_Template_Fields.Add(vl_Fields)


                vl_Fields = New CLS_Template_Fields
                With vl_Fields
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "ID CAPTURA CONTABLE"
                    .FieldName = "ID CAPTURA CONTABLE"
                    .FieldType = "C"
                    .isMandatory = True
                    .Length = 50
                    ' Letter here and on the last two fields holds a format hint ("08 DIGITOS",
                    ' "AAMM") rather than a currency sign.
                    .Letter = "08 DIGITOS"
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 16
                End With
                vl_Template_Fields.Add(vl_Fields)


                vl_Fields = New CLS_Template_Fields
                With vl_Fields
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "SERIE"
                    .FieldName = "SERIE"
                    .FieldType = "B"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "AAMM"
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 20
                End With
                vl_Template_Fields.Add(vl_Fields)
                vl_Fields = New CLS_Template_Fields
                With vl_Fields
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "SERIE Y FOLIO"
                    ' FieldName differs from Description here, unlike the middle five fields,
                    ' where the two are the same.
                    .FieldName = "NumSerieFolio"
                    .FieldType = "B"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "AAMM"
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 20
                End With
                vl_Template_Fields.Add(vl_Fields)

                Return vl_Template_Fields
            Catch ex As Exception
                ' Errors are logged to the console and the same exception object is rethrown.
                Console.WriteLine("GetTemplateFieldStruct Error: " & ex.Message)
                Throw ex
            End Try
        End Function

    End Class
End Namespace

' Reads and writes records of the "eLayoutFieldValidation" book, converting between database rows
' and CLS_eLayoutFieldValidation_Info entities. The constructor takes the connection string from
' the global configuration, and every method below uses that shared ConnectionString.
' GetEntityObject looks up the book's table name, queries one record by key and maps it with
' FillObject. Insert and Update flatten an entity into a field-value list with
' ConverttoFieldValues and hand it, with BookName, to the shared book insert and update functions.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
Public Class CLS_eLayoutFieldValidation_DAL

#Region "DECLARATIONS"
    ''' <summary>
    ''' This key resolves the table name in GetEntityObject and is also passed to InsertinBook and
    ''' UpdateinBook, so changing it redirects all three operations.
    ''' </summary>
    Public Const BookName As String = "eLayoutFieldValidation"

    Private Property m_strConnectionString As String
    Public Property ConnectionString As String
        Get
            Return m_strConnectionString
        End Get
        Set(value As String)
            m_strConnectionString = value
        End Set
    End Property
#End Region

#Region "CONSTRUCTOR"
    Public Sub New()

        ' The connection string is copied only when the configuration exists and its string is
        ' non-empty; otherwise ConnectionString stays unset and the caller must assign it before
        ' any call.
        If PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then

            ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If

    End Sub
#End Region

#Region "SELECT"
    Public Function GetEntityObject(ByVal Id As Integer) As EntityObjects.InternalBooks.CLS_eLayoutFieldValidation_Info
        Dim m_objResult As EntityObjects.InternalBooks.CLS_eLayoutFieldValidation_Info
        Try


            ' The physical table name is resolved from BookName through CLS_MAESTRA, using this
            ' instance's connection.
            Dim pvtTableName = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(CLS_eLayoutFieldValidation_DAL.BookName)
            ' An empty or whitespace name aborts here, before a query with an empty FROM clause
            ' can be built.
            If String.IsNullOrWhiteSpace(pvtTableName) Then
                Throw New Exception(String.Format("No hay datos de la tabla usada en la identificación ó es nulo, no se puede editar un libro ""{0}"" ", CLS_eLayoutFieldValidation_DAL.BookName))
            End If

            ' Id is an Integer, so it formats as a plain number; for example, Id 42 gives "SELECT
            ' * FROM <table> WHERE CVE_ENC=42".
            Dim strSQL As String = String.Format("SELECT * FROM {0} WHERE CVE_ENC={1} ", pvtTableName, Id)
            Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSQL, Me.ConnectionString)

            ' A null table or no matching row returns Nothing rather than throwing, so callers
            ' must check the result.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' Only the first row is mapped if several share the key.
                m_objResult = Me.FillObject(dt.Rows(0))
            Else
                m_objResult = Nothing
            End If

        Catch ex As Exception
            ' Any failure, including the missing table name above, reaches the caller as a plain
            ' Exception that carries only the inner message text.
            Throw New Exception(String.Format("ERR: Consultar ""CLS_eLayoutFieldValidation_Info, Fallo al Eliminar un registro[{0}]!", ex.Message))
        End Try

        Return m_objResult
    End Function

    Private Function FillObject(ByVal Row As DataRow) As EntityObjects.InternalBooks.CLS_eLayoutFieldValidation_Info
        Dim m_objResult As EntityObjects.InternalBooks.CLS_eLayoutFieldValidation_Info
        Try

            ' A null row yields Nothing without creating an entity.
            If Row Is Nothing Then
                Return Nothing
            End If


            m_objResult = New EntityObjects.InternalBooks.CLS_eLayoutFieldValidation_Info


            ' Each column is copied only when it is not DBNull, so a null column leaves the
            ' entity's default value. A column missing from the row throws from the indexer and is
            ' rewrapped below.
            If Not IsDBNull(Row("CVE_ENC")) Then
                ' The row value is an Object that is converted on assignment; a type mismatch
                ' throws and ends up in the catch block below.
                m_objResult.Id = Row("CVE_ENC")
            End If



            If Not IsDBNull(Row("eLayoutFieldConfigId")) Then
                m_objResult.eLayoutFieldConfigId = Row("eLayoutFieldConfigId")
            End If


            If Not IsDBNull(Row("LevelRisk")) Then
                m_objResult.LevelRisk = Row("LevelRisk")
            End If


            If Not IsDBNull(Row("MessageAlert")) Then
                m_objResult.MessageAlert = Row("MessageAlert")
            End If


            If Not IsDBNull(Row("ComparatorType")) Then
                m_objResult.ComparatorType = Row("ComparatorType")
            End If


            If Not IsDBNull(Row("ComparatorValue")) Then
                m_objResult.ComparatorValue = Row("ComparatorValue")
            End If


            If Not IsDBNull(Row("Regex")) Then
                m_objResult.Regex = Row("Regex")
            End If


        Catch ex As Exception
            Throw New Exception(String.Format("FillObject.Error al convertir a entidad[{0}]!", ex.Message))
        End Try
        Return m_objResult
    End Function

#End Region

#Region "DELETE"


#End Region

#Region "INSERT"
    Public Function Insert(ByVal EntityObject As EntityObjects.InternalBooks.CLS_eLayoutFieldValidation_Info) As Integer
        Try
            ' A null entity throws inside the Try, so the caller receives the message wrapped
            ' twice, as "ERR: Insertar ... [El objeto ... esta Nulo]!".
            If EntityObject IsNot Nothing Then

                Dim intResult = eBOOK.DataLayer.Functions.InsertinBook(CLS_eLayoutFieldValidation_DAL.BookName,
                                                                        ConverttoFieldValues(EntityObject),
                                                                        Nothing, Me.ConnectionString)

                ' The returned value is whatever InsertinBook reports.
                Return intResult
            Else
                Throw New Exception("El objeto de tipo ""CLS_eLayoutFieldValidation_Info,  esta Nulo")
            End If

        Catch ex As Exception
            Dim strMessage As String = String.Format("ERR: Insertar ""CLS_eLayoutFieldValidation_Info, Fallo al Insertar un registro[{0}]!", ex.Message)
            ' The message is written to the console before it is rethrown.
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function
#End Region

#Region "UPDATE"
    Public Function Update(ByVal EntityObject As EntityObjects.InternalBooks.CLS_eLayoutFieldValidation_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then

                ' The record is targeted by EntityObject.Id, the same CVE_ENC value that
                ' FillObject reads, because ConverttoFieldValues does not include the key.
                Dim intResult = eBOOK.DataLayer.Functions.UpdateinBook(CLS_eLayoutFieldValidation_DAL.BookName,
                                                                        ConverttoFieldValues(EntityObject),
                                                                        Nothing, EntityObject.Id, Me.ConnectionString)

                Return intResult
            Else
                Throw New Exception("El objeto de tipo ""CLS_eLayoutFieldValidation_Info,  esta Nulo")
            End If

        Catch ex As Exception
            Dim strMessage As String = String.Format("ERR: Actualizar ""CLS_eLayoutFieldValidation_Info, Fallo al Insertar un registro[{0}]!", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try
    End Function
#End Region

#Region "HELPER"


    ''' <summary>
    ''' Builds one entry per writable column, each holding the column name, its value as a string
    ''' and its field type. Id is left out because Update passes the key separately.
    ''' </summary>
    Private Function ConverttoFieldValues(ByVal EntityObject As EntityObjects.InternalBooks.CLS_eLayoutFieldValidation_Info) As List(Of Common.DataLayer.CLS_FieldValues)
        Try

            Dim m_lstFieldValues As New List(Of Common.DataLayer.CLS_FieldValues)

            Dim MinDate As New Date(1753, 1, 1)
            With EntityObject


                ' Numeric properties go through CStr, so a LevelRisk of 3 becomes "3" tagged as
                ' Numero.
                m_lstFieldValues.Add(New Common.DataLayer.CLS_FieldValues("eLayoutFieldConfigId", CStr(.eLayoutFieldConfigId), eBOOK.DataLayer.ModEnums.FieldType.Numero))


                m_lstFieldValues.Add(New Common.DataLayer.CLS_FieldValues("LevelRisk", CStr(.LevelRisk), eBOOK.DataLayer.ModEnums.FieldType.Numero))


                ' Text properties are passed through unchanged and may be Nothing.
                m_lstFieldValues.Add(New Common.DataLayer.CLS_FieldValues("MessageAlert", .MessageAlert, eBOOK.DataLayer.ModEnums.FieldType.Texto))


                m_lstFieldValues.Add(New Common.DataLayer.CLS_FieldValues("ComparatorType", CStr(.ComparatorType), eBOOK.DataLayer.ModEnums.FieldType.Numero))


                m_lstFieldValues.Add(New Common.DataLayer.CLS_FieldValues("ComparatorValue", .ComparatorValue, eBOOK.DataLayer.ModEnums.FieldType.Texto))


                m_lstFieldValues.Add(New Common.DataLayer.CLS_FieldValues("Regex", .Regex, eBOOK.DataLayer.ModEnums.FieldType.Texto))


            End With

            Return m_lstFieldValues
        Catch ex As Exception
            ' Conversion errors are rewrapped here and then wrapped again by Insert or Update.
            Throw New Exception(String.Format("ConverttoFieldValues.Error al convertir a valores[{0}]!", ex.Message))
        End Try
    End Function

#End Region

End Class
End Namespace

' Maps one branch record of the eSucurOrders book to an object with address, contact and state
' properties, and loads, inserts, updates and searches those records. Loading by id resolves the
' book's header table, selects the row whose CVE_ENC matches and hands it to the row loader, which
' also builds each search result. Insert and Update package the same thirteen columns into
' CLS_FieldValues lists and delegate to InsertinBook and UpdateinBook. The search compares a
' sample object with a fresh default one and filters only on the properties that differ. Each
' load, write and search method writes a failure to the console and rethrows it as a new Exception
' with a Spanish prefix.
Imports System.Text
Imports LORVAVEX.MINETRA
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.MINETRA.CoreFoundation.Common.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions

Namespace eBOOK.DataLayer.DefaultBooks
    Public Class Sucursal
#Region "Properties"

        ''' <summary>
        ''' Book name passed to GetHeaderTableName, InsertinBook and UpdateinBook; it is also the
        ''' name shown in the "book not found" message.
        ''' </summary>
        Public Const BookName As String = "eSucurOrders"
        ''' <summary>
        ''' These column names are Public Shared fields, not constants, so assigning one changes the
        ''' column every instance reads, writes and searches.
        ''' </summary>
        Public Shared StreetField As String = "ST_Street"
        Public Shared DistrictField As String = "ST_District"
        Public Shared PostalCodeField As String = "NU_PostalCode"
        Public Shared EmailField As String = "ST_Email"
        Public Shared FaxField As String = "ST_Fax"
        Public Shared LocalityField As String = "ST_Locality"
        Public Shared CityField As String = "ST_City"
        Public Shared OutsideNumField As String = "ST_OutsideNum"
        Public Shared InsideNumField As String = "ST_InsideNum"
        Public Shared NameField As String = "ST_Name"
        Public Shared StateIdField As String = "NU_StateId"
        Public Shared Phone1Field As String = "NU_Phone1"
        Public Shared Phone2Field As String = "NU_Phone2"


        ''' <summary>
        ''' Holds the CVE_ENC key. It stays 0 on an object built with New() and is never loaded, and
        ''' Update then sends 0 as the key.
        ''' </summary>
        Public Property Id As Integer
        ''' <summary>
        ''' RFC and Referencia take no part in any load, insert, update or search here; they keep
        ''' whatever the caller sets.
        ''' </summary>
        Public Property RFC As String = String.Empty
        Public Property Nombre As String = String.Empty
        Public Property Calle As String = String.Empty
        ''' <summary>
        ''' Integer, so a postal code loses leading zeros: the text "06700" loads as 6700. The
        ''' default 0 is also how FindBy tells "no postal code filter".
        ''' </summary>
        Public Property CP As Integer = 0
        Public Property NoExterior As String = String.Empty
        Public Property NoInterior As String = String.Empty
        Public Property Referencia As String = String.Empty
        Public Property Colonia As String = String.Empty
        Public Property Localidad As String = String.Empty
        Public Property Municipio As String = String.Empty
        ''' <summary>
        ''' Default 0 means "no state filter" in FindBy, so state 0 cannot be searched for.
        ''' </summary>
        Public Property IdEstado As Integer
        Public Property Estado As String = String.Empty
        Public Property Pais As String = String.Empty
        Public Property Telefono As String = String.Empty
        Public Property Telefono2 As String = String.Empty
        Public Property Fax As String = String.Empty
        Public Property Email As String = String.Empty

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Leaves every text property "" and every number 0. FindBy builds one of these as the
        ''' baseline that marks a property as unset.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' GetData is Overridable, so a derived class's override runs here, before the derived
        ''' constructor's own body.
        ''' </summary>
        Public Sub New(ByVal Id As Integer)
            GetData(Id)
        End Sub
        Public Sub New(ByVal Row As DataRow)
            GetData(Row)
        End Sub

#End Region

#Region "Data Retrieve"

        Protected Overridable Sub GetData(ByVal Id As Integer)
            Try
                ' An empty or Nothing table name means the book is not set up, and the Else branch
                ' throws.
                Dim TableName As String = GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(TableName) Then
                    ' Id is an Integer, so only digits reach the SQL. For example, 42 gives "WHERE
                    ' H.CVE_ENC = 42", the book's key.
                    Dim Sql As String = String.Format("SELECT H.* FROM [{0}] AS H WHERE H.CVE_ENC = {1}", TableName, Id)
                    ' A Nothing result and a zero-row result are both reported as "record not
                    ' found".
                    Dim dtgeneric As DataTable = SQLDisconectedSchema.ExecuteDatatable(Sql, CONFIG.SystemConnectionString)
                    If dtgeneric IsNot Nothing AndAlso dtgeneric.Rows.Count > 0 Then
                        ' Only the first row is used. Because the row loader wraps its own errors,
                        ' a failure there carries the Sucursal prefix twice in the final message.
                        GetData(dtgeneric.Rows(0))
                    Else
                        Throw New Exception("No se encontro el registro")
                    End If
                Else
                    Throw New Exception(String.Format("No se Econtro el Libro {0}", BookName))
                End If
            Catch ex As Exception
                ' The new exception carries only the message text, not the original exception, so
                ' its type and stack trace are lost to callers.
                Dim ErrorMsg As String = "Ha ocurrido un error al obtener la informacion Sucursal: " & ex.Message
                Console.WriteLine(ErrorMsg)
                Throw New Exception(ErrorMsg)
            End Try
        End Sub

        ''' <summary>
        ''' The row must contain CVE_ENC and every column named by the shared fields. A missing column
        ''' throws and is wrapped. ToString on a DBNull gives an empty string, so null text columns
        ''' load as "".
        ''' </summary>
        Protected Overridable Sub GetData(ByVal Row As DataRow)
            Try
                If Row IsNot Nothing Then
                    Calle = Row(StreetField).ToString.Trim
                    Colonia = Row(DistrictField).ToString.Trim
                    Email = Row(EmailField).ToString.Trim
                    Fax = Row(FaxField).ToString.Trim
                    ' Checked because assigning DBNull to an Integer throws. When CVE_ENC is null,
                    ' Id keeps its previous value.
                    If Not IsDBNull(Row("CVE_ENC")) Then
                        ' Loads through Visual Basic's implicit conversion to Integer; a value
                        ' that does not convert throws and is wrapped below.
                        Id = Row("CVE_ENC")
                    End If
                    If Not IsDBNull(Row(PostalCodeField)) AndAlso Row(PostalCodeField).ToString.Trim <> String.Empty Then
                        ' The trimmed text is converted implicitly to Integer, for example " 06700
                        ' " gives 6700. Non-numeric text throws and is wrapped below.
                        CP = Row(PostalCodeField).ToString.Trim
                    End If
                    ' The state id column loads into IdEstado; Estado is not read from the row.
                    If Not IsDBNull(Row(StateIdField)) Then
                        IdEstado = Row(StateIdField)
                    End If
                    ' These columns are read without a DBNull check; ToString turns nulls into "",
                    ' as the summary notes.
                    Localidad = Row(LocalityField).ToString.Trim
                    Municipio = Row(CityField).ToString.Trim
                    NoExterior = Row(OutsideNumField).ToString.Trim
                    NoInterior = Row(InsideNumField).ToString.Trim
                    Nombre = Row(NameField).ToString.Trim
                    Telefono = Row(Phone1Field).ToString.Trim
                    Telefono2 = Row(Phone2Field).ToString.Trim
                Else
                    Throw New Exception("No se encontro el registro")
                End If
            Catch ex As Exception
                Dim ErrorMsg As String = "Ha ocurrido un error al obtener la informacion Sucursal: " & ex.Message
                Console.WriteLine(ErrorMsg)
                Throw New Exception(ErrorMsg)
            End Try
        End Sub

#End Region

#Region "Data Insert"

        ''' <summary>
        ''' Sends IdEstado, not Estado. RFC, Referencia and Pais are not written, and the key CVE_ENC
        ''' is not sent. The return value is whatever InsertinBook returns.
        ''' </summary>
        Public Function Insert() As Integer
            Try
                ' Each entry pairs a shared column name with the current property value and a
                ' FieldType tag. CP and IdEstado are the only ones tagged Numero.
                Dim FieldsList As New List(Of CLS_FieldValues)

                FieldsList.Add(New CLS_FieldValues(StreetField, Calle, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(DistrictField, Colonia, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(PostalCodeField, CP, FieldType.Numero))
                FieldsList.Add(New CLS_FieldValues(EmailField, Email, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(StateIdField, IdEstado, FieldType.Numero))
                FieldsList.Add(New CLS_FieldValues(FaxField, Fax, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(LocalityField, Localidad, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(CityField, Municipio, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(OutsideNumField, NoExterior, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(InsideNumField, NoInterior, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(NameField, Nombre, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(Phone1Field, Telefono, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(Phone2Field, Telefono2, FieldType.Texto))


                ' The third argument is Nothing. Errors from InsertinBook are wrapped like the
                ' load errors.
                Return InsertinBook(BookName, FieldsList, Nothing)
            Catch ex As Exception
                Dim ErrorMsg As String = "Ha ocurrido un error al insertart la informacion Sucursal: " & ex.Message
                Console.WriteLine(ErrorMsg)
                Throw New Exception(ErrorMsg)
            End Try
        End Function

#End Region

#Region "Data Update"

        Public Function Update() As Integer
            ' Catch ex below assigns to this local instead of declaring a new one, so ex exists
            ' only to receive the caught exception.
            Dim ex As Exception
            Try
                Dim FieldsList As New List(Of CLS_FieldValues)
                ' Same field order as Insert, with the key CVE_ENC prepended.
                FieldsList.Add(New CLS_FieldValues("CVE_ENC", Id, FieldType.Numero))
                FieldsList.Add(New CLS_FieldValues(StreetField, Calle, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(DistrictField, Colonia, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(PostalCodeField, CP, FieldType.Numero))
                FieldsList.Add(New CLS_FieldValues(EmailField, Email, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(StateIdField, IdEstado, FieldType.Numero))
                FieldsList.Add(New CLS_FieldValues(FaxField, Fax, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(LocalityField, Localidad, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(CityField, Municipio, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(OutsideNumField, NoExterior, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(InsideNumField, NoInterior, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(NameField, Nombre, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(Phone1Field, Telefono, FieldType.Texto))
                FieldsList.Add(New CLS_FieldValues(Phone2Field, Telefono2, FieldType.Texto))

                ' Id is passed twice: as the CVE_ENC entry in the list and as the last argument.
                Return UpdateinBook(BookName, FieldsList, Nothing, Id)
            Catch ex
                Dim ErrorMsg As String = "Ha ocurrido un error al actualizar la informacion Sucursal " & ex.Message
                Console.WriteLine(ErrorMsg)
                Throw New Exception(ErrorMsg)
            End Try
        End Function

#End Region

#Region "Data Search"

        ''' <summary>
        ''' Query by example. For Calle "Reforma" and CP 6700 with everything else at its default,
        ''' the WHERE clause becomes "(ST_Street = 'Reforma') AND (NU_PostalCode = '6700') AND  1 =
        ''' 1 ".
        ''' </summary>
        Public Shared Function FindBy(ByVal Sucursal As Sucursal) As List(Of Sucursal)
            Try
                If Sucursal IsNot Nothing Then
                    Dim TableName As String = GetHeaderTableName(BookName)
                    If Not String.IsNullOrEmpty(TableName) Then
                        Dim strBuilder As New StringBuilder
                        Dim objsucursal As Sucursal
                        objsucursal = Sucursal
                        ' Each property below is compared with this default object. Only a
                        ' property that differs adds a condition, so "" and 0 can never be
                        ' searched for.
                        Dim aux As New Sucursal
                        ' The test trims and ignores case, so a value of spaces only counts as
                        ' unset. The value written into the SQL is the untrimmed original.
                        If aux.Calle.Trim.ToUpper <> objsucursal.Calle.Trim.ToUpper Then
                            ' " AND " is added only once a condition already exists, so the first
                            ' condition has no leading joiner.
                            If strBuilder.ToString.Trim <> String.Empty Then
                                strBuilder.Append(" AND ")
                            End If
                            ' Doubling each single quote keeps the text inside the SQL literal,
                            ' for example O'Neil is written as 'O''Neil'.
                            strBuilder.AppendFormat("({0} = '{1}')", StreetField, objsucursal.Calle.Replace("'", "''"))
                        End If
                        If aux.Colonia.Trim.ToUpper <> objsucursal.Colonia.Trim.ToUpper Then
                            If strBuilder.ToString.Trim <> String.Empty Then
                                strBuilder.Append(" AND ")
                            End If
                            strBuilder.AppendFormat("({0} = '{1}')", DistrictField, objsucursal.Colonia.Replace("'", "''"))
                        End If
                        If Not aux.CP = objsucursal.CP Then
                            If strBuilder.ToString.Trim <> String.Empty Then
                                strBuilder.Append(" AND ")
                            End If
                            ' The integer is written between quotes, for example '6700', unlike
                            ' the id condition below.
                            strBuilder.AppendFormat("({0} = '{1}')", PostalCodeField, objsucursal.CP)
                        End If
                        If aux.Email.Trim.ToUpper <> objsucursal.Email.Trim.ToUpper Then
                            If strBuilder.ToString.Trim <> String.Empty Then
                                strBuilder.Append(" AND ")
                            End If
                            strBuilder.AppendFormat("({0} = '{1}')", EmailField, objsucursal.Email.Replace("'", "''"))
                        End If
                        If aux.Fax.Trim.ToUpper <> objsucursal.Fax.Trim.ToUpper Then
                            If strBuilder.ToString.Trim <> String.Empty Then
                                strBuilder.Append(" AND ")
                            End If
                            strBuilder.AppendFormat("({0} = '{1}')", FaxField, objsucursal.Fax.Replace("'", "''"))
                        End If
                        If Not aux.IdEstado = objsucursal.IdEstado Then
                            If strBuilder.ToString.Trim <> String.Empty Then
                                strBuilder.Append(" AND ")
                            End If
                            strBuilder.AppendFormat("({0} = '{1}')", StateIdField, objsucursal.IdEstado)
                        End If
                        If Not aux.Id = objsucursal.Id Then
                            If strBuilder.ToString.Trim <> String.Empty Then
                                strBuilder.Append(" AND ")
                            End If
                            ' This condition is the only one qualified with the table alias H and
                            ' written without quotes.
                            strBuilder.AppendFormat("(H.CVE_ENC = {0})", objsucursal.Id)
                        End If
                        If aux.Localidad.Trim.ToUpper <> objsucursal.Localidad.Trim.ToUpper Then
                            If strBuilder.ToString.Trim <> String.Empty Then
                                strBuilder.Append(" AND ")
                            End If
                            strBuilder.AppendFormat("({0} = '{1}')", LocalityField, objsucursal.Localidad.Replace("'", "''"))
                        End If
                        If aux.Municipio.Trim.ToUpper <> objsucursal.Municipio.Trim.ToUpper Then
                            If strBuilder.ToString.Trim <> String.Empty Then
                                strBuilder.Append(" AND ")
                            End If
                            strBuilder.AppendFormat("({0} = '{1}')", CityField, objsucursal.Municipio.Replace("'", "''"))
                        End If
                        If aux.NoExterior.Trim.ToUpper <> objsucursal.NoExterior.Trim.ToUpper Then
                            If strBuilder.ToString.Trim <> String.Empty Then
                                strBuilder.Append(" AND ")
                            End If
                            strBuilder.AppendFormat("({0} = '{1}')", OutsideNumField, objsucursal.NoExterior.Replace("'", "''"))
                        End If
                        If aux.NoInterior.Trim.ToUpper <> objsucursal.NoInterior.Trim.ToUpper Then
                            If strBuilder.ToString.Trim <> String.Empty Then
                                strBuilder.Append(" AND ")
                            End If
                            strBuilder.AppendFormat("({0} = '{1}')", InsideNumField, objsucursal.NoInterior.Replace("'", "''"))
                        End If
                        If aux.Nombre.Trim.ToUpper <> objsucursal.Nombre.Trim.ToUpper Then
                            If strBuilder.ToString.Trim <> String.Empty Then
                                strBuilder.Append(" AND ")
                            End If
                            strBuilder.AppendFormat("({0} = '{1}')", NameField, objsucursal.Nombre.Replace("'", "''"))
                        End If
                        If aux.Pais.Trim.ToUpper <> objsucursal.Pais.Trim.ToUpper Then
                            If strBuilder.ToString.Trim <> String.Empty Then
                                strBuilder.Append(" AND ")
                            End If
                            strBuilder.AppendFormat("({0} = '{1}')", CityField, objsucursal.Municipio.Replace("'", "''"))
                        End If
                        If aux.Telefono.Trim.ToUpper <> objsucursal.Telefono.Trim.ToUpper Then
                            If strBuilder.ToString.Trim <> String.Empty Then
                                strBuilder.Append(" AND ")
                            End If
                            strBuilder.AppendFormat("({0} = '{1}')", Phone1Field, objsucursal.Telefono.Replace("'", "''"))
                        End If
                        If aux.Telefono2.Trim.ToUpper <> objsucursal.Telefono2.Trim.ToUpper Then
                            If strBuilder.ToString.Trim <> String.Empty Then
                                strBuilder.Append(" AND ")
                            End If
                            strBuilder.AppendFormat("({0} = '{1}')", Phone2Field, objsucursal.Telefono2.Replace("'", "''"))
                        End If

                        ' Only the local reference is cleared; the caller's object is not changed.
                        objsucursal = Nothing

                        ' The trailing "1 = 1" gives WHERE a condition even when no property
                        ' differs from the default, and that search returns every row of the
                        ' table.
                        If strBuilder.ToString.Trim <> String.Empty Then
                            strBuilder.Append(" AND ")
                        End If
                        strBuilder.Append(" 1 = 1 ")

                        ' DISTINCT drops duplicate rows before they are turned into objects.
                        Dim sql As String = String.Format("SELECT DISTINCT H.* FROM [{0}] AS H Where {1}", TableName, strBuilder.ToString)
                        Dim dtgeneric As DataTable = SQLDisconectedSchema.ExecuteDatatable(sql, CONFIG.SystemConnectionString)
                        If dtgeneric IsNot Nothing AndAlso dtgeneric.Rows.Count > 0 Then
                            Dim Lista As New List(Of Sucursal)
                            For Each Row As DataRow In dtgeneric.Rows
                                ' Rows without a CVE_ENC are skipped, so the list can be shorter
                                ' than the row count.
                                If Not IsDBNull(Row("CVE_ENC")) Then
                                    ' Each object is filled through GetData(Row), so a row that
                                    ' fails to load aborts the whole search with the nested error
                                    ' message.
                                    Lista.Add(New Sucursal(Row))
                                End If
                            Next
                            Return Lista
                        Else
                            ' No match returns Nothing, not an empty list, so callers must check
                            ' for Nothing.
                            Return Nothing
                        End If
                    Else
                        Throw New Exception(String.Format("No se Econtro el Libro {0}", BookName))
                    End If
                Else
                    ' A Nothing argument is rejected here, and the catch below wraps this message
                    ' like the others.
                    Throw New Exception("Especifique un valor a buscar.")
                End If

            Catch ex As Exception
                Dim ErrorMsg As String = "Ha ocurrido un error al buscar la Sucursal: " & ex.Message
                Console.WriteLine(ErrorMsg)
                Throw New Exception(ErrorMsg)
            End Try
        End Function

#End Region

    End Class

End Namespace

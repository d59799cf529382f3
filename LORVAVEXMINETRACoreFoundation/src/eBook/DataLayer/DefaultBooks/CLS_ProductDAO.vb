' Reads and writes product records kept in a book named eProduct. The physical header table for
' that book is looked up at run time and is never fixed in the code. The id and code lookups,
' FindBy, its transactional overload and the row mapper return CLS_ProductInfo objects, and the
' three query paths all map rows through the protected DataRow overload. Insert and Update turn a
' product into a list of column, value and FieldType entries and pass it to the book-level insert
' and update helpers. The constructor takes the connection string from global configuration, and
' callers can replace it through the property before any call.
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BussinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Constants
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.Functions
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.MyBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBOOK.DataLayer.DefaultBooks
    ''' <summary>
    ''' Data access object for the product book. Every query method first resolves the header table
    ''' name and throws when the name comes back empty, so no SQL is built against an unknown table.
    ''' </summary>
    Public Class CLS_ProductDAO

#Region "******Constantes******"

        ''' <summary>
        ''' Book key passed to every header-table lookup and to InsertinBook and UpdateinBook.
        ''' Changing it points every method of this class at a different book.
        ''' </summary>
        Public Const BookName As String = "eProduct"

#End Region

#Region "*******Constructores*******"


        ''' <summary>
        ''' The system connection string is copied only when the global CONFIG object exists and its
        ''' string is not null or empty. Otherwise ConnectionString stays Nothing until a caller
        ''' assigns it.
        ''' </summary>
        Public Sub New()
            If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

#End Region

#Region "******Propiedades******"

        ''' <summary>
        ''' Connection used by the non-transactional queries and handed to the CLS_MAESTRA instances
        ''' created in the lookups. The transactional FindBy overload does not read it.
        ''' </summary>
        Property ConnectionString As String

#End Region

#Region "******Metodos Sobrecargados******"

#Region "*******GetEntityObject*******"

#Region "*******Default*******"
        ''' <summary>
        ''' Loads one product by numeric id. It returns Nothing when no row matches and throws when
        ''' the header table name cannot be resolved.
        ''' </summary>
        Public Overridable Function GetEntityObject(ByVal Id As Long) As CLS_ProductInfo

            Dim mProductInfo As CLS_ProductInfo = Nothing
            Dim DT As DataTable
            Dim HeaderTableName As String
            ' A fresh CLS_MAESTRA gets this instance's connection string, so the table-name lookup
            ' and the query that follows read the same database.
            Dim DAO As CLS_MAESTRA = New CLS_MAESTRA()
            DAO.ConnectionString = Me.ConnectionString
            HeaderTableName = DAO.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                ' The id column name is joined into the format string itself, while the table name
                ' fills {0} and the id fills {1}. Because Id is a Long it is written as plain
                ' digits, so Id 42 ends the statement with "=42" and needs no quoting.
                Dim SQL As String = String.Format("Select * From {0} where " & Fields.Id & "={1}", HeaderTableName, Id)
                DT = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)
                ' Only the first returned row is mapped. If several rows share the id, the others
                ' are ignored.
                If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                    mProductInfo = Me.GetEntityObject(DT.Rows(0))
                End If
            Else
                ' The error message is filled with the book name, so the caller can see which
                ' book's table could not be resolved.
                Throw New Exception(String.Format(TheHeaderTableCantBeDisplayed, BookName))
            End If
            Return mProductInfo
        End Function

        ''' <summary>
        ''' Consulta un Clúster De Producto
        ''' </summary>
        ''' <param Name="Clave">Identificador Del Clúster</param>
        ''' <returns>CLS_ProductInfo Con La Información Del Producto</returns>
        ''' <remarks></remarks>
        Public Overridable Function GetEntityObject(ByVal Clave As String) As CLS_ProductInfo

            ' Same flow as the id overload, but matches on the code column.
            Dim mProductInfo As CLS_ProductInfo = Nothing
            Dim DT As DataTable
            Dim HeaderTableName As String
            Dim DAO As CLS_MAESTRA = New CLS_MAESTRA()
            DAO.ConnectionString = Me.ConnectionString
            HeaderTableName = DAO.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                ' The code is passed through sqlEscape before it goes inside the single quotes,
                ' and the comparison is exact equality. FindBy, by contrast, filters the code
                ' column through the like pattern.
                Dim SQL As String = String.Format("Select * From {0} where {1}='{2}'", HeaderTableName, Fields.Code, PROCNASA.Funciones.sqlEscape(Clave))
                DT = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)
                If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                    ' As in the id lookup, only the first matching row becomes the result.
                    mProductInfo = Me.GetEntityObject(DT.Rows(0))
                End If
            Else
                Throw New Exception(String.Format(TheHeaderTableCantBeDisplayed, BookName))
            End If

            Return mProductInfo
        End Function

        ''' <summary>
        ''' Armar El Clúster Del Producto
        ''' </summary>
        ''' <param Name="Row">Renglón De La Tabla</param>
        ''' <returns>CLS_ProductInfo</returns>
        ''' <remarks></remarks>
        Protected Overridable Function GetEntityObject(ByVal Row As DataRow) As CLS_ProductInfo

            ' Builds a product from one row. The by-id and by-code lookups and both FindBy
            ' overloads all map rows through this overridable method.
            Dim mProductInfo As CLS_ProductInfo = Nothing

            ' A null row throws instead of returning Nothing, so the lists built by FindBy never
            ' hold a null entry.
            If Row IsNot Nothing Then
                mProductInfo = New CLS_ProductInfo()
                With mProductInfo
                    ' Nullable numeric columns are assigned only when not DBNull, which leaves the
                    ' property at the value CLS_ProductInfo's constructor gave it. The boxed
                    ' column value is converted implicitly to the property type, so a column whose
                    ' type does not convert throws here.
                    If Not IsDBNull(Row(Fields.Id)) Then .Id = Row(Fields.Id)
                    If Not IsDBNull(Row(Fields.CategoryId)) Then .CategoryId = Row(Fields.CategoryId)
                    ' Text columns go through ToString, which turns DBNull into an empty string,
                    ' and then Trim removes padding. A stored value of "  ABC   " becomes "ABC".
                    .Code = Row(Fields.Code).ToString().Trim()
                    .Description = Row(Fields.Description).ToString().Trim()
                    If Not IsDBNull(Row(Fields.Tax)) Then .Tax = Row(Fields.Tax)
                    .Name = Row(Fields.Name).ToString().Trim()
                    If Not IsDBNull(Row(Fields.Price)) Then .Price = Row(Fields.Price)
                    If Not IsDBNull(Row(Fields.CurrencyId)) Then .CurrencyId = Row(Fields.CurrencyId)

                    ' The bar code, measure unit and account number follow the same
                    ' ToString-and-Trim rule, so NULL and blank columns both arrive as an empty
                    ' string.
                    .BarCode = Row(Fields.BarCode).ToString().Trim()
                    .MeasureUnit = Row(Fields.MeasureUnit).ToString().Trim()
                    .AccountNumber = Row(Fields.AccountNumber).ToString().Trim()
                    ' FactorConversion is kept as trimmed text, matching the Texto type that
                    ' Insert and Update send for it.
                    .FactorConversion = Row(Fields.FactorConversion).ToString().Trim()
                    .ClaveIngrediente = Row(Fields.ClaveIngrediente).ToString().Trim()
                    ' PrecioMinimo and PrecioMaximo keep their constructor value when the column
                    ' is NULL. FindBy treats that value as "no filter".
                    If Not IsDBNull(Row(Fields.PrecioMinimo)) Then .PrecioMinimo = Row(Fields.PrecioMinimo)
                    If Not IsDBNull(Row(Fields.PrecioMaximo)) Then .PrecioMaximo = Row(Fields.PrecioMaximo)
                    If Not IsDBNull(Row(Fields.IEPS)) Then .IEPS = Row(Fields.IEPS)
                    ' AfectaExistencia gets the DBNull guard used for the numeric columns,
                    ' although Insert and Update tag it as Texto.
                    If Not IsDBNull(Row(Fields.AfectaExistencia)) Then .AfectaExistencia = Row(Fields.AfectaExistencia)
                    ' ClaveProdServ and ClaveUnidad are read as trimmed text. Descuento and
                    ' ValidaCtaContable, which Insert and Update write, are not read from the row
                    ' here.
                    .ClaveProdServ = Row(Fields.ClaveProdServ).ToString().Trim()
                    .ClaveUnidad = Row(Fields.ClaveUnidad).ToString().Trim()
                End With
            Else
                ' Reached only when a caller passes Nothing for the row.
                Throw New Exception("Could'nt get the product entity object!")
            End If

            Return mProductInfo
        End Function

#End Region

#End Region

#Region "*******Insert*******"
        ''' <summary>
        ''' Inserta Un Producto
        ''' </summary>
        ''' <param Name="Product">CLS_ProductInfo Con La Información Del Producto</param>
        ''' <returns>Número Positivo Si Fue Exitoso</returns>
        ''' <remarks></remarks>
        Public Overridable Function Insert(ByVal Product As CLS_ProductInfo) As Integer
            ' A null product throws. Otherwise each property becomes one CLS_FieldValues entry
            ' holding the column name, the value and the FieldType tag that InsertinBook receives
            ' with it.
            If Product IsNot Nothing Then
                ' This local is named Fields and hides the Fields constants inside the method,
                ' which is why the column names below are qualified as Constants.Fields.
                Dim Fields As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues) = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With Product
                    ' Id is not part of the insert list. Update, by contrast, sends it as its
                    ' first entry.
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.Name, .Name, ModEnums.FieldType.Texto))
                    ' Code is the one field tagged Clave. The other entries use Texto, Numero or
                    ' SiNo.
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.Code, .Code, ModEnums.FieldType.Clave))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.CategoryId, .CategoryId, ModEnums.FieldType.Numero))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.Description, .Description, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.Price, .Price, ModEnums.FieldType.Numero))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.Tax, .Tax, ModEnums.FieldType.Numero))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.CurrencyId, .CurrencyId, ModEnums.FieldType.Numero))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.AccountNumber, .AccountNumber, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.BarCode, .BarCode, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.MeasureUnit, .MeasureUnit, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.FactorConversion, .FactorConversion, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.ClaveIngrediente, .ClaveIngrediente, ModEnums.FieldType.Texto))
                    ' The price limits and IEPS go as Numero, in the same order Update uses, which
                    ' keeps the two lists easy to compare.
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.PrecioMinimo, .PrecioMinimo, ModEnums.FieldType.Numero))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.PrecioMaximo, .PrecioMaximo, ModEnums.FieldType.Numero))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.IEPS, .IEPS, ModEnums.FieldType.Numero))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.AfectaExistencia, .AfectaExistencia, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.ClaveProdServ, .ClaveProdServ, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.ClaveUnidad, .ClaveUnidad, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.Descuento, .Descuento, ModEnums.FieldType.Texto))
                    ' ValidaCtaContable is the one entry tagged SiNo.
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.ValidaCtaContable, .ValidaCtaContable, ModEnums.FieldType.SiNo))
                End With
                ' InsertinBook's result is returned unchanged. The doc comment states that a
                ' positive number means success, and the third argument is passed as Nothing.
                Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, Fields, Nothing, Me.ConnectionString)
            Else
                Throw New Exception("Couldn't create an Entity Object(CLS_ProductInfo)!")
            End If

        End Function

#End Region

#Region "*******Update*******"
        ''' <summary>
        ''' Actualiza Un Producto
        ''' </summary>
        ''' <param Name="Product">Producto Con La Información A Actualizar</param>
        ''' <returns>Número Positivo Si Proceso Correctamente</returns>
        ''' <remarks></remarks>
        Public Overridable Function Update(ByVal Product As CLS_ProductInfo) As Integer

            ' There is no null check on Product. A Nothing product fails at the first property
            ' read inside this Try and reaches the caller as the wrapped exception built in the
            ' Catch.
            Try

                Dim Fields As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues) = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                With Product
                    ' Id is sent both as a field entry and, below, as the record key argument.
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.Id, .Id, ModEnums.FieldType.Numero))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.Name, .Name, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.Code, .Code, ModEnums.FieldType.Clave))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.CategoryId, .CategoryId, ModEnums.FieldType.Numero))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.Description, .Description, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.Price, .Price, ModEnums.FieldType.Numero))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.Tax, .Tax, ModEnums.FieldType.Numero))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.CurrencyId, .CurrencyId, ModEnums.FieldType.Numero))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.AccountNumber, .AccountNumber, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.BarCode, .BarCode, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.MeasureUnit, .MeasureUnit, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.FactorConversion, .FactorConversion, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.ClaveIngrediente, .ClaveIngrediente, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.PrecioMinimo, .PrecioMinimo, ModEnums.FieldType.Numero))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.PrecioMaximo, .PrecioMaximo, ModEnums.FieldType.Numero))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.IEPS, .IEPS, ModEnums.FieldType.Numero))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.AfectaExistencia, .AfectaExistencia, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.ClaveProdServ, .ClaveProdServ, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.ClaveUnidad, .ClaveUnidad, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.Descuento, .Descuento, ModEnums.FieldType.Texto))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.ValidaCtaContable, .ValidaCtaContable, ModEnums.FieldType.SiNo))
                End With

                ' Math.Abs passes the magnitude of the id as the key, so Id -15 updates key 15
                ' while the field list still carries -15.
                Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, Fields, Nothing, Math.Abs(Product.Id), Me.ConnectionString)

            Catch ex As Exception
                ' Any failure, including one raised by UpdateinBook, becomes a message built from
                ' the error text. The message is written to the console and thrown as a new
                ' Exception that carries only that text, not the original exception.
                Dim Message As String = String.Format(MyBook_ProductCSVUpdateDoneWithError, ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function
#End Region

#Region "*******FindBy*******"

        ''' <summary>
        ''' Buscar Producto Exacto
        ''' </summary>
        ''' <param Name="Product">Pre Cargar El Producto A Buscar</param>
        ''' <returns>Lista De Productos Encontrados</returns>
        ''' <remarks></remarks>
        Public Function FindBy(ByVal Product As CLS_ProductInfo) As List(Of CLS_ProductInfo)

            ' Returns Nothing both when Product is Nothing and when no row matches, never an empty
            ' list, so callers must test for Nothing.
            Dim mListProducts As List(Of CLS_ProductInfo) = Nothing

            If Product IsNot Nothing Then

                Dim HeaderTableName As String
                ' The table name is resolved through Functions.GetHeaderTableName with this
                ' instance's connection string, whereas the single-record lookups go through
                ' CLS_MAESTRA.
                HeaderTableName = Functions.GetHeaderTableName(BookName, ConnectionString)
                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    Dim [Default] As CLS_ProductInfo = Nothing
                    ' A freshly constructed product is the baseline. Any property still equal to
                    ' its constructor value counts as unset and adds no condition.
                    [Default] = New CLS_ProductInfo()
                    Dim Filter As StringBuilder
                    Dim SQL As String

                    Filter = New StringBuilder()
                    With Product
                        If .Id <> [Default].Id Then
                            ' TextSearchIN is added only when the builder already holds a
                            ' condition, so the first condition has no leading joiner. For
                            ' example, with Name "tor" and Price 10 set, the filter is the Name
                            ' like-condition, TextSearchIN, the Price equals-condition, and then
                            ' TextSearchIN and CodeMyBehaviorFilter.
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            ' Id uses CodeFilterPattern, which takes only the value, while every
                            ' other condition also receives its column name.
                            Filter.AppendFormat(CodeFilterPattern, .Id)
                        End If

                        If .CategoryId <> [Default].CategoryId Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(EqualsFilterPattern, Fields.CategoryId, .CategoryId)
                        End If

                        ' String.Compare with ignoreCase True means a Code that differs from the
                        ' default only in letter case counts as unchanged and adds no filter.
                        If String.Compare(.Code, [Default].Code, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            ' Text values are escaped with sqlEscape before they go into a
                            ' pattern. Numeric values are formatted directly.
                            Filter.AppendFormat(LikeFilterPattern, Fields.Code, PROCNASA.Funciones.sqlEscape(.Code))
                        End If

                        If .CurrencyId <> [Default].CurrencyId Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.CurrencyId, .CurrencyId)
                        End If

                        If String.Compare(.Description, [Default].Description, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.Description, PROCNASA.Funciones.sqlEscape(.Description))
                        End If

                        If String.Compare(.Name, [Default].Name, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.Name, PROCNASA.Funciones.sqlEscape(.Name))
                        End If

                        ' Numeric properties are compared exactly, so any price different from the
                        ' default, however small the difference, adds an equals condition.
                        If .Price <> [Default].Price Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(EqualsFilterPattern, Fields.Price, .Price)
                        End If

                        If .Tax <> [Default].Tax Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(EqualsFilterPattern, Fields.Tax, .Tax)
                        End If

                        If String.Compare(.AccountNumber, [Default].AccountNumber, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.AccountNumber, PROCNASA.Funciones.sqlEscape(.AccountNumber))
                        End If

                        If String.Compare(.BarCode, [Default].BarCode, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.BarCode, PROCNASA.Funciones.sqlEscape(.BarCode))
                        End If

                        If String.Compare(.MeasureUnit, [Default].MeasureUnit, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.MeasureUnit, PROCNASA.Funciones.sqlEscape(.MeasureUnit))
                        End If

                        If String.Compare(.FactorConversion, [Default].FactorConversion, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.FactorConversion, PROCNASA.Funciones.sqlEscape(.FactorConversion))
                        End If

                        If String.Compare(.ClaveIngrediente, [Default].ClaveIngrediente, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.ClaveIngrediente, PROCNASA.Funciones.sqlEscape(.ClaveIngrediente))
                        End If

                        ' RFCProveedor and RazonSocialProveedor can be filtered on, even though
                        ' the row mapper does not fill them in the returned objects.
                        If String.Compare(.RFCProveedor, [Default].RFCProveedor, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.RFCProveedor, PROCNASA.Funciones.sqlEscape(.RFCProveedor))
                        End If

                        If String.Compare(.RazonSocialProveedor, [Default].RazonSocialProveedor, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.RazonSocialProveedor, PROCNASA.Funciones.sqlEscape(.RazonSocialProveedor))
                        End If

                        If .PrecioMinimo <> [Default].PrecioMinimo Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(EqualsFilterPattern, Fields.PrecioMinimo, .PrecioMinimo)
                        End If

                        If .PrecioMaximo <> [Default].PrecioMaximo Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(EqualsFilterPattern, Fields.PrecioMaximo, .PrecioMaximo)
                        End If

                        If .IEPS <> [Default].IEPS Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(EqualsFilterPattern, Fields.IEPS, .IEPS)
                        End If

                        ' AfectaExistencia is compared with <> and its value is escaped as text
                        ' before it goes into the equals pattern.
                        If .AfectaExistencia <> [Default].AfectaExistencia Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(EqualsFilterPattern, Fields.AfectaExistencia, PROCNASA.Funciones.sqlEscape(.AfectaExistencia))
                        End If
                    End With

                    ' CodeMyBehaviorFilter is always appended, so a product left entirely at
                    ' defaults still yields a non-empty filter. The joiner is added only when
                    ' other conditions come before it.
                    If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                    Filter.Append(CodeMyBehaviorFilter)
                    ' FindByQueryPattern receives the table, the filter and, third, the Name
                    ' column. FindByCodes passes the Code column in that third position.
                    SQL = String.Format(FindByQueryPattern, HeaderTableName, Filter, Fields.Name)

                    Dim Dt As DataTable = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)
                    If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                        Dim ListProducts As List(Of CLS_ProductInfo) = New List(Of CLS_ProductInfo)
                        ' Each row goes through the overridable mapper, so a subclass override of
                        ' it also shapes FindBy results.
                        For Each Row As DataRow In Dt.Rows
                            ListProducts.Add(Me.GetEntityObject(Row))
                        Next
                        mListProducts = ListProducts
                    End If

                Else
                    ' Raised when the header table name for the book cannot be resolved.
                    Throw New Exception(TheHeaderTableCantBeDisplayed)
                End If
            End If

            Return mListProducts

        End Function

        ''' <summary>
        ''' Buscar Productos Exactos Dentro De Una Transacción
        ''' </summary>
        ''' <param Name="Product">Pre Cargar El Producto A Buscar</param>
        ''' <returns>Lista De Productos Encontrados</returns>
        ''' <remarks></remarks>
        Public Function FindBy(ByVal Product As CLS_ProductInfo, ByVal Transaction As CLS_SqlCommandWithTransaction) As List(Of CLS_ProductInfo)

            ' Builds the same filter, in the same order, as the overload above. The table-name
            ' lookup and the query both run through the supplied transaction, so they see changes
            ' made earlier within it. ConnectionString is not used.
            Dim mListProducts As List(Of CLS_ProductInfo) = Nothing

            If Product IsNot Nothing Then

                Dim DAO As CLS_MAESTRA
                Dim HeaderTableName As String
                DAO = New CLS_MAESTRA()

                ' This CLS_MAESTRA gets no connection string. The lookup depends on the
                ' transaction passed along with the book name.
                HeaderTableName = DAO.GetHeaderTableName(BookName, Transaction)
                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    Dim [Default] As CLS_ProductInfo = Nothing
                    [Default] = New CLS_ProductInfo()
                    Dim Filter As StringBuilder
                    Dim SQL As String

                    Filter = New StringBuilder()
                    With Product
                        ' Each property is added under the same rule as before: only values
                        ' differing from the default instance become conditions, joined by
                        ' TextSearchIN.
                        If .Id <> [Default].Id Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(CodeFilterPattern, .Id)
                        End If

                        If .CategoryId <> [Default].CategoryId Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(EqualsFilterPattern, Fields.CategoryId, .CategoryId)
                        End If

                        ' Text comparisons here also ignore case, and the values are escaped
                        ' before being placed in the like pattern.
                        If String.Compare(.Code, [Default].Code, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.Code, PROCNASA.Funciones.sqlEscape(.Code))
                        End If

                        If .CurrencyId <> [Default].CurrencyId Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.CurrencyId, .CurrencyId)
                        End If

                        If String.Compare(.Description, [Default].Description, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.Description, PROCNASA.Funciones.sqlEscape(.Description))
                        End If

                        If String.Compare(.Name, [Default].Name, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.Name, PROCNASA.Funciones.sqlEscape(.Name))
                        End If

                        If .Price <> [Default].Price Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(EqualsFilterPattern, Fields.Price, .Price)
                        End If

                        If .Tax <> [Default].Tax Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(EqualsFilterPattern, Fields.Tax, .Tax)
                        End If


                        If String.Compare(.AccountNumber, [Default].AccountNumber, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.AccountNumber, PROCNASA.Funciones.sqlEscape(.AccountNumber))
                        End If

                        If String.Compare(.BarCode, [Default].BarCode, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.BarCode, PROCNASA.Funciones.sqlEscape(.BarCode))
                        End If

                        If String.Compare(.MeasureUnit, [Default].MeasureUnit, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.MeasureUnit, PROCNASA.Funciones.sqlEscape(.MeasureUnit))
                        End If

                        If String.Compare(.FactorConversion, [Default].FactorConversion, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.FactorConversion, PROCNASA.Funciones.sqlEscape(.FactorConversion))
                        End If

                        If String.Compare(.ClaveIngrediente, [Default].ClaveIngrediente, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.ClaveIngrediente, PROCNASA.Funciones.sqlEscape(.ClaveIngrediente))
                        End If

                        ' Supplier fields are filterable here too, mirroring the overload without
                        ' a transaction.
                        If String.Compare(.RFCProveedor, [Default].RFCProveedor, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.RFCProveedor, PROCNASA.Funciones.sqlEscape(.RFCProveedor))
                        End If

                        If String.Compare(.RazonSocialProveedor, [Default].RazonSocialProveedor, True) <> 0 Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(LikeFilterPattern, Fields.RazonSocialProveedor, PROCNASA.Funciones.sqlEscape(.RazonSocialProveedor))
                        End If

                        If .PrecioMinimo <> [Default].PrecioMinimo Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(EqualsFilterPattern, Fields.PrecioMinimo, .PrecioMinimo)
                        End If

                        If .PrecioMaximo <> [Default].PrecioMaximo Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(EqualsFilterPattern, Fields.PrecioMaximo, .PrecioMaximo)
                        End If

                        If .IEPS <> [Default].IEPS Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(EqualsFilterPattern, Fields.IEPS, .IEPS)
                        End If

                        If .AfectaExistencia <> [Default].AfectaExistencia Then
                            If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                            Filter.AppendFormat(EqualsFilterPattern, Fields.AfectaExistencia, PROCNASA.Funciones.sqlEscape(.AfectaExistencia))
                        End If
                    End With

                    ' As before, CodeMyBehaviorFilter closes every filter, so a query is never
                    ' sent without a condition.
                    If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                    Filter.Append(CodeMyBehaviorFilter)
                    SQL = String.Format(FindByQueryPattern, HeaderTableName, Filter, Fields.Name)

                    ' The query runs on the transaction's command rather than on a new connection.
                    Dim Dt As DataTable = Transaction.ExecuteDatable(SQL)
                    If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                        Dim ListProducts As List(Of CLS_ProductInfo) = New List(Of CLS_ProductInfo)
                        For Each Row As DataRow In Dt.Rows
                            ListProducts.Add(Me.GetEntityObject(Row))
                        Next
                        ' The list is assigned only when rows exist, so an empty result leaves the
                        ' return value as Nothing.
                        mListProducts = ListProducts
                    End If

                Else
                    ' Raised when the lookup made inside the transaction yields no table name.
                    Throw New Exception(TheHeaderTableCantBeDisplayed)
                End If
            End If

            Return mListProducts

        End Function

#End Region

#Region "*******GetReport*******"

        ''' <summary>
        ''' Returns product rows joined to their category and currency names, with column aliases in
        ''' Spanish for display. It returns Nothing when no rows exist.
        ''' </summary>
        Public Function GetReport() As DataTable

            Dim mTable As DataTable = Nothing

            ' Three table names are resolved, but only the product table's name is checked for
            ' emptiness. The category and currency names are joined into the statement as they
            ' come back.
            Dim HeaderTableName As String = Functions.GetHeaderTableName(BookName)
            Dim CategoriesTableName As String = Functions.GetHeaderTableName(CategoryDAO.BookName)
            Dim CurrencyTableName As String = Functions.GetHeaderTableName(CurrencyDAO.BookName)


            Dim DT As DataTable

            If Not String.IsNullOrEmpty(HeaderTableName) Then
                ' The select list uses literal column names such as YourBusiness_Id, Codigo and
                ' Descripcion rather than the Fields constants, so renaming a constant does not
                ' change this query.
                Dim SQL As String = String.Format("Select p.YourBusiness_Id as Id," _
                                                  & "p.Name as NOMBRE," _
                                                  & "p.codigo as CODIGO," _
                                                  & "Cat.Name as CATEGORIA," _
                                                  & "p.Descripcion as DESCRIPCIÓN," _
                                                  & "p.Precio as PRECIO," _
                                                  & "p.Impuesto as IMPUESTO," _
                                                  & "Cur.Name as MONEDA," _
                                                  & "p.NumeroCuenta as [CUENTA PRODUCTO]" _
                                                  , "YourBusiness_Id", Fields.Name, Fields.Code)
                ' Left outer joins keep products whose category or currency has no match, and for
                ' those rows CATEGORIA or MONEDA come back as DBNull. Rows are sorted by name,
                ' then by code.
                SQL &= String.Format(vbCrLf & "from {0} p" _
                                      & " left outer join " & CategoriesTableName & " Cat on p.YourCategory_Id=Cat.YourCategory_Id" _
                                      & " left outer join " & CurrencyTableName & " Cur on p.YourCurrency_Id=Cur.YourCurrency_Id" _
                                      & " order by p.Name,p.Codigo" _
                                      , HeaderTableName, Fields.Name, Fields.Code)
                DT = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)
                ' An empty result leaves mTable as Nothing rather than an empty table.
                If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then

                    mTable = DT
                End If

            Else
                ' Same error as in the other lookups when the product table name cannot be
                ' resolved.
                Throw New Exception(TheHeaderTableCantBeDisplayed)
            End If

            Return mTable
        End Function

#End Region


#Region "****GetSimpleHelpTable**** "
        ''' <summary>
        ''' Returns whatever ExecuteDatatable gives back, including an empty table. GetReport, by
        ''' contrast, turns an empty result into Nothing.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable

            'Detalles Del Producto A Traer
            Dim mTable As DataTable = Nothing
            ' Called unqualified with only the book name, so this lookup does not receive this
            ' instance's connection string.
            Dim HeaderTableName As String = GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                ' The help pattern receives, in order, the code, name and category id columns and
                ' then the table name.
                Dim SQL As String = String.Format(SimplePSAyudaPattern, New Object() {Fields.Code, Fields.Name, Fields.CategoryId, HeaderTableName})
                mTable = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)
            Else
                ' The message is filled with the book name, as in the single-record lookups.
                Throw New Exception(String.Format(TheHeaderTableCantBeDisplayed, BookName))
            End If
            Return mTable

        End Function


#End Region

#End Region

#Region "******Otros Métodos******"

        ''' <summary>
        ''' Always returns a list, empty when CodeList is Nothing or nothing matches. Each item
        ''' carries only its Code, read from the matching rows.
        ''' </summary>
        Public Function FindByCodes(ByVal CodeList As List(Of String)) As List(Of CLS_ProductInfo)

            Dim mWarehousePartitionList As List(Of CLS_ProductInfo) = Nothing
            Dim GroupCodes As List(Of CLS_ProductInfo) = New List(Of CLS_ProductInfo)

            If CodeList IsNot Nothing Then
                Dim HeaderTableName As String
                HeaderTableName = Functions.GetHeaderTableName(BookName, Me.ConnectionString)
                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    Dim [Default] As CLS_ProductInfo = New CLS_ProductInfo()
                    Dim Filter As StringBuilder = New StringBuilder()
                    Dim TextCodes As String = String.Empty
                    Dim SQL As String

                    ' Each code is escaped, wrapped by myFileFilterPattern and joined with ", ".
                    ' For the list A, B, that gives the wrapped A, then ", ", then the wrapped B.
                    For Each Item As String In CodeList
                        Item = String.Format(myFileFilterPattern, PROCNASA.Funciones.sqlEscape(Item))
                        ' The codes of the IN list are separated by commas (TextSearchIN joins
                        ' conditions).
                        TextCodes &= If(String.IsNullOrEmpty(TextCodes), Item, ", " & Item)
                    Next

                    ' An empty CodeList builds no IN condition, so the query is restricted only by
                    ' CodeMyBehaviorFilter and returns the code of every row that filter allows.
                    If Not String.IsNullOrEmpty(TextCodes) Then
                        Filter.AppendFormat(InFilterPattern, Fields.Code, TextCodes)
                    End If

                    If Filter.ToString().Trim() <> String.Empty Then Filter.Append(TextSearchIN)
                    Filter.Append(CodeMyBehaviorFilter)
                    ' Here the third pattern argument is the Code column, whereas FindBy passes
                    ' Name there.
                    SQL = String.Format(FindByQueryPattern, HeaderTableName, Filter, Fields.Code)

                    Dim Dt As DataTable = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)
                    If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                        For Each Row As DataRow In Dt.Rows
                            ' The code is taken straight from the column without the Trim the row
                            ' mapper applies, so any padding stored in the column is kept.
                            GroupCodes.Add(New CLS_ProductInfo() With {.Code = Row(Fields.Code)})
                        Next
                    End If
                Else
                    Throw New Exception(TheHeaderTableCantBeDisplayed)
                End If
            End If

            ' GroupCodes is created before any check, which is why even the Nothing-input path
            ' returns a list.
            mWarehousePartitionList = GroupCodes

            Return mWarehousePartitionList

        End Function


#End Region

#Region "******Indexes******"

        ''' <summary>
        ''' Creates two indexes on the product header table. The ConnectionString parameter hides
        ''' the property of the same name, so the statements run against the passed connection.
        ''' </summary>
        Public Function CreateIndexProductosNUM_DOCAndClave(ByVal ConnectionString As String) As Boolean

            Dim mIsOk As Boolean

            Try

                ' This CLS_MAESTRA receives the passed connection string but is not used
                ' afterwards. The table name comes from Functions.GetHeaderTableName with the book
                ' name alone.
                Dim DAO As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                DAO.ConnectionString = ConnectionString
                Dim TableName As String = Functions.GetHeaderTableName(BookName)

                Dim infoTmp As CLS_ProductInfo = New CLS_ProductInfo()

                If Not String.IsNullOrEmpty(TableName) Then
                    Dim sql As New StringBuilder()
                    ' Both statements go into one batch, one per line. The first indexes the
                    ' literal Codigo column, and the second is a composite index on the Id and
                    ' Code columns. Both index names are built from the table name, so running the
                    ' method a second time asks for names that already exist.
                    sql.AppendLine(String.Format("Create Index {0}_Indx_Clave on {0}(Codigo)", TableName))
                    sql.AppendLine(String.Format("CREATE INDEX {0}_Index_ClaveNumDoc on {0}({1},{2})", TableName, Fields.Id.ToString(), Fields.Code.ToString()))

                    ' The whole batch runs as a single non-query against the passed connection.
                    SqlHelper.ExecuteNonQuery(sql.ToString(), ConnectionString, 900)
                    ' Set only after the batch runs without error. When the table name is empty,
                    ' nothing is executed and the method returns False.
                    mIsOk = True
                End If

            Catch ex As Exception
                ' Any failure is replaced by a message that holds only the book name, so the
                ' database's own error text does not reach the caller.
                Throw New Exception(String.Format(ProductCSVIndexsUpdateDoneWithError, BookName))
            End Try


            Return mIsOk

        End Function

#End Region

    End Class
End Namespace

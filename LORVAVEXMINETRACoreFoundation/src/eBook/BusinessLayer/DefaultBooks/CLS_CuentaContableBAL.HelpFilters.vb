' Makes sure that lookup "help" definitions and their template filters exist for the
' accounting-account book, and returns the id of a record it finds or of one it saves. Each
' GetHelp_ method loads the book, searches CLS_HELP for a record with its own description, and
' returns the first match's Id. If there is no match, it fills the columns, table name, code and
' status, and calls its paired GetFilter_ method, so the filter is found or saved before the help
' record that stores its FilterId. Each GetFilter_ method works the same way on
' CLS_TemplateFilters: it searches by FilterDescription and returns the first FilterId, or builds
' detail rows and saves.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer.DefaultBooks
Partial Public Class CLS_CuentaContableBAL
    Inherits CLS_BaseDefaultBook

    Private dalProcess As CLS_CuentaContableDAL

    Public Shared Function GetHelp_Proveedores() As Integer
        Try
            Dim objBook As New CLS_Book
            Dim bookInfoList As CLS_BookInfo = objBook.GetBook(DefaultTemplates.BookNames.eCuentaContable)
            ' Id > 0 is the test for a stored book. A Nothing or non-positive book skips the whole
            ' block, so the function ends without a Return and yields Integer's default, 0.
            Dim state As Boolean = Not (bookInfoList Is Nothing) AndAlso bookInfoList.Id > 0
            If state Then

                Dim objHelp As New CLS_HELP
                ' Only Description is set at this point. FindBy receives this partly filled
                ' object, and the same object is later completed and saved when nothing is found.
                Dim oEstInfo As New CLS_TabEstInfo With
                {.Description = DefaultTemplates.BookDescriptions.eProveedor}
                Dim list As List(Of CLS_TabEstInfo) = objHelp.FindBy(oEstInfo)
                ' When several records share the description, only the first one in the list is
                ' used.
                Dim state2 As Boolean = list IsNot Nothing AndAlso list.Count > 0
                If state2 Then
                    Return list.Item(0).Id
                Else
                    ' The four Field and Header pairs use the same names. This exact column set is
                    ' repeated in every GetHelp_ method in this class.
                    With oEstInfo
                        .Field1 = "Proveedor_Id"
                        .Field2 = "Proveedor_Codigo"
                        .Field3 = "Proveedor_Nombre"
                        .Field4 = "CuentaId"

                        .Header1 = "Proveedor_Id"
                        .Header2 = "Proveedor_Codigo"
                        .Header3 = "Proveedor_Nombre"
                        .Header4 = "CuentaId"
                    End With

                    oEstInfo.TableName = bookInfoList.HeaderTableName
                    ' The code is derived from the book's Id. For example, a book with Id 12 gives
                    ' "BOOK_12".
                    oEstInfo.Code = "BOOK_" & bookInfoList.Id.ToString
                    oEstInfo.Status = CLS_TabEstInfo.eStatus.Active

                    ' The filter must exist before saving, because the help record stores its id.
                    ' GetFilter_CuentaContablesProveedores loads the book again itself.
                    oEstInfo.FilterId = GetFilter_CuentaContablesProveedores()
                    ' The value returned is whatever CLS_HELP.Save returns for the new record.
                    Return objHelp.Save(oEstInfo)
                End If


            End If

        Catch ex As Exception

            ' Any failure from lookup or save goes to the caller. Nothing is caught or recovered
            ' here.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the id of the supplier filter on the account book's template, creating the filter
    ''' with three detail rows when none has this description.
    ''' </summary>
    Public Shared Function GetFilter_CuentaContablesProveedores() As Integer
        Try
            Dim objBook As New CLS_Book
            Dim bookInfoList As CLS_BookInfo = objBook.GetBook(DefaultTemplates.BookNames.eCuentaContable)
            ' GetBook's result is expected to be non-Nothing, because TemplateId is read here
            ' before any check.
            Dim TemplateId As Integer = bookInfoList.TemplateId

            Dim objHelp As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters
            ' The description is the search key. The same object becomes the record to save if the
            ' search finds nothing.
            objHelp.FilterDescription = "Filtros_CuentasContablesProveedores"

            Dim filterList As List(Of CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters) = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(objHelp)
            Dim state2 As Boolean = filterList IsNot Nothing AndAlso filterList.Count > 0
            If state2 Then
                Return filterList.Item(0).FilterId
            Else

                ' This sets again the description already assigned before the search, so the saved
                ' record carries the key that later calls look up.
                objHelp.FilterDescription = "Filtros_CuentasContablesProveedores"
                objHelp.TemplateId = TemplateId
                objHelp.FilterSelection = "Activos"

                ' Each detail row binds a query variable name to a field, with AND as the joining
                ' word, "=" as the operator and a default value. Rows are added in the order
                ' built.
                Dim oDetail As New CLS_TemplateFilters_Detail
                oDetail.VariableName = "@CuentaId"
                oDetail.Concatena = "AND"
                oDetail.FieldName = "CuentaId"
                oDetail.FieldDescription = "Condiciones"
                oDetail.FieldBookType = "cuenta_contable.Cuenta_Id"
                oDetail.SectionType = "Numericas"
                oDetail.Operator = "="
                oDetail.DefValue = "Cuenta_Id"

                ' A new list replaces any collection before the first Add, so the saved filter
                ' holds only the rows built below.
                objHelp.FilterCollection = New List(Of CLS_TemplateFilters_Detail)
                objHelp.FilterCollection.Add(oDetail)

                ' A new detail object is created for each row. Reusing the previous instance would
                ' put the same object into the list more than once.
                oDetail = New CLS_TemplateFilters_Detail
                oDetail.VariableName = "@Filter"
                oDetail.Concatena = "AND"
                oDetail.FieldName = "Filtro"
                oDetail.FieldDescription = "Filtros"
                oDetail.FieldBookType = "Descripcion"
                oDetail.SectionType = "Numericas"
                oDetail.Operator = "="
                oDetail.DefValue = "Descripcion"
                objHelp.FilterCollection.Add(oDetail)

                ' This third row is keyed by @Proveedor_Codigo but names Proveedor_Nombre as its
                ' field, with a default value of proveedor.Proveedor_Codigo.
                oDetail = New CLS_TemplateFilters_Detail
                oDetail.VariableName = "@Proveedor_Codigo"
                oDetail.Concatena = "AND"
                oDetail.FieldName = "Proveedor_Nombre"
                oDetail.FieldDescription = "Proveedor_Codigo"
                oDetail.FieldBookType = "cuenta_contable.Cuenta_Id"
                oDetail.SectionType = "Numericas"
                oDetail.Operator = "="
                oDetail.DefValue = "proveedor.Proveedor_Codigo"
                objHelp.FilterCollection.Add(oDetail)

                ' This is an instance Save with no argument, unlike CLS_HELP.Save(oEstInfo). Its
                ' return value is passed back as the filter id.
                Return objHelp.Save
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Same flow as GetHelp_Proveedores, but keyed on the client description and paired with the
    ''' client filter. The column set is the same as the supplier help.
    ''' </summary>
    Public Shared Function GetHelp_Clientes() As Integer
        Try
            Dim objBook As New CLS_Book
            Dim bookInfoList As CLS_BookInfo = objBook.GetBook(DefaultTemplates.BookNames.eCuentaContable)
            ' A missing book or an Id of 0 or less leads to a return value of 0, as in the
            ' supplier method.
            Dim state As Boolean = Not (bookInfoList Is Nothing) AndAlso bookInfoList.Id > 0
            If state Then

                Dim objHelp As New CLS_HELP
                Dim oEstInfo As New CLS_TabEstInfo With
                {.Description = DefaultTemplates.BookDescriptions.eCliente}
                ' The search is by the client description alone, and the first match wins.
                Dim list As List(Of CLS_TabEstInfo) = objHelp.FindBy(oEstInfo)
                Dim state2 As Boolean = list IsNot Nothing AndAlso list.Count > 0
                If state2 Then
                    Return list.Item(0).Id
                Else
                    With oEstInfo
                        .Field1 = "Proveedor_Id"
                        .Field2 = "Proveedor_Codigo"
                        .Field3 = "Proveedor_Nombre"
                        .Field4 = "CuentaId"

                        .Header1 = "Proveedor_Id"
                        .Header2 = "Proveedor_Codigo"
                        .Header3 = "Proveedor_Nombre"
                        .Header4 = "CuentaId"
                    End With

                    oEstInfo.TableName = bookInfoList.HeaderTableName
                    ' For example, book Id 7 gives the code "BOOK_7".
                    oEstInfo.Code = "BOOK_" & bookInfoList.Id.ToString
                    oEstInfo.Status = CLS_TabEstInfo.eStatus.Active

                    ' The client filter is found or created before the help record is saved, so
                    ' FilterId points at a stored filter.
                    oEstInfo.FilterId = GetFilter_CuentaContablesClientes()
                    Return objHelp.Save(oEstInfo)
                End If


            End If

        Catch ex As Exception
            ' The exception is rethrown to the caller unchanged in type.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same structure as the supplier filter, with its own description. Reuse or creation of this
    ''' filter depends only on that description.
    ''' </summary>
    Public Shared Function GetFilter_CuentaContablesClientes() As Integer
        Try
            Dim objBook As New CLS_Book
            Dim bookInfoList As CLS_BookInfo = objBook.GetBook(DefaultTemplates.BookNames.eCuentaContable)
            ' The book is assumed to exist, because TemplateId is read directly.
            Dim TemplateId As Integer = bookInfoList.TemplateId

            Dim objHelp As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters
            objHelp.FilterDescription = "Filtros_CuentasContablesClientes"

            Dim filterList As List(Of CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters) = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(objHelp)
            Dim state2 As Boolean = filterList IsNot Nothing AndAlso filterList.Count > 0
            If state2 Then
                Return filterList.Item(0).FilterId
            Else

                objHelp.FilterDescription = "Filtros_CuentasContablesClientes"
                objHelp.TemplateId = TemplateId
                ' FilterSelection here is "Activas", while the supplier filter uses "Activos". It
                ' is only written when a new filter is created.
                objHelp.FilterSelection = "Activas"

                Dim oDetail As New CLS_TemplateFilters_Detail
                oDetail.VariableName = "@CuentaId"
                oDetail.Concatena = "AND"
                oDetail.FieldName = "CuentaId"
                oDetail.FieldDescription = "Condiciones"
                oDetail.FieldBookType = "cuenta_contable.Cuenta_Id"
                oDetail.SectionType = "Numericas"
                oDetail.Operator = "="
                oDetail.DefValue = "Cuenta_Id"

                ' A fresh list is started before the first row, so only the three rows below are
                ' saved.
                objHelp.FilterCollection = New List(Of CLS_TemplateFilters_Detail)
                objHelp.FilterCollection.Add(oDetail)

                oDetail = New CLS_TemplateFilters_Detail
                oDetail.VariableName = "@Filter"
                oDetail.Concatena = "AND"
                oDetail.FieldName = "Filtro"
                oDetail.FieldDescription = "Filtros"
                oDetail.FieldBookType = "Descripcion"
                oDetail.SectionType = "Numericas"
                oDetail.Operator = "="
                oDetail.DefValue = "Descripcion"
                objHelp.FilterCollection.Add(oDetail)

                ' This third row is the same as the supplier filter's: @Proveedor_Codigo against
                ' field Proveedor_Nombre.
                oDetail = New CLS_TemplateFilters_Detail
                oDetail.VariableName = "@Proveedor_Codigo"
                oDetail.Concatena = "AND"
                oDetail.FieldName = "Proveedor_Nombre"
                oDetail.FieldDescription = "Proveedor_Codigo"
                oDetail.FieldBookType = "cuenta_contable.Cuenta_Id"
                oDetail.SectionType = "Numericas"
                oDetail.Operator = "="
                oDetail.DefValue = "proveedor.Proveedor_Codigo"
                objHelp.FilterCollection.Add(oDetail)



                ' The result of Save on the filter object is returned as its id.
                Return objHelp.Save
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Gets or creates the level-8 account help for the default account book. Its filter comes from
    ''' the shared GetFilter_CuentaNivel8.
    ''' </summary>
    Public Shared Function GetHelp_CuentaNivel8() As Integer
        Try
            Dim objBook As New CLS_Book
            Dim bookInfoList As CLS_BookInfo = objBook.GetBook(DefaultTemplates.BookNames.eCuentaContable)
            ' A book with a non-positive Id counts as absent, and the function falls through to
            ' return 0.
            Dim state As Boolean = Not (bookInfoList Is Nothing) AndAlso bookInfoList.Id > 0
            If state Then

                Dim objHelp As New CLS_HELP
                Dim oEstInfo As New CLS_TabEstInfo With
                {.Description = DefaultTemplates.BookDescriptions.eCuentasNivel8}
                ' The search key is the fixed level-8 description. The first match's Id is
                ' returned as is.
                Dim list As List(Of CLS_TabEstInfo) = objHelp.FindBy(oEstInfo)
                Dim state2 As Boolean = list IsNot Nothing AndAlso list.Count > 0
                If state2 Then
                    Return list.Item(0).Id
                Else
                    With oEstInfo
                        .Field1 = "Proveedor_Id"
                        .Field2 = "Proveedor_Codigo"
                        .Field3 = "Proveedor_Nombre"
                        .Field4 = "CuentaId"

                        .Header1 = "Proveedor_Id"
                        .Header2 = "Proveedor_Codigo"
                        .Header3 = "Proveedor_Nombre"
                        .Header4 = "CuentaId"
                    End With

                    oEstInfo.TableName = bookInfoList.HeaderTableName
                    ' The code follows the same "BOOK_" plus book Id pattern as the other help
                    ' records.
                    oEstInfo.Code = "BOOK_" & bookInfoList.Id.ToString
                    oEstInfo.Status = CLS_TabEstInfo.eStatus.Active

                    ' Called with no argument, so this resolves to the Shared
                    ' GetFilter_CuentaNivel8 and not to the instance overload that takes a book
                    ' name.
                    oEstInfo.FilterId = GetFilter_CuentaNivel8()
                    Return objHelp.Save(oEstInfo)
                End If
            End If

        Catch ex As Exception

            Throw ex
        End Try
    End Function

    Public Shared Function GetFilter_CuentaNivel8() As Integer
        Try
            Dim objBook As New CLS_Book
            Dim bookInfoList As CLS_BookInfo = objBook.GetBook(DefaultTemplates.BookNames.eCuentaContable)
            ' TemplateId comes from the default account book and is stored only when a new filter
            ' is created.
            Dim TemplateId As Integer = bookInfoList.TemplateId

            Dim objHelp As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters
            objHelp.FilterDescription = "Filtros_CuentaNivel8"

            Dim filterList As List(Of CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters) = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(objHelp)
            Dim state2 As Boolean = filterList IsNot Nothing AndAlso filterList.Count > 0
            If state2 Then
                Return filterList.Item(0).FilterId
            Else

                objHelp.FilterDescription = "Filtros_CuentaNivel8"
                objHelp.TemplateId = TemplateId
                ' FilterSelection names its own condition set, separate from "Activos" and
                ' "Activas".
                objHelp.FilterSelection = "Condiciones_CuentaNivel8"

                Dim oDetail As New CLS_TemplateFilters_Detail
                oDetail.VariableName = "@CuentaId"
                oDetail.Concatena = "AND"
                oDetail.FieldName = "CuentaId"
                oDetail.FieldDescription = "Condiciones"
                oDetail.FieldBookType = "cuenta_contable.Cuenta_Id"
                oDetail.SectionType = "Numericas"
                oDetail.Operator = "="
                oDetail.DefValue = "Cuenta_Id"

                ' The collection holds exactly one row, the CuentaId condition.
                objHelp.FilterCollection = New List(Of CLS_TemplateFilters_Detail)
                objHelp.FilterCollection.Add(oDetail)

                ' An existing filter is never changed. Only the creation branch reaches Save.
                Return objHelp.Save
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Instance overload that works on any book named by the caller. The help description is
    ''' formatted from eHelpBy with that name, so each book gets its own help record.
    ''' </summary>
    Public Function GetHelp_CuentaNivel8(ByVal BookNames As String) As Integer
        Try
            Dim objBook As New CLS_Book
            ' The book is looked up by the name passed in. A name that resolves to nothing, or to
            ' Id 0, makes the function return 0.
            Dim bookInfoList As CLS_BookInfo = objBook.GetBook(BookNames)
            Dim state As Boolean = Not (bookInfoList Is Nothing) AndAlso bookInfoList.Id > 0
            If state Then

                Dim objHelp As New CLS_HELP
                Dim oEstInfo As New CLS_TabEstInfo With
                {.Description = String.Format(DefaultTemplates.BookDescriptions.eHelpBy, BookNames)}
                Dim list As List(Of CLS_TabEstInfo) = objHelp.FindBy(oEstInfo)
                Dim state2 As Boolean = list IsNot Nothing AndAlso list.Count > 0
                If state2 Then
                    Return list.Item(0).Id
                Else
                    With oEstInfo
                        .Field1 = "Proveedor_Id"
                        .Field2 = "Proveedor_Codigo"
                        .Field3 = "Proveedor_Nombre"
                        .Field4 = "CuentaId"

                        .Header1 = "Proveedor_Id"
                        .Header2 = "Proveedor_Codigo"
                        .Header3 = "Proveedor_Nombre"
                        .Header4 = "CuentaId"
                    End With

                    oEstInfo.TableName = bookInfoList.HeaderTableName
                    ' Code and table name come from the book passed in, not from the default
                    ' account book.
                    oEstInfo.Code = "BOOK_" & bookInfoList.Id.ToString
                    oEstInfo.Status = CLS_TabEstInfo.eStatus.Active

                    ' Passing BookNames selects the instance GetFilter_CuentaNivel8(String)
                    ' overload.
                    oEstInfo.FilterId = GetFilter_CuentaNivel8(BookNames)
                    Return objHelp.Save(oEstInfo)
                End If


            End If

        Catch ex As Exception

            ' The exception is passed on to the caller.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Instance overload that takes its TemplateId from the named book.
    ''' </summary>
    Public Function GetFilter_CuentaNivel8(ByVal BookName As String) As Integer
        Try
            Dim objBook As New CLS_Book
            ' The named book must resolve, because its TemplateId is read without a check.
            Dim bookInfoList As CLS_BookInfo = objBook.GetBook(BookName)
            Dim TemplateId As Integer = bookInfoList.TemplateId

            Dim objHelp As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters
            ' The description does not include BookName, so the key is the same one the Shared
            ' GetFilter_CuentaNivel8 uses. Whichever call saves this filter first supplies the
            ' FilterId that both variants then return.
            objHelp.FilterDescription = "Filtros_CuentaNivel8"

            Dim filterList As List(Of CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters) = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(objHelp)
            Dim state2 As Boolean = filterList IsNot Nothing AndAlso filterList.Count > 0
            If state2 Then
                Return filterList.Item(0).FilterId
            Else

                objHelp.FilterDescription = "Filtros_CuentaNivel8"
                ' The named book's TemplateId is used only when no filter with this description
                ' exists yet.
                objHelp.TemplateId = TemplateId
                objHelp.FilterSelection = "Condiciones_CuentaNivel8"

                Dim oDetail As New CLS_TemplateFilters_Detail
                oDetail.VariableName = "@CuentaId"
                oDetail.Concatena = "AND"
                oDetail.FieldName = "CuentaId"
                oDetail.FieldDescription = "Condiciones"
                oDetail.FieldBookType = "cuenta_contable.Cuenta_Id"
                oDetail.SectionType = "Numericas"
                oDetail.Operator = "="
                oDetail.DefValue = "Cuenta_Id"

                ' As in the Shared version, the filter has a single CuentaId row.
                objHelp.FilterCollection = New List(Of CLS_TemplateFilters_Detail)
                objHelp.FilterCollection.Add(oDetail)

                ' Returns the id reported by Save for the new filter.
                Return objHelp.Save
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Gets or creates the capital-accounts level-8 help on the default account book, paired with
    ''' GetFilter_CuentasCapitalNivel8.
    ''' </summary>
    Public Shared Function GetHelp_CuentasCapitalNivel8() As Integer
        Try
            Dim objBook As New CLS_Book
            Dim bookInfoList As CLS_BookInfo = objBook.GetBook(DefaultTemplates.BookNames.eCuentaContable)
            ' The same book-exists test as the other help methods. If it fails, the result is 0.
            Dim state As Boolean = Not (bookInfoList Is Nothing) AndAlso bookInfoList.Id > 0
            If state Then

                Dim objHelp As New CLS_HELP
                Dim oEstInfo As New CLS_TabEstInfo With
                {.Description = DefaultTemplates.BookDescriptions.eCuentasCapitalNivel8}
                ' The lookup is by the capital level-8 description, and the first match's Id is
                ' returned.
                Dim list As List(Of CLS_TabEstInfo) = objHelp.FindBy(oEstInfo)
                Dim state2 As Boolean = list IsNot Nothing AndAlso list.Count > 0
                If state2 Then
                    Return list.Item(0).Id
                Else
                    With oEstInfo
                        .Field1 = "Proveedor_Id"
                        .Field2 = "Proveedor_Codigo"
                        .Field3 = "Proveedor_Nombre"
                        .Field4 = "CuentaId"

                        .Header1 = "Proveedor_Id"
                        .Header2 = "Proveedor_Codigo"
                        .Header3 = "Proveedor_Nombre"
                        .Header4 = "CuentaId"
                    End With

                    oEstInfo.TableName = bookInfoList.HeaderTableName
                    oEstInfo.Code = "BOOK_" & bookInfoList.Id.ToString
                    oEstInfo.Status = CLS_TabEstInfo.eStatus.Active

                    ' The filter is resolved before Save, so the help record's FilterId refers to
                    ' a stored or newly saved filter.
                    oEstInfo.FilterId = GetFilter_CuentasCapitalNivel8()
                    Return objHelp.Save(oEstInfo)
                End If
            End If

        Catch ex As Exception

            ' The exception is rethrown without further handling.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same get-or-create flow, with its own description and two detail rows.
    ''' </summary>
    Public Shared Function GetFilter_CuentasCapitalNivel8() As Integer
        Try
            Dim objBook As New CLS_Book
            Dim bookInfoList As CLS_BookInfo = objBook.GetBook(DefaultTemplates.BookNames.eCuentaContable)
            Dim TemplateId As Integer = bookInfoList.TemplateId
            Dim objHelp As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters
            ' The description is both the search key and the stored description of a newly created
            ' filter.
            objHelp.FilterDescription = "Filtros_CuentasCapitalNivel8"

            Dim filterList As List(Of CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters) = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(objHelp)
            Dim state2 As Boolean = filterList IsNot Nothing AndAlso filterList.Count > 0
            If state2 Then
                Return filterList.Item(0).FilterId
            Else

                objHelp.FilterDescription = "Filtros_CuentasCapitalNivel8"
                objHelp.TemplateId = TemplateId
                ' FilterSelection gets a capital-specific condition name on creation.
                objHelp.FilterSelection = "Condiciones_CuentasCapitalNivel8"

                Dim oDetail As New CLS_TemplateFilters_Detail
                oDetail.VariableName = "@CuentaId"
                oDetail.Concatena = "AND"
                oDetail.FieldName = "CuentaId"
                oDetail.FieldDescription = "Condiciones"
                oDetail.FieldBookType = "cuenta_contable.Cuenta_Id"
                oDetail.SectionType = "Numericas"
                oDetail.Operator = "="
                oDetail.DefValue = "Cuenta_Id"

                ' The list starts empty, then holds the CuentaId row followed by the @Filter row.
                objHelp.FilterCollection = New List(Of CLS_TemplateFilters_Detail)
                objHelp.FilterCollection.Add(oDetail)

                ' This second row uses @Filter with field Proveedor_Nombre and book type
                ' cuenta_contable.Cuenta_Id. In the supplier and client filters, the @Filter row
                ' uses Filtro and Descripcion instead.
                oDetail = New CLS_TemplateFilters_Detail
                oDetail.VariableName = "@Filter"
                oDetail.Concatena = "AND"
                oDetail.FieldName = "Proveedor_Nombre"
                oDetail.FieldDescription = "Filtros"
                oDetail.FieldBookType = "cuenta_contable.Cuenta_Id"
                oDetail.SectionType = "Numericas"
                oDetail.Operator = "="
                oDetail.DefValue = "Descripcion"
                objHelp.FilterCollection.Add(oDetail)

                ' Saves the new filter and returns the id that Save gives back.
                Return objHelp.Save
            End If
        Catch ex As Exception
            ' The exception is passed on to the caller.
            Throw ex
        End Try
    End Function

End Class
End Namespace

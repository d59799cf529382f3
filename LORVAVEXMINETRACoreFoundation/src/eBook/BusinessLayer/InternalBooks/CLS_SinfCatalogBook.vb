Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' What the Sinf catalogue books (account types, months, years, search keys, movement types,
    ''' dashboard helps) share: their text fields, the seeding of their default rows and the help
    ''' that lists them. The books defined for their data layers take their fields from here too.
    ''' </summary>
    Friend Module CLS_SinfCatalogBook

        ''' <summary>One mandatory text field per name, in one column, in the header section.</summary>
        Friend Function TextFields(ByVal ParamArray FieldNames() As String) As CLS_Template_Field_Collection
            Return BookFields(FieldNames, New String() {})
        End Function

        ''' <summary>
        ''' The text fields (TEXTO, mandatory), then the number fields (NUMERO, whole numbers), the date
        ''' fields (FECHA) and the decimal fields (DECIMAL, amounts), in one column, in the header section.
        ''' </summary>
        Friend Function BookFields(ByVal TextNames() As String, ByVal NumberNames() As String, Optional ByVal DateNames() As String = Nothing, Optional ByVal DecimalNames() As String = Nothing) As CLS_Template_Field_Collection
            Dim result As New CLS_Template_Field_Collection
            Dim FieldNames() As String = TextNames.Concat(NumberNames).Concat(If(DateNames, New String() {})).ToArray()
            Dim FirstDecimal As Integer = FieldNames.Length
            FieldNames = FieldNames.Concat(If(DecimalNames, New String() {})).ToArray()
            For idx As Integer = 0 To FieldNames.Length - 1
                Dim fld As New CLS_Template_Fields
                With fld
                    .BaseField = idx + 1
                    .Coord_X = 5
                    .Coord_Y = 5 + 20 * idx
                    .Description = FieldNames(idx)
                    .FieldName = FieldNames(idx)
                    .FieldType = If(idx < TextNames.Length, "TEXTO", If(idx < TextNames.Length + NumberNames.Length, "NUMERO", If(idx < FirstDecimal, "FECHA", "DECIMAL")))
                    .isMandatory = idx < TextNames.Length
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4 * idx
                End With
                result.Add(fld)
            Next
            Return result
        End Function

        ''' <summary>
        ''' Adds to Fields, below a book's own fields, the optional columns (no base field) its data layer
        ''' writes and reads besides them; a name the book already has is left as it is.
        ''' </summary>
        Friend Function AddFields(ByVal Fields As CLS_Template_Field_Collection, ByVal TextNames() As String, ByVal NumberNames() As String, Optional ByVal DateNames() As String = Nothing, Optional ByVal DecimalNames() As String = Nothing) As CLS_Template_Field_Collection
            Dim Names As New List(Of String)
            For Each fld As CLS_Template_Fields In Fields
                Names.Add(fld.FieldName.Trim.ToUpper)
            Next
            For Each fld As CLS_Template_Fields In BookFields(TextNames, NumberNames, DateNames, DecimalNames)
                If Names.Contains(fld.FieldName.ToUpper) Then Continue For
                fld.BaseField = 0
                fld.isMandatory = False
                fld.Coord_Y += 20 * Fields.Count
                Fields.Add(fld)
            Next
            Return Fields
        End Function

        ''' <summary>
        ''' Adds the rows (each one value per column, in the order of Columns) when the book's header
        ''' table is empty; a book that holds any row is left as it is.
        ''' </summary>
        Friend Sub InsertDefaultRows(ByVal BookName As String, ByVal Columns() As String, ByVal Rows As IEnumerable(Of Object()))
            Try
                Dim ds As New CLS_BookDataset(BookName)
                If ds.HeaderTable IsNot Nothing AndAlso ds.HeaderTable.Rows.Count = 0 Then
                    For Each values In Rows
                        Dim row As DataRow = ds.HeaderTable.NewRow()
                        For idx As Integer = 0 To Columns.Length - 1
                            row(Columns(idx)) = values(idx)
                        Next
                        ds.HeaderTable.Rows.Add(row)
                    Next
                    ds.Update()
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al insertar los registros de {0}: {1}", BookName, ex.Message))
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Id of the help named HelpName over the book's header table (KeyField, then NameField),
        ''' created when no help of that name exists. 0 when the book does not exist.
        ''' </summary>
        Friend Function GetOrCreateHelp(ByVal BookName As String, ByVal HelpName As String, ByVal KeyField As String, ByVal NameField As String) As Integer
            Dim objBook As New CLS_Book
            Dim bookInfo As CLS_BookInfo = objBook.GetBook(BookName)
            If bookInfo Is Nothing OrElse bookInfo.Id <= 0 Then Return 0
            Dim objHelp As New CLS_HELP
            Dim oEstInfo As New CLS_TabEstInfo With {.Description = HelpName}
            Dim list As List(Of CLS_TabEstInfo) = objHelp.FindBy(oEstInfo)
            If list IsNot Nothing AndAlso list.Count > 0 Then Return list.Item(0).Id
            With oEstInfo
                .Field1 = KeyField
                .Field2 = NameField
                .Header1 = KeyField
                .Header2 = NameField
                .TableName = bookInfo.HeaderTableName
                .Code = "BOOK_" & bookInfo.Id.ToString
                .Status = CLS_TabEstInfo.eStatus.Active
            End With
            Return objHelp.Save(oEstInfo)
        End Function
    End Module
End Namespace

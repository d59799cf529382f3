' Holds template field objects in an ordered, index-addressable list and offers lookups, filters
' and ordering over them, plus shared loaders that build a collection for a template id. The
' loaders fill three query objects, read matching rows from three data sources in a fixed order
' and convert each row into a CLS_Template_Fields. getTemplateFields keeps only the first field
' seen per name, while getTemplateFields_SimpleHelp keeps all of them. Names are compared trimmed
' and upper-cased throughout, and the filters and sorts return Nothing for an empty source. Most
' methods log a failure to the console and raise it again, usually as a new exception built from
' the message; the + operator instead returns Nothing.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Namespace eBook.BusinessLayer
Public Class CLS_Template_Field_Collection
    Implements ICollection
#Region " Declarations"
    ''' <summary>
    ''' Backing store is an untyped ArrayList, so Item and the loops cast elements to
    ''' CLS_Template_Fields, and Add accepts Nothing, which is why several filters check each
    ''' element for Nothing.
    ''' </summary>
    Private m_Fields As New ArrayList()

#End Region
#Region " Interfaces Publicas "
    ''' <summary>
    ''' Casts the stored element on read; an index outside 0 to Count-1 makes the ArrayList throw
    ''' ArgumentOutOfRangeException, and assigning Nothing is accepted.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As CLS_Template_Fields
        Get
            Return CType(m_Fields(index), CLS_Template_Fields)
        End Get
        Set(ByVal value As CLS_Template_Fields)
            m_Fields(index) = value
        End Set
    End Property
#End Region
#Region " Properties "
    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return m_Fields.Count
        End Get
    End Property
    ''' <summary>
    ''' Reports False because no member takes a lock; SyncRoot hands back the instance itself for
    ''' callers that synchronize externally.
    ''' </summary>
    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Return Me
        End Get
    End Property
#End Region
#Region " Methods "
    ''' <summary>
    ''' Appends at the end without checking for Nothing or duplicates; only the loaders guard
    ''' against repeated names, through Contains.
    ''' </summary>
    Public Sub Add(ByVal Field As CLS_Template_Fields)
        m_Fields.Add(Field)
    End Sub
    ''' <summary>
    ''' Removes only the first element equal to Field under Equals; a field that is not held leaves
    ''' the list unchanged.
    ''' </summary>
    Public Sub Remove(ByVal Field As CLS_Template_Fields)
        m_Fields.Remove(Field)
    End Sub
    Public Sub RemoveAt(ByVal index As Integer)
        m_Fields.RemoveAt(index)
    End Sub
    Public Sub Clear()
        Me.m_Fields.Clear()
    End Sub
    ''' <summary>
    ''' Compares by Equals, not by name, and returns -1 when the field is not held.
    ''' </summary>
    Public Function IndexOf(ByVal Field As CLS_Template_Fields) As Integer
        Return m_Fields.IndexOf(Field)
    End Function
    ''' <summary>
    ''' Writes elements one by one starting at index, so the target needs Count free slots from
    ''' index onward and an element type that accepts CLS_Template_Fields; SetValue throws
    ''' otherwise, possibly after earlier slots were already written.
    ''' </summary>
    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        For Each dato As Object In m_Fields
            array.SetValue(dato, index)
            index += 1
        Next
    End Sub
    ''' <summary>
    ''' Hands out the ArrayList's own enumerator, so adding or removing elements during a For Each
    ''' over this collection makes the enumeration throw.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return m_Fields.GetEnumerator
    End Function
    ''' <summary>
    ''' Matches by name only, ignoring SectionType, after trimming and upper-casing both sides; for
    ''' example a stored " total " matches "TOTAL". Null entries are skipped and the loop stops at
    ''' the first hit. The loaders rely on this to drop repeated names.
    ''' </summary>
    Public Function Contains(ByVal FieldName As String) As Boolean
        Dim result As Boolean = False
        Try
            Dim Has_Elements As Boolean = (Not Me.m_Fields Is Nothing) AndAlso Me.m_Fields.Count > 0
            If Has_Elements Then
                For Each field As CLS_Template_Fields In Me.m_Fields
                    If field IsNot Nothing AndAlso field.FieldName.Trim().ToUpper() = FieldName.Trim().ToUpper() Then
                        result = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Console.WriteLine("Error al intentar cargar verificar la existencia de un campo en la coleccion: " & ex.Message)
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Distinguishes two empty outcomes: an empty source yields Nothing, while a non-empty source
    ''' with no IsEmail fields yields an empty collection, so three fields none flagged IsEmail give
    ''' Count 0. The returned collection holds the same field instances as this one.
    ''' </summary>
    Public Function GetEmailFields() As CLS_Template_Field_Collection
        Dim list As CLS_Template_Field_Collection = Nothing
        Dim field As CLS_Template_Fields
        Dim collection As CLS_Template_Field_Collection = Nothing
        Try
            Dim Has_Fields As Boolean = (Me.Count > 0)
            If Has_Fields Then
                list = New CLS_Template_Field_Collection
                For Each field In Me
                    If Not field Is Nothing AndAlso field.IsEmail Then list.Add(field)
                Next
            End If
            collection = list
        Catch ex As Exception
            Console.WriteLine("Error al obtener los campos de correo electronico: " & ex.Message)
            Throw ex
        End Try
        Return collection
    End Function
    ''' <summary>
    ''' Converts each non-null field through GetEntityObject into a plain ArrayList in source order;
    ''' an empty collection returns Nothing, so callers check before iterating.
    ''' </summary>
    Friend Function getFieldsList() As ArrayList
        Dim result As ArrayList = Nothing
        Dim mgsError As String
        Dim Has_Elements As Boolean = Me.Count > 0
        If Has_Elements Then
            Try
                Dim lst As New ArrayList
                For Each field As CLS_Template_Fields In Me
                    If Not field Is Nothing Then
                        lst.Add(field.GetEntityObject())
                    End If
                Next
                result = lst
            Catch ex As Exception
                mgsError = "Error al intentar generar la estructura de claves: " & ex.Message
                Console.WriteLine(mgsError)
                Throw New Exception(mgsError)
            End Try
        End If
        Return result
    End Function
    ''' <summary>Funcion buscadora de campos en la coleccion de plantillas virtuales</summary>
    ''' <param name="FieldName">Nombre del campo buscado</param>
    ''' <param name="SectionType">Tipo de seccion</param>
    Public Function GetField(ByVal FieldName As String, ByVal SectionType As Char) As CLS_Template_Fields
        ' Returns the first field whose trimmed, upper-cased name equals FieldName and whose
        ' SectionType equals the given character, or Nothing when none matches or the collection
        ' is empty. Unlike Contains, the section must match too, so one name used in two sections
        ' can be told apart.
        Dim msgError As String
        Dim result As CLS_Template_Fields = Nothing
        Try
            Dim has_Elements As Boolean = Me.Count > 0
            If has_Elements Then
                For Each _field As CLS_Template_Fields In Me.m_Fields
                    If _field.FieldName.Trim().ToUpper() = FieldName.Trim().ToUpper AndAlso _field.SectionType = SectionType Then
                        result = _field : Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            msgError = String.Format("Error al intentar buscar el campo en la coleccion: {0}", ex.Message)
            Console.WriteLine(msgError)
            Throw New Exception(msgError)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Selects by exact PageIndex; an empty source gives Nothing, otherwise a new collection of
    ''' shared references that may itself be empty.
    ''' </summary>
    Public Function GetPageFields(ByVal PageIndex As Integer) As CLS_Template_Field_Collection
        Dim result As CLS_Template_Field_Collection = Nothing
        Dim mgsError As String
        Dim Has_Elements As Boolean = (Not Me.m_Fields Is Nothing) AndAlso Me.m_Fields.Count > 0
        If Has_Elements Then
            Try
                Dim lst As New CLS_Template_Field_Collection
                For Each field As CLS_Template_Fields In Me.m_Fields
                    If field.PageIndex = PageIndex Then lst.Add(field)
                Next
                result = lst
            Catch ex As Exception
                mgsError = String.Format("Error al intentar cargar los campos del catalogo: {0}", ex.Message)
                Console.WriteLine(mgsError)
                Throw New Exception(mgsError)
            End Try
        End If
        Return result
    End Function
    ''' <summary>Operador de suma</summary>
    ''' <param name="Fields1">First collection</param>
    ''' <param name="Fields2">Second collection</param>
    ''' <returns>a collection of CLS_Template_Fields</returns>
    Public Shared Operator +(ByVal Fields1 As CLS_Template_Field_Collection, ByVal Fields2 As CLS_Template_Field_Collection) As CLS_Template_Field_Collection
        ' When either side is Nothing or empty the other operand is returned as is, not copied, so
        ' the result can be Nothing (Nothing + Nothing) or the very same instance as one operand,
        ' and later edits to it change that operand. Only when both hold fields is a new
        ' collection built, Fields1's entries first and then Fields2's, dropping null entries and
        ' keeping duplicates.
        Dim Fields_Collection As New CLS_Template_Field_Collection
        Try
            If Fields1 Is Nothing OrElse Fields1.Count <= 0 Then
                Return Fields2
            Else
                If Fields2 Is Nothing OrElse Fields2.Count <= 0 Then
                    Return Fields1
                Else
                    For Each field As CLS_Template_Fields In Fields1
                        If Not field Is Nothing Then Fields_Collection.Add(field)
                    Next

                    For Each _field As CLS_Template_Fields In Fields2
                        If Not _field Is Nothing Then Fields_Collection.Add(_field)
                    Next

                    Return Fields_Collection
                End If
            End If
        Catch ex As Exception
            Console.WriteLine("Error al intentar unificar las colecciones: " & ex.Message)
            Return Nothing
        End Try
    End Operator
    ''' <summary>Function intended for retrieving the Fields of a specific template</summary>
    ''' <param name="TemplateId">Template Identifies</param>
    ''' <returns>a collection of template fields</returns>
    Public Shared Function getTemplateFields(ByVal TemplateId As Integer) As CLS_Template_Field_Collection
        ' Loads every section of a template: each of the three query objects carries only the
        ' template id, and the private overload performs the reads and the merge.
        Dim result As CLS_Template_Field_Collection
        Dim errorMessage As String
        Try
            Dim query_Grl_Fields As New CLS_DOC_GRL01
            query_Grl_Fields.Cve_Doc = TemplateId

            Dim query_Low_Field As New CLS_TemplateFieldInfo
            query_Low_Field.TemplateId = TemplateId

            Dim query_Num As New CLS_Doc_Num03 : query_Num.Cve_Doc = TemplateId
            result = getTemplateFields(query_Grl_Fields, query_Low_Field, query_Num)
        Catch ex As Exception
            errorMessage = String.Format("Error al intentar recuperar los campos de la plantilla: {0}", ex.Message)
            Console.WriteLine(errorMessage)
            Throw New Exception(errorMessage)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Same as the id-only overload but also restricts all three queries to one section; CChar
    ''' keeps only the first character of TipoSec.
    ''' </summary>
    Public Shared Function getTemplateFields(ByVal TemplateId As Integer, ByVal TipoSec As String) As CLS_Template_Field_Collection
        Dim result As CLS_Template_Field_Collection
        Dim errorMessage As String
        Try
            Dim query_Grl_Fields As New CLS_DOC_GRL01
            query_Grl_Fields.Cve_Doc = TemplateId
            query_Grl_Fields.Tipo_Sec = CChar(TipoSec)

            Dim query_Low_Field As New CLS_TemplateFieldInfo
            query_Low_Field.TemplateId = TemplateId
            query_Low_Field.SectionType = CChar(TipoSec)

            Dim query_Num As New CLS_Doc_Num03 : query_Num.Cve_Doc = TemplateId
            query_Num.Tipo_Sec = CChar(TipoSec)
            result = getTemplateFields(query_Grl_Fields, query_Low_Field, query_Num)
        Catch ex As Exception
            errorMessage = String.Format("Error al intentar recuperar los campos de la plantilla: {0}", ex.Message)
            Console.WriteLine(errorMessage)
            Throw New Exception(errorMessage)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Reads three sources in a fixed order, CLS_DOC_GRL01 rows, then CLS_TemplateFieldInfo rows
    ''' through a CLS_DOC_CVE02 reader, then CLS_Doc_Num03 rows, and appends each as a
    ''' CLS_Template_Fields unless Contains already finds its name. The order sets precedence: a
    ''' name present in the first and third source is kept only in its first-source form, and
    ''' repeats inside one source are dropped too. All three reads run before any merging, so one
    ''' failing read aborts the whole load. The result is never Nothing; with no rows it is empty.
    ''' </summary>
    Private Shared Function getTemplateFields(ByVal Query_Grl As CLS_DOC_GRL01, ByVal Query_Low As CLS_TemplateFieldInfo, ByVal Query_Num As CLS_Doc_Num03) As CLS_Template_Field_Collection
        Dim result As New CLS_Template_Field_Collection
        Dim has_elements As Boolean
        Try
            Dim Grl_Result() As CLS_DOC_GRL01 = CLS_DOC_GRL01.FindBy(Query_Grl)
            Dim Low_Reader As New CLS_DOC_CVE02
            Dim Low_Result As List(Of CLS_TemplateFieldInfo) = Low_Reader.FindBy(Query_Low)
            Dim Num_Fields_Result() As CLS_Doc_Num03 = CLS_Doc_Num03.FindBy(Query_Num)
            has_elements = (Not Grl_Result Is Nothing) AndAlso Grl_Result.Length > 0
            If has_elements Then
                For Each _field As CLS_DOC_GRL01 In Grl_Result
                    ' Names are trimmed here and again inside Contains, which also ignores case,
                    ' so " folio" and "FOLIO" count as the same field; each check walks the whole
                    ' result built so far.
                    Dim flag As Boolean = (Not result.Contains(_field.Nombre.Trim()))
                    If flag Then
                        result.Add(New CLS_Template_Fields(_field))
                    End If
                Next
            End If
            '''<remarks> Contamos los elementos </remarks>
            has_elements = (Not Low_Result Is Nothing) AndAlso Low_Result.Count > 0
            If has_elements Then
                For Each _Field As CLS_TemplateFieldInfo In Low_Result
                    Dim flag As Boolean = (Not result.Contains(_Field.FieldName.Trim()))
                    If flag Then
                        result.Add(New CLS_Template_Fields(_Field))
                    End If
                Next
            End If

            has_elements = (Not Num_Fields_Result Is Nothing) AndAlso Num_Fields_Result.Length > 0
            If has_elements Then
                For Each _numField As CLS_Doc_Num03 In Num_Fields_Result
                    Dim flag As Boolean = (Not result.Contains(_numField.Nombre.Trim()))
                    If flag Then
                        result.Add(New CLS_Template_Fields(_numField))
                    End If
                Next
            End If
            Return result
        Catch ex As Exception
            Dim msgError As String = String.Format("Error al intentar recuperar los campos de la plantilla: {0}", ex.Message)
            Console.WriteLine(msgError)
            Throw New Exception(msgError)
        End Try
    End Function
    ''' <summary>
    ''' Id-only entry point for the SimpleHelp load; the three queries carry the template id and no
    ''' section.
    ''' </summary>
    Public Shared Function getTemplateFields_SimpleHelp(ByVal TemplateId As Integer) As CLS_Template_Field_Collection
        Dim result As CLS_Template_Field_Collection
        Dim errorMessage As String
        Try
            Dim query_Grl_Fields As New CLS_DOC_GRL01
            query_Grl_Fields.Cve_Doc = TemplateId

            Dim query_Low_Field As New CLS_TemplateFieldInfo
            query_Low_Field.TemplateId = TemplateId

            Dim query_Num As New CLS_Doc_Num03 : query_Num.Cve_Doc = TemplateId
            result = getTemplateFields_SimpleHelp(query_Grl_Fields, query_Low_Field, query_Num)
        Catch ex As Exception
            errorMessage = String.Format("Error al intentar recuperar los campos de la plantilla: {0}", ex.Message)
            Console.WriteLine(errorMessage)
            Throw New Exception(errorMessage)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Section-restricted entry point; CChar keeps only the first character of Section for all
    ''' three queries.
    ''' </summary>
    Public Shared Function getTemplateFields_SimpleHelp(ByVal TemplateId As Integer, ByVal Section As String) As CLS_Template_Field_Collection
        Dim result As CLS_Template_Field_Collection
        Dim errorMessage As String
        Try
            Dim query_Grl_Fields As New CLS_DOC_GRL01
            query_Grl_Fields.Cve_Doc = TemplateId
            query_Grl_Fields.Tipo_Sec = CChar(Section)

            Dim query_Low_Field As New CLS_TemplateFieldInfo
            query_Low_Field.TemplateId = TemplateId
            query_Low_Field.SectionType = CChar(Section)

            Dim query_Num As New CLS_Doc_Num03 : query_Num.Cve_Doc = TemplateId
            query_Num.Tipo_Sec = CChar(Section)
            result = getTemplateFields_SimpleHelp(query_Grl_Fields, query_Low_Field, query_Num)
        Catch ex As Exception
            errorMessage = String.Format("Error al intentar recuperar los campos de la plantilla: {0}", ex.Message)
            Console.WriteLine(errorMessage)
            Throw New Exception(errorMessage)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Builds fields by copying properties directly instead of using the CLS_Template_Fields
    ''' constructors, and appends every row without checking names, so a name present in two
    ''' sources, or twice in one, appears more than once. Result order is first-source rows, then
    ''' second, then third; empty reads give an empty collection, never Nothing.
    ''' </summary>
    Private Shared Function getTemplateFields_SimpleHelp(ByVal Query_Grl As CLS_DOC_GRL01, ByVal Query_Low As CLS_TemplateFieldInfo, ByVal Query_Num As CLS_Doc_Num03) As CLS_Template_Field_Collection
        Dim result As New CLS_Template_Field_Collection
        Dim has_elements As Boolean
        Try
            Dim Grl_Result() As CLS_DOC_GRL01 = CLS_DOC_GRL01.SimpleHelp_FindBy(Query_Grl)
            Dim Low_Reader As New CLS_DOC_CVE02
            Dim Low_Result As List(Of CLS_TemplateFieldInfo) = Low_Reader.SimpleHelp_FindBy(Query_Low)
            Dim Num_Fields_Result() As CLS_Doc_Num03 = CLS_Doc_Num03.SimpleHelp_FindBy(Query_Num)
            has_elements = (Not Grl_Result Is Nothing) AndAlso Grl_Result.Length > 0
            If (has_elements) Then
                For Each _field As CLS_DOC_GRL01 In Grl_Result
                    Dim _templateField As New CLS_Template_Fields
                    With _templateField
                        .Id = _field.Id_Dato01
                        .Description = _field.Dato_Gen
                        .FieldName = _field.Nombre
                        ' F_Obs picks the type name: '1' DateTime, '2' Char, '3' Integer, and any
                        ' other character falls back to String.
                        Select Case _field.F_Obs
                            Case "1"c : .FieldType = "DateTime"
                            Case "2"c : .FieldType = "Char"
                            Case "3"c : .FieldType = "Integer"
                            Case Else : .FieldType = "String"
                        End Select
                        .SectionType = _field.Tipo_Sec
                        .TabIndex = _field.Idx_Tab
                        ' Any value other than "S" gives False.
                        .Multiple = IIf(_field.Multiple = "S", True, False)
                    End With
                    result.Add(_templateField)
                Next
            End If
            '''<remarks> Contamos los elementos </remarks>
            has_elements = (Not Low_Result Is Nothing) AndAlso Low_Result.Count > 0
            If has_elements Then
                For Each _Field As CLS_TemplateFieldInfo In Low_Result
                    Dim _templateField As New CLS_Template_Fields
                    With _templateField
                        .Id = _Field.Id
                        .Description = _Field.Description
                        .FieldName = _Field.FieldName
                        ' Second-source rows are typed String and marked not Multiple regardless
                        ' of their data.
                        .FieldType = "String"
                        .SectionType = _Field.SectionType
                        .TabIndex = _Field.TabIndex
                        .Multiple = False
                    End With
                    result.Add(_templateField)
                Next
            End If
            has_elements = (Not Num_Fields_Result Is Nothing) AndAlso Num_Fields_Result.Length > 0
            If has_elements Then
                For Each _numField As CLS_Doc_Num03 In Num_Fields_Result
                    Dim _templateField As New CLS_Template_Fields
                    With _templateField
                        .Id = _numField.Id_Num
                        .Description = _numField.Dato_Num
                        .FieldName = _numField.Nombre
                        ' Third-source rows are typed Integer and marked not Multiple regardless
                        ' of their data.
                        .FieldType = "Integer"
                        .SectionType = _numField.Tipo_Sec
                        .TabIndex = _numField.Idx_Tab
                        .Multiple = False
                    End With
                    result.Add(_templateField)
                Next
            End If
            Return result
        Catch ex As Exception
            Dim msgError As String = String.Format("Error al intentar recuperar los campos de la plantilla: {0}", ex.Message)
            Console.WriteLine(msgError)
            Throw New Exception(msgError)
        End Try
    End Function
    ''' <summary>
    ''' Orders by TabIndex through a DataTable: each field's name and TabIndex become a row, Select
    ''' sorts the rows ascending by IDX_TAB, and each sorted row is mapped back to a field instance
    ''' by name and TabIndex. Nothing or an empty input returns Nothing.
    ''' </summary>
    Public Shared Function SortFieldsByTabIndex(ByVal Fields As CLS_Template_Field_Collection) As CLS_Template_Field_Collection
        Dim result As CLS_Template_Field_Collection
        Dim msgError As String
        Dim Sorted_Fields_Collection As New CLS_Template_Field_Collection()
        Dim has_Elements As Boolean = Not Fields Is Nothing AndAlso Fields.Count > 0
        If has_Elements Then
            Try
                ' The table is local and discarded after sorting; it exists only so
                ' DataTable.Select can do the ordering.
                Dim Ordered_Table As New DataTable("SortedFields")
                Ordered_Table.Columns.Add("NOMBRE", GetType(String))
                Ordered_Table.Columns.Add("IDX_TAB", GetType(Integer))
                Dim _row As DataRow
                Dim _field As CLS_Template_Fields
                'definimos el orden
                For Each _field In Fields
                    _row = Ordered_Table.NewRow()
                    _row("NOMBRE") = _field.FieldName
                    _row("IDX_TAB") = _field.TabIndex
                    Ordered_Table.Rows.Add(_row)
                Next

                '''<remarks> Extraemos la lista de campos </remarks>
                Dim sortedFields() As DataRow = Ordered_Table.Select(String.Empty, "IDX_TAB ASC", DataViewRowState.CurrentRows)
                If sortedFields.Length > 0 Then
                    ' Records which input positions were already emitted, so fields sharing a name
                    ' and TabIndex are each placed once. Trace: input A(tab 2), B(tab 1), A(tab 2)
                    ' sorts to rows B1, A2, A2; the first A2 row takes position 0, the second
                    ' skips 0 and takes position 2, giving B, A, A with all three instances kept.
                    Dim usedPositions As New ArrayList()
                    For Each item As DataRow In sortedFields
                        Dim position As Integer = -1
                        For Each field As CLS_Template_Fields In Fields
                            position += 1
                            ' Name comparison ignores case and surrounding spaces; each sorted row
                            ' rescans the input from position 0 and takes the first unused field
                            ' with equal name and TabIndex.
                            If item("NOMBRE").ToString().Trim.ToUpper() = field.FieldName.Trim.ToUpper AndAlso item("IDX_TAB") = field.TabIndex AndAlso Not usedPositions.Contains(position) Then
                                usedPositions.Add(position)
                                Sorted_Fields_Collection.Add(field)
                                Exit For
                            End If
                        Next
                    Next
                End If
                result = Sorted_Fields_Collection
            Catch ex As Exception
                msgError = String.Format("Error al intentar Ordenar los campos por su indice de Tabulación: {0}", ex.Message)
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try
        Else
            result = Nothing
        End If
        Return result
    End Function

    ''' <summary>Funcion intended for retrieving The Fields relatives to a base one</summary>
    ''' <param name="Fields">Collection of fields </param>
    ''' <returns>a collection of CLS_Template_Fields</returns>
    Public Shared Function getBaseFields(ByVal Fields As CLS_Template_Field_Collection) As CLS_Template_Field_Collection
        ' Keeps only fields with BaseField greater than 0 and returns them ascending by BaseField;
        ' fields with BaseField 3, 0 and 1 yield the BaseField 1 field followed by the 3 one.
        ' Nothing or empty input returns Nothing, and so does input where no field qualifies, for
        ' example all at 0.
        Dim result, collection As CLS_Template_Field_Collection
        Dim msgError As String
        Dim sorted_table As DataTable
        Dim has_elements As Boolean = (Not Fields Is Nothing AndAlso Fields.Count > 0)
        If has_elements Then
            Try
                sorted_table = New DataTable
                sorted_table.Columns.Add("FIELD", GetType(CLS_Template_Fields))
                sorted_table.Columns.Add("BASE", GetType(Integer))
                Dim _row As DataRow
                Dim flag As Boolean
                For Each _field As CLS_Template_Fields In Fields
                    flag = (Not _field Is Nothing AndAlso _field.BaseField > 0)
                    If flag Then
                        _row = sorted_table.NewRow()
                        _row("FIELD") = _field
                        _row("BASE") = _field.BaseField
                        sorted_table.Rows.Add(_row)
                    End If
                Next

                ' With no qualifying field the table stays empty and control falls through to
                ' return Nothing.
                If sorted_table.Rows.Count > 0 Then
                    collection = New CLS_Template_Field_Collection
                    ' The FIELD column stores the field objects themselves, so the collection
                    ' receives the same instances; BASE exists only to drive this sort.
                    Dim sorted_fields() As DataRow = sorted_table.Select(String.Empty, "BASE ASC", DataViewRowState.CurrentRows)
                    If sorted_fields.Length > 0 Then
                        For Each _row In sorted_fields
                            If Not _row("FIELD") Is Nothing Then collection.Add(_row("FIELD"))
                        Next
                    End If
                    result = collection
                    Return result
                End If
            Catch ex As Exception
                msgError = String.Format("Error al intentar recuperar las relaciones entre los campos: {0}", ex.Message)
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try
        End If
        result = Nothing
        Return result
    End Function
    ''' <summary>Funcion intended for retrieving the Mandatory fields</summary>
    ''' <param name="Fields">Collection of Template Fieds</param>
    ''' <returns>A CLS_Template_Field_Collection</returns>
    Public Shared Function getMadatoryFields(ByVal Fields As CLS_Template_Field_Collection) As CLS_Template_Field_Collection
        ' Keeps fields whose isMandatory is True, returning Nothing for Nothing or empty input and
        ' also when none is mandatory, never an empty collection. The table has no sort column;
        ' Select with no arguments hands back the stored rows, so the result holds the same
        ' instances as the input.
        Dim result As CLS_Template_Field_Collection
        Dim msgError As String
        Dim table As DataTable
        Dim flag As Boolean
        Dim has_elements As Boolean = (Not Fields Is Nothing AndAlso Fields.Count > 0)
        If has_elements Then
            Try
                table = New DataTable
                table.Columns.Add("FIELD", GetType(CLS_Template_Fields))

                Dim Row As DataRow
                For Each _field As CLS_Template_Fields In Fields
                    flag = (Not _field Is Nothing AndAlso _field.isMandatory)
                    If flag Then
                        Row = table.NewRow()
                        Row("FIELD") = _field
                        table.Rows.Add(Row)
                    End If
                Next

                If table.Rows.Count > 0 Then
                    Dim collection As New CLS_Template_Field_Collection
                    Dim resultList() As DataRow = table.Select()
                    If resultList.Length > 0 Then
                        For Each _resultRow As DataRow In resultList
                            If Not _resultRow("FIELD") Is Nothing Then collection.Add(_resultRow("FIELD"))
                        Next
                    End If
                    result = collection
                    Return result
                End If
            Catch ex As Exception
                msgError = String.Format("Error al intentar recuperar las relaciones entre los campos: {0}", ex.Message)
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try
        End If
        result = Nothing
        Return result
    End Function
#End Region
End Class
End Namespace

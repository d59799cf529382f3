' Business rules for special-event records of an internal book. The class supplies the book's
' name, description and version, plus a fixed template of six header fields. It passes reads,
' searches and saves to the data-layer class of the same name. Save runs ValidateValues first and
' then inserts or updates depending on whether Id is 0. Save and ValidateValues both write any
' error to the console and throw a new Exception that wraps the original message.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks

    Public Class CLS_BookSpecialEvent
        Implements IInternalBook

        Public Const m_FixedTableName As Boolean = True

#Region "Interface Implementation"

        ''' <summary>
        ''' Each of the three identity strings is looked up through p.a with a fixed key every time
        ''' the property is read.
        ''' </summary>
        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return p.a(1344475696)
            End Get
        End Property

        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return p.a(1344475673)
            End Get
        End Property

#Region "Template management"

        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return p.a(1344476132)
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                ' Always True, so this book reports a fixed header table.
                Return True
            End Get
        End Property
        ''' <summary>
        ''' Each call builds a new collection of six header-section ("E") fields in one column at
        ''' X=5, with Y stepping by 20 from 5 to 105. TabIndex values 0, 4, 8, 12, 13, 14 set the
        ''' order. Only the first two fields set BaseField (1 and 2).
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct

            Dim lstCampos As CLS_Template_Field_Collection = Nothing
            Try
                lstCampos = New CLS_Template_Field_Collection


                ' The outer With stays bound to this first object. Later assignments write through
                ' fld explicitly or through their own With, so they reach the object fld currently
                ' points to.
                Dim fld As New CLS_Template_Fields
                With fld
                    fld.BaseField = 1
                    fld.Coord_X = 5
                    fld.Coord_Y = 5
                    fld.Description = p.a(1344476150)
                    fld.FieldName = p.a(1344427195)
                    fld.FieldType = p.a(1344421894)
                    fld.isMandatory = True
                    fld.Length = 50
                    fld.Letter = "C"
                    fld.Read_Only = False
                    fld.SectionType = "E"c
                    fld.TabIndex = 0
                    lstCampos.Add(fld)

                    'Ahora voy a almacenar el campo Descripcion 
                    fld = New CLS_Template_Fields
                    fld.BaseField = 2
                    fld.Coord_X = 5
                    fld.Coord_Y = 25
                    fld.Description = p.a(1344476096)
                    fld.FieldName = p.a(1344427933)
                    fld.FieldType = p.a(1344421894)
                    fld.isMandatory = False
                    fld.Length = 50
                    fld.Letter = "A"
                    fld.Read_Only = False
                    fld.SectionType = "E"c
                    fld.TabIndex = 4
                    lstCampos.Add(fld)

                    'Ahora voy a almacenar el campo TipodeEvento
                    fld = New CLS_Template_Fields
                    ' This nested With binds to the new object, so its dotted members no longer
                    ' refer to the first field.
                    With fld
                        .Coord_X = 5
                        .Coord_Y = 45
                        .Description = p.a(1344476115)
                        .FieldName = p.a(1344476065)
                        .FieldType = p.a(1344421894)
                        .isMandatory = True
                        .Length = 50
                        .Letter = "B"
                        .Read_Only = False
                        .SectionType = "E"c
                        .TabIndex = 8
                        lstCampos.Add(fld)
                    End With


                    'Ahora voy a almacenar el campo XSQL_Script_DB_Name 
                    fld = New CLS_Template_Fields
                    With fld
                        .Coord_X = 5
                        .Coord_Y = 65
                        .Description = p.a(1344476087)
                        .FieldName = p.a(1344476059)
                        ' The three script fields share a different FieldType key, have no Letter
                        ' and are optional. Length is 100 for the name and 400 for each script
                        ' body.
                        .FieldType = p.a(1344424361)
                        .isMandatory = False
                        .Length = 100
                        .Letter = String.Empty
                        .Read_Only = False
                        .SectionType = "E"c
                        .TabIndex = 12
                        lstCampos.Add(fld)
                    End With

                    'Ahora voy a almacenar el campo XSQL_Before_Del
                    fld = New CLS_Template_Fields
                    With fld
                        .Coord_X = 5
                        .Coord_Y = 85
                        .Description = p.a(1344476003)
                        .FieldName = p.a(1344475983)
                        .FieldType = p.a(1344424361)
                        .isMandatory = False
                        .Length = 400
                        .Letter = String.Empty
                        .Read_Only = False
                        .SectionType = "E"c
                        .TabIndex = 13
                        lstCampos.Add(fld)
                    End With

                    'Ahora voy a almacenar el campo XSQL_After_Del
                    fld = New CLS_Template_Fields
                    With fld
                        .Coord_X = 5
                        .Coord_Y = 105
                        .Description = p.a(1344475986)
                        .FieldName = p.a(1344475961)
                        .FieldType = p.a(1344424361)
                        .isMandatory = False
                        .Length = 400
                        .Letter = String.Empty
                        .Read_Only = False
                        .SectionType = "E"c
                        .TabIndex = 14
                        lstCampos.Add(fld)
                    End With
                End With
            Catch ex As Exception
                Dim strErr As String = String.Format(p.a(1344475917), Me.GetType.Name, ex.Message)
                Console.WriteLine(strErr)
                Throw ex
            End Try

            ' Reached only on success, because the Catch always rethrows, so the Nothing start
            ' value is never returned.
            Return lstCampos

        End Function
#End Region

#End Region

        Public Shared Function GetEntityObject(ByVal Id As Integer) As BookSpecialEventInfo
            Dim x As BookSpecialEventInfo = DataLayer.InternalBooks.CLS_BookSpecialEvent.GetEntityObject(Id)
            Return x
        End Function

        ''' <summary>
        ''' Returns Insert's result for a new record, or Update's result passed through CInt
        ''' otherwise. ValidateValues returns True or throws, so the Else branch runs only for
        ''' Nothing, and the function then returns the Integer default 0.
        ''' </summary>
        Public Shared Function Save(ByVal SpecialEventInfo As BookSpecialEventInfo) As Integer
            Try
                If Not SpecialEventInfo Is Nothing AndAlso _
                   CLS_BookSpecialEvent.ValidateValues(SpecialEventInfo) Then
                    If SpecialEventInfo.Id = 0 Then
                        Return DataLayer.InternalBooks.CLS_BookSpecialEvent.Insert(SpecialEventInfo)
                    Else
                        Return CInt(DataLayer.InternalBooks.CLS_BookSpecialEvent.Update(SpecialEventInfo))
                    End If
                Else
                    SpecialEventInfo = Nothing
                End If
            Catch ex As Exception
                ' A validation failure is formatted with this same key twice, once in
                ' ValidateValues and again here.
                Dim strErr As String = String.Format(p.a(1344475855), ex.Message)
                Console.WriteLine(strErr)
                Throw New Exception(strErr)
            End Try
        End Function

        ''' <summary>
        ''' Returns True or throws, never False. BookId must be positive, EventTypeId may be 0 but
        ''' not negative, and xBookDelegateName must be non-empty. For example, BookId = 0 throws at
        ''' the first check. A Nothing argument passes.
        ''' </summary>
        Private Shared Function ValidateValues(ByVal SpecialEventInfo As BookSpecialEventInfo) As Boolean
            Try
                If Not SpecialEventInfo Is Nothing Then
                    With SpecialEventInfo
                        If .BookId <= 0 Then Throw New Exception(p.a(1344475808))
                        If .EventTypeId < 0 Then Throw New Exception(p.a(1344475803))
                        If String.IsNullOrEmpty(.xBookDelegateName) Then Throw New Exception(p.a(1344475720))
                    End With
                End If
                Return True
            Catch ex As Exception
                Dim casterr As String = String.Format(p.a(1344475855), ex.Message)
                Console.WriteLine(casterr)
                Throw New Exception(casterr)
            End Try
        End Function

        ''' <summary>
        ''' Filtering is done entirely by the data layer from the fields set on the sample object.
        ''' </summary>
        Public Shared Function FindBy(ByVal SpecialEventInfo As BookSpecialEventInfo) As List(Of BookSpecialEventInfo)
            Return DataLayer.InternalBooks.CLS_BookSpecialEvent.FindBy(SpecialEventInfo)
        End Function

    End Class

End Namespace

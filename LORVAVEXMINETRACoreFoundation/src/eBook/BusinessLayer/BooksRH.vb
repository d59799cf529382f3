' Declares the field templates for six internal HR books. Each class inherits CLS_InternalBook and
' exposes its book name in two ways: as a shared function and as an instance property. Five of the
' six classes also expose it as a public constant. A shared GetTemplateFieldStruct builds a new
' CLS_Template_Field_Collection of CLS_Template_Fields, each carrying screen position, tab order,
' field name and type, length, a mandatory flag, Letter, Read_Only and SectionType. Fields are
' added in ascending TabIndex order, so collection order matches tab order. No state is kept
' between calls, no call order is required, and any failure while building is written to the
' console and rethrown.
Imports LORVAVEX.Tools.SearchTools

Namespace eBook.BusinessLayer

#Region "coleccion de Form. Academica"


    '''<summary>
    '''libro de Formación Académica
    '''</summary>
    Public Class CLS_RH_FORMACION_ACADEMICA
        Inherits CLS_InternalBook

        ''' <summary>
        ''' Being Shared, this lets callers get the book name without creating an instance. This
        ''' class has no m_BookName constant, so this function and BookName are the only sources of
        ''' the name. Both return the same literal, so change them together.
        ''' </summary>
        Public Shared Function getBookName() As String
            Return "RH_FormAcad_Sist"
        End Function

        ''' <summary>
        ''' Instance form of the same name that getBookName returns. Callers holding an object can
        ''' read it here without knowing the concrete class.
        ''' </summary>
        Public ReadOnly Property BookName() As String
            Get
                Return "RH_FormAcad_Sist"
            End Get
        End Property

        ''' <summary>
        ''' Builds twelve fields in two columns. Ten fields sit at Coord_X 5 with Coord_Y 5, 25, ...
        ''' 185, and two sit at Coord_X 305 with Coord_Y 5 and 25. TabIndex runs 0, 4, ... 44 across
        ''' both columns. Only the first three fields are mandatory.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            ' Stays Nothing until every field has been added. Because the Catch rethrows, the
            ' caller gets either the complete collection or an exception, never a partial list.
            Dim retorno As CLS_Template_Field_Collection = Nothing
            Dim temp As CLS_Template_Field_Collection
            ' Any exception from building or adding a field lands in the Catch below, which logs
            ' it before passing it on.
            Try
                ' A new collection is built on every call, so a caller that edits the result does
                ' not change what later callers receive.
                temp = New CLS_Template_Field_Collection
                ' Each field object is configured through With and then added. Every property the
                ' template uses is set explicitly instead of relying on defaults.
                Dim campo As New CLS_Template_Fields
                With campo
                    '====================================
                    .Coord_X = 5
                    ' Within a column, Coord_Y advances by 20 per field, so the nth field
                    ' (counting from 0) gets 5 + 20n. For example, campo4 is at 5 + 20 × 4 = 85.
                    .Coord_Y = 5
                    '====================================
                    .Description = "Título Obtenido"
                    .FieldName = "RH_FormAcad_TituloAdq"
                    .FieldType = CLS_FieldType.Varchar50
                    ' The first three fields (title, institution, study level) are the mandatory
                    ' ones in this book. From campo3 on, isMandatory is False.
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    ' TabIndex steps by 4 per field, giving field n the value 4n. Here n = 0;
                    ' campo9 gets 36 and campo11 gets 44.
                    .TabIndex = 0
                End With
                ' Added before campo1 so that collection order follows TabIndex order 0, 4, 8 and
                ' so on.
                temp.Add(campo)

                Dim campo1 As New CLS_Template_Fields
                With campo1
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 25
                    '====================================
                    .Description = "Universidad / Institución Académica"
                    .FieldName = "RH_FormAcad_Institucion"
                    .FieldType = CLS_FieldType.Varchar50
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    ' 4 × 1 = 4. This is the second stop in tab order, directly below the first
                    ' field at Coord_Y 25.
                    .TabIndex = 4
                End With
                temp.Add(campo1)

                Dim campo2 As New CLS_Template_Fields
                With campo2
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 45
                    '====================================
                    .Description = "Nivel de estudio"
                    .FieldName = "RH_FormAcad_NELab"
                    .FieldType = CLS_FieldType.Varchar50
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 8
                End With
                ' Last mandatory field. Everything added after this one may be left empty.
                temp.Add(campo2)

                ' First optional field of the first column, at Coord_Y 5 + 20 × 3 = 65 and
                ' TabIndex 12.
                Dim campo3 As New CLS_Template_Fields
                With campo3
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 65
                    '====================================
                    .Description = "Dirección postal"
                    .FieldName = "RH_FormAcad_DirPos"
                    .FieldType = CLS_FieldType.Float
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 12

                End With
                temp.Add(campo3)

                Dim campo4 As New CLS_Template_Fields
                With campo4
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 85
                    '====================================
                    .Description = "Hasta Ciclo/Grado"
                    .FieldName = "RH_FormAcad_Hasta"
                    .FieldType = CLS_FieldType.Varchar50
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 16
                End With
                temp.Add(campo4)

                Dim campo5 As New CLS_Template_Fields
                With campo5
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 105
                    '====================================
                    .Description = "Tipo de ciclo"
                    .FieldName = "Tipo de ciclo"
                    .FieldType = CLS_FieldType.Float
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 20

                End With
                temp.Add(campo5)

                Dim campo6 As New CLS_Template_Fields
                With campo6
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 125
                    '====================================
                    .Description = "Departamento"
                    .FieldName = "RH_FormAcad_Departamen_Id"
                    .FieldType = CLS_FieldType.Numeric
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 24

                End With
                temp.Add(campo6)

                Dim campo7 As New CLS_Template_Fields
                With campo7
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 145
                    '====================================
                    .Description = "Provincia"
                    .FieldName = "RH_FormAcad_Provincia_Id"
                    .FieldType = CLS_FieldType.Numeric
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 28

                End With
                temp.Add(campo7)

                Dim campo8 As New CLS_Template_Fields
                With campo8
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 165
                    '====================================
                    .Description = "País de Formación"
                    .FieldName = "RH_FormAcad_Pais_Id"
                    .FieldType = CLS_FieldType.Float
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 32

                End With
                ' Ninth field (n = 8) of the first column: Coord_Y 5 + 20 × 8 = 165 and TabIndex
                ' 32.
                temp.Add(campo8)

                Dim campo9 As New CLS_Template_Fields
                With campo9
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 185
                    '====================================
                    .Description = "Titulación Externa"
                    .FieldName = "RH_FormAcad_Titu_Ext"
                    .FieldType = CLS_FieldType.Varchar50
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 36

                End With
                ' campo9 closes the first column at Coord_Y 185, ten fields down from 5 in steps
                ' of 20.
                temp.Add(campo9)

                ' campo10 starts a second column 300 units to the right, with Coord_Y back at 5.
                ' Its TabIndex of 40 continues straight after campo9's 36, so tabbing runs down
                ' the whole left column before moving to the right one.
                Dim campo10 As New CLS_Template_Fields
                With campo10
                    '====================================
                    .Coord_X = 305
                    ' Same vertical start as the first field, which aligns the two column tops.
                    .Coord_Y = 5
                    '====================================
                    .Description = "Id"
                    .FieldName = "RH_FormAcad_Titu_Cat_ID"
                    .FieldType = CLS_FieldType.Float
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    ' 4 × 10 = 40. Field numbering for TabIndex continues across columns even
                    ' though Coord_Y restarts.
                    .TabIndex = 40

                End With
                temp.Add(campo10)

                Dim campo11 As New CLS_Template_Fields
                With campo11
                    '====================================
                    .Coord_X = 305
                    ' Second row of the right column, level with campo1 in the left column.
                    .Coord_Y = 25
                    '====================================
                    .Description = "Tipo de estudio"
                    .FieldName = "RH_FormAcad_Estudio_Id"
                    .FieldType = CLS_FieldType.Float
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    ' 4 × 11 = 44, the highest tab stop in this book.
                    .TabIndex = 44

                End With
                ' Last add. After this the collection holds twelve entries.
                temp.Add(campo11)

                ' Assigned only after every Add has succeeded, which is what keeps partial
                ' collections from being returned.
                retorno = temp


            Catch ex As Exception
                ' The message is prefixed with the class and method name so the console line
                ' identifies which book failed. The exception then goes on to the caller.
                Console.WriteLine("RH_FORMACION_ACADEMICA.GetTemplateFieldStruct:" & ex.Message)
                Throw ex
            End Try
            ' Reached only on success, because the Catch always rethrows.
            Return retorno
        End Function

    End Class

#End Region


#Region "libro RH_Giro_Sist"


    '''<summary>
    '''libro de RH_Giro_Sist
    '''</summary>
    Public Class CLS_RH_Giro
        Inherits CLS_InternalBook
        ''' <summary>
        ''' Same literal as getBookName and BookName. As a Const it can be used wherever a
        ''' compile-time constant is needed; keep all three in step.
        ''' </summary>
        Public Const m_BookName As String = "RH_Giro_Sist"

        ''' <summary>
        ''' Shared access to the book name. It returns the same text as m_BookName.
        ''' </summary>
        Public Shared Function getBookName() As String
            Return "RH_Giro_Sist"
        End Function

        ''' <summary>
        ''' Instance access to the same name, for code that holds a CLS_RH_Giro object.
        ''' </summary>
        Public ReadOnly Property BookName() As String
            Get
                Return "RH_Giro_Sist"
            End Get
        End Property

        ''' <summary>
        ''' Builds three fields in one column at Coord_X 5, with Coord_Y 5, 25, 45 and TabIndex 0,
        ''' 4, 8. Only the code field is mandatory.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Dim retorno As CLS_Template_Field_Collection = Nothing
            Dim temp As CLS_Template_Field_Collection
            Try
                ' A fresh collection per call, as in the other books here.
                temp = New CLS_Template_Field_Collection
                Dim campo As New CLS_Template_Fields
                With campo
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 5
                    '====================================
                    .Description = "Código"
                    .FieldName = "RH_Giro_Codigo"
                    .FieldType = CLS_FieldType.Varchar50
                    ' The code is the only required entry in this book. Description and the third
                    ' field are optional.
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 0
                End With
                temp.Add(campo)

                Dim campo1 As New CLS_Template_Fields
                With campo1
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 25
                    '====================================
                    .Description = "Descripción"
                    .FieldName = "RH_Giro_Desc"
                    .FieldType = CLS_FieldType.Float
                    .isMandatory = False
                    ' Allows 250 characters, against 50 for the code field above.
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 4
                End With
                temp.Add(campo1)
                ' Third field (n = 2): Coord_Y 5 + 20 × 2 = 45 and TabIndex 8.
                Dim campo2 As New CLS_Template_Fields
                With campo2
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 45
                    '====================================
                    .Description = "Profesión"
                    .FieldName = "Profesión"
                    ' Like campo1, this uses Length 250 and is optional.
                    .FieldType = CLS_FieldType.Float
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 8
                End With
                temp.Add(campo2)
                ' Set only after all three adds. On an exception the Catch rethrows before this is
                ' reached.
                retorno = temp


            Catch ex As Exception
                ' The log prefix uses the book name rather than the class name, unlike the first
                ' class in this file.
                Console.WriteLine("RH_Giro_Sist.GetTemplateFieldStruct:" & ex.Message)
                Throw ex
            End Try
            ' Returns the three-field collection. Failures never reach this line.
            Return retorno
        End Function

    End Class

#End Region

#Region "libro RH_HistAcad_Sist"


    '''<summary>
    '''libro de RH_HistAcad_Sist
    '''</summary>
    Public Class CLS_RH_HIST_ACADEMICO
        Inherits CLS_InternalBook
        ''' <summary>
        ''' Same literal as getBookName and BookName. Keep the three together if the name changes.
        ''' </summary>
        Public Const m_BookName As String = "RH_HistAcad_Sist"

        ''' <summary>
        ''' Shared accessor returning the same text as m_BookName.
        ''' </summary>
        Public Shared Function getBookName() As String
            Return "RH_HistAcad_Sist"
        End Function

        Public ReadOnly Property BookName() As String
            Get
                Return "RH_HistAcad_Sist"
            End Get
        End Property

        ''' <summary>
        ''' Builds four fields in one column at Coord_Y 5, 25, 45, 65 with TabIndex 0, 4, 8, 12. All
        ''' four are mandatory. Three of them reuse the FieldName and description pairs used in
        ''' CLS_RH_FORMACION_ACADEMICA.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Dim retorno As CLS_Template_Field_Collection = Nothing
            Dim temp As CLS_Template_Field_Collection
            Try
                ' New collection per call, so nothing is shared with other books that use the same
                ' field names.
                temp = New CLS_Template_Field_Collection
                Dim campo As New CLS_Template_Fields
                With campo
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 5
                    '====================================
                    .Description = "Título Obtenido"
                    .FieldName = "RH_FormAcad_TituloAdq"
                    .FieldType = CLS_FieldType.Varchar50
                    ' Mandatory here, as in CLS_RH_FORMACION_ACADEMICA.
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 0
                End With
                temp.Add(campo)
                Dim campo1 As New CLS_Template_Fields
                With campo1
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 25
                    '====================================
                    .Description = "Fecha de Obtención"
                    ' The date is held as a Varchar50 field, like the title above it.
                    .FieldName = "RH_FormAcad_Fecha_Obtencion"
                    .FieldType = CLS_FieldType.Varchar50
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 4
                End With
                temp.Add(campo1)
                Dim campo2 As New CLS_Template_Fields
                With campo2
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 45
                    '====================================
                    .Description = "Departamento"
                    .FieldName = "RH_FormAcad_Departamen_Id"
                    .FieldType = CLS_FieldType.Numeric
                    ' Department is mandatory in this book, while the same FieldName is optional
                    ' in CLS_RH_FORMACION_ACADEMICA and CLS_RH_HIST_ASOCIACIONES.
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    ' Third field: 4 × 2 = 8.
                    .TabIndex = 8

                End With
                temp.Add(campo2)
                Dim campo3 As New CLS_Template_Fields
                With campo3
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 65
                    '====================================
                    .Description = "Universidad / Institución Académica"
                    .FieldName = "RH_FormAcad_Institucion"
                    .FieldType = CLS_FieldType.Varchar50
                    ' Last field and last required field. It sits at Coord_Y 65, which is 5 + 20 ×
                    ' 3.
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 12
                End With
                temp.Add(campo3)
                ' Assigned only after the four adds succeed.
                retorno = temp


            Catch ex As Exception
                ' Logs with the book name as prefix, then rethrows so callers still see the
                ' failure.
                Console.WriteLine("RH_HistAcad_Sist.GetTemplateFieldStruct:" & ex.Message)
                Throw ex
            End Try
            ' Success path only. On failure the exception has already left the method.
            Return retorno
        End Function

    End Class

#End Region


#Region "libro RH_Asociaciones_Sist"


    '''<summary>
    '''libro de RH_Asociaciones_Sist
    '''</summary>
    Public Class CLS_RH_HIST_ASOCIACIONES
        Inherits CLS_InternalBook
        ''' <summary>
        ''' Same literal as getBookName and BookName.
        ''' </summary>
        Public Const m_BookName As String = "RH_Asociaciones_Sist"

        ''' <summary>
        ''' Shared accessor for the book name. It matches m_BookName.
        ''' </summary>
        Public Shared Function getBookName() As String
            Return "RH_Asociaciones_Sist"
        End Function

        Public ReadOnly Property BookName() As String
            Get
                Return "RH_Asociaciones_Sist"
            End Get
        End Property

        ''' <summary>
        ''' Builds seven fields in one column: Coord_Y from 5 to 125 in steps of 20, TabIndex from 0
        ''' to 24 in steps of 4. Only the first two fields are mandatory.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Dim retorno As CLS_Template_Field_Collection = Nothing
            Dim temp As CLS_Template_Field_Collection
            Try
                temp = New CLS_Template_Field_Collection
                Dim campo As New CLS_Template_Fields
                With campo
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 5
                    '====================================
                    .Description = "Título Obtenido"
                    .FieldName = "RH_FormAcad_TituloAdq"
                    .FieldType = CLS_FieldType.Varchar50
                    ' First of the two required fields, sharing its FieldName with the first field
                    ' of most books in this file.
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 0
                End With
                temp.Add(campo)
                Dim campo1 As New CLS_Template_Fields
                With campo1
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 25
                    '====================================
                    .Description = "Asociación"
                    .FieldName = "RH_HistLab_Calificacion"
                    .FieldType = CLS_FieldType.Float
                    ' Second and last mandatory field in this book.
                    .isMandatory = True
                    ' Length 250, against 50 for the title field above.
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 4
                End With
                temp.Add(campo1)
                Dim campo2 As New CLS_Template_Fields
                With campo2
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 45
                    '====================================
                    .Description = "Tema"
                    .FieldName = "Tema"
                    .FieldType = CLS_FieldType.Float
                    ' From here on, every field in this book is optional.
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 8

                End With
                temp.Add(campo2)
                Dim campo3 As New CLS_Template_Fields
                With campo3
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 65
                    '====================================
                    .Description = "Departamento"
                    .FieldName = "RH_FormAcad_Departamen_Id"
                    .FieldType = CLS_FieldType.Numeric
                    ' Optional here, unlike in CLS_RH_HIST_ACADEMICO, where the same FieldName is
                    ' mandatory.
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 12
                End With
                temp.Add(campo3)
                Dim campo4 As New CLS_Template_Fields
                With campo4
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 85
                    '====================================
                    .Description = "Entrada"
                    ' Uses the same FieldName and description as campo4 of CLS_RH_HORARIO_DISP.
                    ' Both are Numeric with Length 50.
                    .FieldName = "RH_Horario_Entrada"
                    .FieldType = CLS_FieldType.Numeric
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 16
                End With
                temp.Add(campo4)
                Dim campo5 As New CLS_Template_Fields
                With campo5
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 105
                    '====================================
                    .Description = "Cargos"
                    .FieldName = "Cargos"
                    .FieldType = CLS_FieldType.Float
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    ' Sixth field (n = 5): Coord_Y 105 and TabIndex 20.
                    .TabIndex = 20

                End With
                temp.Add(campo5)
                Dim campo6 As New CLS_Template_Fields
                With campo6
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 125
                    '====================================
                    .Description = "Observaciones"
                    .FieldName = "Observaciones"
                    .FieldType = CLS_FieldType.Float
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    ' Seventh field: Coord_Y 5 + 20 × 6 = 125 and TabIndex 24, the last in this
                    ' book.
                    .TabIndex = 24

                End With
                temp.Add(campo6)
                ' Set only once all seven fields are in the collection.
                retorno = temp


            Catch ex As Exception
                ' Console log with the book name, then rethrow. Nothing is returned on failure.
                Console.WriteLine("RH_Asociaciones_Sist.GetTemplateFieldStruct:" & ex.Message)
                Throw ex
            End Try
            Return retorno
        End Function

    End Class

#End Region


#Region "libro RH_HorDisp_Sist"


    '''<summary>
    '''libro de RH_HorDisp_Sist
    '''</summary>
    Public Class CLS_RH_HORARIO_DISP
        Inherits CLS_InternalBook
        ''' <summary>
        ''' Same literal as getBookName and BookName.
        ''' </summary>
        Public Const m_BookName As String = "RH_HorDisp_Sist"

        ''' <summary>
        ''' Shared accessor returning the same text as m_BookName.
        ''' </summary>
        Public Shared Function getBookName() As String
            Return "RH_HorDisp_Sist"
        End Function

        Public ReadOnly Property BookName() As String
            Get
                Return "RH_HorDisp_Sist"
            End Get
        End Property

        ''' <summary>
        ''' Builds seven fields in one column, Coord_Y 5 to 125 and TabIndex 0 to 24. Fields 0, 1,
        ''' 2, 5 and 6 are mandatory; the two in between (campo3 and campo4) are optional.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Dim retorno As CLS_Template_Field_Collection = Nothing
            Dim temp As CLS_Template_Field_Collection
            Try
                temp = New CLS_Template_Field_Collection
                Dim campo As New CLS_Template_Fields
                With campo
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 5
                    '====================================
                    .Description = "Título Obtenido"
                    .FieldName = "RH_FormAcad_TituloAdq"
                    .FieldType = CLS_FieldType.Varchar50
                    ' Required, as in every other class of this file that uses this FieldName.
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 0
                End With
                temp.Add(campo)
                Dim campo1 As New CLS_Template_Fields
                With campo1
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 25
                    '====================================
                    .Description = "Día entrada"
                    .FieldName = "Entrada"
                    .FieldType = CLS_FieldType.Varchar50
                    ' Second mandatory field, at Coord_Y 25 and TabIndex 4.
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 4
                End With
                temp.Add(campo1)
                Dim campo2 As New CLS_Template_Fields
                With campo2
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 45
                    '====================================
                    .Description = "Salida"
                    .FieldName = "RH_HorDisp_Salida"
                    .FieldType = CLS_FieldType.Float
                    ' Third mandatory field. The run of required fields breaks after this one.
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 8

                End With
                temp.Add(campo2)
                Dim campo3 As New CLS_Template_Fields
                With campo3
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 65
                    '====================================
                    .Description = "Código"
                    .FieldName = "RH_Horario_Id"
                    .FieldType = CLS_FieldType.Numeric
                    ' Optional, as is campo4 below. Both are Numeric with Length 50.
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 12
                End With
                temp.Add(campo3)
                Dim campo4 As New CLS_Template_Fields
                With campo4
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 85
                    '====================================
                    .Description = "Entrada"
                    .FieldName = "RH_Horario_Entrada"
                    ' Same FieldName, description and type as campo4 in CLS_RH_HIST_ASOCIACIONES.
                    .FieldType = CLS_FieldType.Numeric
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 16
                End With
                temp.Add(campo4)
                Dim campo5 As New CLS_Template_Fields
                With campo5
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 105
                    '====================================
                    .Description = "Día Salida"
                    .FieldName = "Salida"
                    .FieldType = CLS_FieldType.Float
                    ' Mandatory again after the two optional fields. Coord_Y is 105 (5 + 20 × 5)
                    ' and TabIndex is 20.
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 20

                End With
                temp.Add(campo5)
                Dim campo6 As New CLS_Template_Fields
                With campo6
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 125
                    '====================================
                    .Description = "Salida"
                    .FieldName = "RH_HorDisp_Salid"
                    .FieldType = CLS_FieldType.Float
                    ' Last field: Coord_Y 125, TabIndex 24, mandatory.
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 24

                End With
                temp.Add(campo6)
                ' Assigned only after all seven adds succeed.
                retorno = temp


            Catch ex As Exception
                ' The book name prefix identifies the failing template on the console before the
                ' exception is rethrown.
                Console.WriteLine("RH_HorDisp_Sist.GetTemplateFieldStruct:" & ex.Message)
                Throw ex
            End Try
            ' Returns the built collection. The Catch never falls through to this line.
            Return retorno
        End Function

    End Class

#End Region


#Region "libro RH_IdiomaProf_Sist"


    '''<summary>
    '''libro de RH_IdiomaProf_Sist
    '''</summary>
    Public Class CLS_RH_IDIOMAS_PROF
        Inherits CLS_InternalBook
        ''' <summary>
        ''' Same literal as getBookName and BookName.
        ''' </summary>
        Public Const m_BookName As String = "RH_IdiomaProf_Sist"

        ''' <summary>
        ''' Shared accessor returning the same text as m_BookName.
        ''' </summary>
        Public Shared Function getBookName() As String
            Return "RH_IdiomaProf_Sist"
        End Function

        Public ReadOnly Property BookName() As String
            Get
                Return "RH_IdiomaProf_Sist"
            End Get
        End Property

        ''' <summary>
        ''' Builds six fields in one column: Coord_Y 5 to 105, TabIndex 0 to 20. The first two are
        ''' mandatory. The last four are the only fields in this file that use CLS_FieldType.Varchar
        ''' and a non-empty Letter.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Dim retorno As CLS_Template_Field_Collection = Nothing
            Dim temp As CLS_Template_Field_Collection
            Try
                temp = New CLS_Template_Field_Collection
                Dim campo As New CLS_Template_Fields
                With campo
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 5
                    '====================================
                    .Description = "Título Obtenido"
                    .FieldName = "RH_FormAcad_TituloAdq"
                    .FieldType = CLS_FieldType.Varchar50
                    ' Mandatory, as is the date field that follows. The remaining four fields are
                    ' optional.
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 0
                End With
                temp.Add(campo)
                Dim campo1 As New CLS_Template_Fields
                With campo1
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 25
                    '====================================
                    .Description = "Fecha"
                    .FieldName = "RH_IdiomaProf_Fecha"
                    ' Varchar50 with Length 50, the same pairing used for the title field.
                    .FieldType = CLS_FieldType.Varchar50
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 4
                End With
                temp.Add(campo1)
                Dim campo2 As New CLS_Template_Fields
                With campo2
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 45
                    '====================================
                    .Description = "Suject"
                    .FieldName = "RH_FormAcad_Pais_Id"
                    ' Unlike every other field in this file, this block and the three after it use
                    ' plain Varchar with an explicit Length of 50.
                    .FieldType = CLS_FieldType.Varchar
                    .isMandatory = False
                    .Length = 50
                    ' One of only four places in this file where Letter is not String.Empty. This
                    ' field and campo4 set "L", campo3 sets "N", and campo5 sets "V".
                    .Letter = "L"
                    .Read_Only = False
                    .SectionType = "E"c
                    ' Third field: Coord_Y 45 and TabIndex 8, following 5 + 20n and 4n with n = 2.
                    .TabIndex = 8

                End With
                temp.Add(campo2)
                Dim campo3 As New CLS_Template_Fields
                With campo3
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 65
                    '====================================
                    .Description = "Subjct"
                    .FieldName = "RH_FormAcad_Pais_Id"
                    .FieldType = CLS_FieldType.Varchar
                    .isMandatory = False
                    .Length = 50
                    ' Letter "N" here, between two fields that use "L".
                    .Letter = "N"
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 12
                End With
                temp.Add(campo3)
                Dim campo4 As New CLS_Template_Fields
                With campo4
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 85
                    '====================================
                    .Description = "Subject"
                    .FieldName = "RH_FormAcad_Pais_Id"
                    .FieldType = CLS_FieldType.Varchar
                    .isMandatory = False
                    .Length = 50
                    ' Letter "L", the same value as campo2 two rows above.
                    .Letter = "L"
                    .Read_Only = False
                    .SectionType = "E"c

                    .TabIndex = 16
                End With
                temp.Add(campo4)
                Dim campo5 As New CLS_Template_Fields
                With campo5
                    '====================================
                    .Coord_X = 5
                    .Coord_Y = 105
                    '====================================
                    .Description = "Habla"
                    .FieldName = "RH_FormAcad_Pais_Id"
                    .FieldType = CLS_FieldType.Varchar
                    .isMandatory = False
                    .Length = 50
                    ' Letter "V" for the last field, at Coord_Y 105 and TabIndex 20.
                    .Letter = "V"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 20

                End With
                temp.Add(campo5)
                ' Assigned after the sixth add, so only a complete collection can be returned.
                retorno = temp


            Catch ex As Exception
                ' Logs with the book name, then rethrows.
                Console.WriteLine("RH_IdiomaProf_Sist.GetTemplateFieldStruct:" & ex.Message)
                Throw ex
            End Try
            ' Reached only when every field was built and added.
            Return retorno
        End Function

    End Class

#End Region


End Namespace

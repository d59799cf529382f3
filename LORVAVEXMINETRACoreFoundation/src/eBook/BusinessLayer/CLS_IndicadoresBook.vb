' Declares four book types, each derived from CLS_InternalBook, that pair a fixed book name with a
' shared factory building that book's entry template. Each GetTemplateFieldStruct call creates a
' new CLS_Template_Field_Collection. It fills one CLS_Template_Fields per field inside a With
' block and appends the fields in ascending TabIndex order, so collection order and tab order
' agree. Fields sit on a grid: the first column is at X 5, later columns are at X 305 and, in one
' book, X 505, and rows are 20 units apart starting at Y 5. The classes share no state, and any
' failure while building is written to the console and rethrown to the caller.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports LORVAVEX.MINETRA.Data.DataSource
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

Namespace eBook.BusinessLayer

    ''' <summary>
    ''' Book with ten fields: two mandatory type 6 fields and two mandatory 250-long text fields,
    ''' then six optional type 261 fields. None of its fields is a list field, so every Letter here
    ''' is left empty.
    ''' </summary>
    Public Class CLS_IND_LLAMADAS
        Inherits CLS_InternalBook
        ''' <summary>
        ''' The book name exists three times as separate literals: this constant, getBookName and
        ''' BookName. Renaming the book means changing all three, or callers that read different
        ''' members will see different names.
        ''' </summary>
        Public Const m_BookName As String = "IND_LLAMADAS"

        ''' <summary>
        ''' Shared, so the name can be read without an instance. It returns its own literal rather
        ''' than m_BookName.
        ''' </summary>
        Public Shared Function getBookName() As String
            getBookName = "IND_LLAMADAS"
        End Function
        ''' <summary>
        ''' Instance view of the same name, again from its own literal and not from m_BookName.
        ''' </summary>
        Public ReadOnly Property BookName() As String
            Get
                BookName = "IND_LLAMADAS"
            End Get
        End Property
        ''' <summary>
        ''' Apart from logging, this has no side effects. Each call allocates a new collection and
        ''' new field objects, so a caller may change what it gets back without affecting later
        ''' calls or the other books.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection

            ' Nothing inside the Try reads external data. A failure can only come from a property
            ' setter, Add, or a conversion of an assigned value, which Option Strict Off allows
            ' implicitly.
            Try
                Dim oFields As New CLS_Template_Field_Collection

                ' First row of the left column: X 5, Y 5, TabIndex 0. Each later field in this
                ' column moves Y down by 20 and TabIndex up by 4, so the third field lands at Y 45
                ' with TabIndex 8.
                Dim oField_FECHA As New CLS_Template_Fields
                With oField_FECHA
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Fecha"
                    .FieldName = "FECHA"
                    ' FieldType is a numeric code held in a string. The four books use only the
                    ' codes 6, 261 and 9, and their meanings appear in the trailing comments.
                    .FieldType = "6" ' "FECHA_MINETRA"
                    .isMandatory = True
                    ' Type 6 fields use Length 50, as do the shorter text fields and the list
                    ' fields; only the 250-long text fields use 250.
                    .Length = 50
                    .Letter = String.Empty
                    ' Every field in the four templates sets Read_Only to False and SectionType to
                    ' E, so none is locked and all share one section code.
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                End With
                ' Each field is fully set inside its With block before Add and is not modified
                ' after being added.
                oFields.Add(oField_FECHA)

                Dim oField_USUARIO As New CLS_Template_Fields
                With oField_USUARIO
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Usuario"
                    .FieldName = "USUARIO"
                    ' USUARIO uses the same type code 6 as FECHA, with the same trailing comment,
                    ' so both go through whatever handling that code selects.
                    .FieldType = "6" ' "FECHA_MINETRA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 4
                End With
                oFields.Add(oField_USUARIO)

                ' Mandatory 250-long memo field. In this book, text lengths are either 250, for
                ' the TEXT_ fields, or 50, for the right-column fields.
                Dim Field_TEXT_A_250 As New CLS_Template_Fields
                With Field_TEXT_A_250
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "TEXTO 250 MAYUSCULAS"
                    .FieldName = "TEXT_A_250"
                    .FieldType = "261" '"TEXTMEMO" 
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 8
                End With

                oFields.Add(Field_TEXT_A_250)

                Dim Field_TEXT_250 As New CLS_Template_Fields
                With Field_TEXT_250
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "TEXTO 250"
                    .FieldName = "TEXT_250"
                    .FieldType = "261" '"TEXTMEMO" 
                    ' Last mandatory field: the first four fields added are required, and every
                    ' field after this sets isMandatory to False.
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 12
                End With

                oFields.Add(Field_TEXT_250)


                Dim Field_TEXT_250_NO_REQ_1 As New CLS_Template_Fields
                With Field_TEXT_250_NO_REQ_1
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "TEXTO 250 NO REQ 1"
                    .FieldName = "TEXT_250_NO_REQ_1"
                    .FieldType = "261" '"TEXTMEMO" 
                    ' First of three optional 250-long memo fields, NO_REQ_1 to NO_REQ_3, which
                    ' end the text block.
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 16
                End With

                oFields.Add(Field_TEXT_250_NO_REQ_1)


                Dim Field_TEXT_250_NO_REQ_2 As New CLS_Template_Fields
                With Field_TEXT_250_NO_REQ_2
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "TEXTO 250 NO REQ 2"
                    .FieldName = "TEXT_250_NO_REQ_2"
                    .FieldType = "261" '"TEXTMEMO" 
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                End With

                oFields.Add(Field_TEXT_250_NO_REQ_2)

                Dim Field_TEXT_250_NO_REQ_3 As New CLS_Template_Fields
                With Field_TEXT_250_NO_REQ_3
                    ' Column break. After the left column fills six rows (Y 5 to 105), this field
                    ' returns to Y 5 at X 305, 300 units to the right. TabIndex continues from 20
                    ' to 24, so tab order runs down the whole left column before the right one.
                    .Coord_X = 305
                    .Coord_Y = 5
                    .Description = "TEXTO 250 NO REQ 3"
                    .FieldName = "TEXT_250_NO_REQ_3"
                    .FieldType = "261" '"TEXTMEMO" 
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 24
                End With

                oFields.Add(Field_TEXT_250_NO_REQ_3)

                ' PERSONA_FIS_JUR, CLIENTE and PROVEEDOR use memo type 261 but Length 50. In
                ' IND_HIST_EMBUDO the same rows hold type 9 list fields instead.
                Dim oField_PERSONA_FIS_JUR As New CLS_Template_Fields
                With oField_PERSONA_FIS_JUR
                    .Coord_X = 305
                    .Coord_Y = 25
                    .Description = "Persona"
                    .FieldName = "PERSONA_FIS_JUR"
                    .FieldType = "261" '"TEXTMEMO" 
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 28
                End With
                oFields.Add(oField_PERSONA_FIS_JUR)

                Dim oField_CLIENTE As New CLS_Template_Fields
                With oField_CLIENTE
                    .Coord_X = 305
                    .Coord_Y = 45
                    .Description = "CLIENTE"
                    .FieldName = "CLIENTE"
                    .FieldType = "261" '"TEXTMEMO" 
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 32
                End With
                oFields.Add(oField_CLIENTE)

                Dim oField_PROVEEDOR As New CLS_Template_Fields
                With oField_PROVEEDOR
                    .Coord_X = 305
                    .Coord_Y = 65
                    .Description = "PROVEEDOR"
                    .FieldName = "PROVEEDOR"
                    .FieldType = "261" '"TEXTMEMO" 
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 36
                End With
                oFields.Add(oField_PROVEEDOR)

                ' Fields come back in the order added, which is ascending TabIndex: 0, 4 and so on
                ' up to 36 for the ten fields.
                Return oFields
            Catch ex As Exception
                ' The message names the class and method so console output from the four
                ' near-identical builders can be told apart.
                Console.WriteLine("CLS_IND_LLAMADAS GetTemplateFieldStruct_Error=>" & ex.Message)
                ' Rethrows the caught exception, so a caller never receives a partly filled
                ' collection; the console line is the only local trace.
                Throw ex
            End Try
        End Function
    End Class
    ''' <summary>
    ''' Smallest template: four fields in a single column, three mandatory and one optional list
    ''' field.
    ''' </summary>
    Public Class CLS_IND_EXAMENES
        Inherits CLS_InternalBook
        ''' <summary>
        ''' Same three-literal arrangement as the other books; all three must stay equal.
        ''' </summary>
        Public Const m_BookName As String = "IND_EXAMENES"

        Public Shared Function getBookName() As String
            getBookName = "IND_EXAMENES"
        End Function
        Public ReadOnly Property BookName() As String
            Get
                BookName = "IND_EXAMENES"
            End Get
        End Property
        ''' <summary>
        ''' All four fields sit at X 5 with Y 5, 25, 45 and 65, and TabIndex 0, 4, 8 and 12.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection

            Try
                Dim oFields As New CLS_Template_Field_Collection

                Dim oField_FECHA As New CLS_Template_Fields
                With oField_FECHA
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Fecha"
                    .FieldName = "FECHA"
                    .FieldType = "6" ' "FECHA_MINETRA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                End With
                oFields.Add(oField_FECHA)

                Dim oField_USUARIO As New CLS_Template_Fields
                With oField_USUARIO
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Usuario"
                    .FieldName = "USUARIO"
                    .FieldType = "6" ' "FECHA_MINETRA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 4
                End With
                oFields.Add(oField_USUARIO)

                ' Whatever the variable name says, this field's FieldName is TEXT_250 with
                ' description TEXTO 250. This book has no TEXT_A_250 field, so name lookups must
                ' use TEXT_250.
                Dim Field_TEXT_A_250 As New CLS_Template_Fields
                With Field_TEXT_A_250
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "TEXTO 250"
                    .FieldName = "TEXT_250"
                    .FieldType = "261" '"TEXTMEMO" 
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 8
                End With

                oFields.Add(Field_TEXT_A_250)

                Dim Field_TEXT_250_NO_REQ_1 As New CLS_Template_Fields
                With Field_TEXT_250_NO_REQ_1
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "TEXTO 250 NO REQ 1"
                    .FieldName = "TEXT_250_NO_REQ_1"
                    ' The FieldName reads TEXT_250_NO_REQ_1, but here it is a type 9 list field
                    ' with Length 50 and Letter OPT. In the other books, the field with this name
                    ' is a 250-long type 261 memo.
                    .FieldType = "9" ' "LISTA NOMBRES"
                    .isMandatory = False
                    .Length = 50
                    ' In this file, a non-empty Letter code appears only on type 9 fields; text
                    ' and type 6 fields leave it empty.
                    .Letter = "OPT"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 12
                End With

                oFields.Add(Field_TEXT_250_NO_REQ_1)

                ' Returns four fields, TabIndex 0 to 12, with no right-hand column.
                Return oFields
            Catch ex As Exception
                Console.WriteLine("CLS_IND_EXAMENES GetTemplateFieldStruct_Error=>" & ex.Message)
                Throw ex
            End Try
        End Function
    End Class
    ''' <summary>
    ''' Same first seven fields as IND_LLAMADAS, at the same positions and tab stops. The right
    ''' column then holds four optional type 9 list fields, for eleven fields in all.
    ''' </summary>
    Public Class CLS_IND_HIST_EMBUDO
        Inherits CLS_InternalBook
        Public Const m_BookName As String = "IND_HIST_EMBUDO"

        Public Shared Function getBookName() As String
            getBookName = "IND_HIST_EMBUDO"
        End Function
        Public ReadOnly Property BookName() As String
            Get
                BookName = "IND_HIST_EMBUDO"
            End Get
        End Property
        ''' <summary>
        ''' The right column runs from Y 5 (NO_REQ_3) to Y 85 (AUTOR), one row deeper than in
        ''' IND_LLAMADAS because of the added AUTOR field.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection

            Try
                Dim oFields As New CLS_Template_Field_Collection

                Dim oField_FECHA As New CLS_Template_Fields
                With oField_FECHA
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Fecha"
                    .FieldName = "FECHA"
                    .FieldType = "6" ' "FECHA_MINETRA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                End With
                oFields.Add(oField_FECHA)

                Dim oField_USUARIO As New CLS_Template_Fields
                With oField_USUARIO
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Usuario"
                    .FieldName = "USUARIO"
                    .FieldType = "6" ' "FECHA_MINETRA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 4
                End With
                oFields.Add(oField_USUARIO)

                Dim Field_TEXT_A_250 As New CLS_Template_Fields
                With Field_TEXT_A_250
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "TEXTO 250 MAYUSCULAS"
                    .FieldName = "TEXT_A_250"
                    .FieldType = "261" '"TEXTMEMO" 
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 8
                End With

                oFields.Add(Field_TEXT_A_250)

                Dim Field_TEXT_250 As New CLS_Template_Fields
                With Field_TEXT_250
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "TEXTO 250"
                    .FieldName = "TEXT_250"
                    .FieldType = "261" '"TEXTMEMO" 
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 12
                End With

                oFields.Add(Field_TEXT_250)


                Dim Field_TEXT_250_NO_REQ_1 As New CLS_Template_Fields
                With Field_TEXT_250_NO_REQ_1
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "TEXTO 250 NO REQ 1"
                    .FieldName = "TEXT_250_NO_REQ_1"
                    .FieldType = "261" '"TEXTMEMO" 
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 16
                End With

                oFields.Add(Field_TEXT_250_NO_REQ_1)


                Dim Field_TEXT_250_NO_REQ_2 As New CLS_Template_Fields
                With Field_TEXT_250_NO_REQ_2
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "TEXTO 250 NO REQ 2"
                    .FieldName = "TEXT_250_NO_REQ_2"
                    .FieldType = "261" '"TEXTMEMO" 
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                End With

                oFields.Add(Field_TEXT_250_NO_REQ_2)

                Dim Field_TEXT_250_NO_REQ_3 As New CLS_Template_Fields
                With Field_TEXT_250_NO_REQ_3
                    .Coord_X = 305
                    .Coord_Y = 5
                    .Description = "TEXTO 250 NO REQ 3"
                    .FieldName = "TEXT_250_NO_REQ_3"
                    .FieldType = "261" '"TEXTMEMO" 
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 24
                End With

                oFields.Add(Field_TEXT_250_NO_REQ_3)

                ' The variable name says PERSONA_FIS_JUR, but this entry defines OPORTUNIDAD, a
                ' list field with Letter OPT, in the row where IND_LLAMADAS places
                ' PERSONA_FIS_JUR.
                Dim oField_PERSONA_FIS_JUR As New CLS_Template_Fields
                With oField_PERSONA_FIS_JUR
                    .Coord_X = 305
                    .Coord_Y = 25
                    .Description = "Oportunidad"
                    .FieldName = "OPORTUNIDAD"
                    .FieldType = "9" ' "LISTA NOMBRES"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "OPT"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 28
                End With
                oFields.Add(oField_PERSONA_FIS_JUR)

                ' CLIENTE and PROVEEDOR keep the FieldNames used in IND_LLAMADAS but switch from
                ' type 261 to list type 9, each with its own Letter code. A FieldName alone
                ' therefore does not fix a field's type; the book does.
                Dim oField_CLIENTE As New CLS_Template_Fields
                With oField_CLIENTE
                    .Coord_X = 305
                    .Coord_Y = 45
                    .Description = "CLIENTE"
                    .FieldName = "CLIENTE"
                    .FieldType = "9" ' "LISTA NOMBRES"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "CNC"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 32
                End With
                oFields.Add(oField_CLIENTE)

                Dim oField_PROVEEDOR As New CLS_Template_Fields
                With oField_PROVEEDOR
                    .Coord_X = 305
                    .Coord_Y = 65
                    .Description = "PROVEEDOR"
                    .FieldName = "PROVEEDOR"
                    .FieldType = "9" ' "LISTA NOMBRES"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "NXP"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 36
                End With
                oFields.Add(oField_PROVEEDOR)

                ' The variable is oField_EMPLEADO, but the FieldName is AUTOR. It adds a fifth
                ' right-column row at Y 85 with TabIndex 40.
                Dim oField_EMPLEADO As New CLS_Template_Fields
                With oField_EMPLEADO
                    .Coord_X = 305
                    .Coord_Y = 85
                    .Description = "AUTOR"
                    .FieldName = "AUTOR"
                    .FieldType = "9" ' "LISTA NOMBRES"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "NNE"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 40
                End With
                oFields.Add(oField_EMPLEADO)

                ' Eleven fields are returned, TabIndex 0 to 40, in the order added.
                Return oFields
            Catch ex As Exception
                Console.WriteLine("CLS_IND_HIST_EMBUDO GetTemplateFieldStruct_Error=>" & ex.Message)
                Throw ex
            End Try
        End Function
    End Class
    ''' <summary>
    ''' Largest template: the same seven left-side fields as IND_LLAMADAS, then eleven optional type
    ''' 9 fields spread over a second column at X 305 and a third at X 505, eighteen in all.
    ''' </summary>
    Public Class CLS_IND_EMBUDO
        Inherits CLS_InternalBook
        Public Const m_BookName As String = "IND_EMBUDO"

        Public Shared Function getBookName() As String
            getBookName = "IND_EMBUDO"
        End Function
        Public ReadOnly Property BookName() As String
            Get
                BookName = "IND_EMBUDO"
            End Get
        End Property
        ''' <summary>
        ''' Field n, counting from 0, gets TabIndex 4n. For example, PORC_RIESG is field 17 and gets
        ''' 68. Within each column, rows still advance by 20.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection

            Try
                Dim oFields As New CLS_Template_Field_Collection

                Dim oField_FECHA As New CLS_Template_Fields
                With oField_FECHA
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Fecha"
                    .FieldName = "FECHA"
                    .FieldType = "6" ' "FECHA_MINETRA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                End With
                oFields.Add(oField_FECHA)

                Dim oField_USUARIO As New CLS_Template_Fields
                With oField_USUARIO
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Usuario"
                    .FieldName = "USUARIO"
                    .FieldType = "6" ' "FECHA_MINETRA"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 4
                End With
                oFields.Add(oField_USUARIO)

                Dim Field_TEXT_A_250 As New CLS_Template_Fields
                With Field_TEXT_A_250
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "TEXTO 250 MAYUSCULAS"
                    .FieldName = "TEXT_A_250"
                    .FieldType = "261" '"TEXTMEMO" 
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 8
                End With

                oFields.Add(Field_TEXT_A_250)

                Dim Field_TEXT_250 As New CLS_Template_Fields
                With Field_TEXT_250
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "TEXTO 250"
                    .FieldName = "TEXT_250"
                    .FieldType = "261" '"TEXTMEMO" 
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 12
                End With

                oFields.Add(Field_TEXT_250)


                Dim Field_TEXT_250_NO_REQ_1 As New CLS_Template_Fields
                With Field_TEXT_250_NO_REQ_1
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "TEXTO 250 NO REQ 1"
                    .FieldName = "TEXT_250_NO_REQ_1"
                    .FieldType = "261" '"TEXTMEMO" 
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 16
                End With

                oFields.Add(Field_TEXT_250_NO_REQ_1)


                Dim Field_TEXT_250_NO_REQ_2 As New CLS_Template_Fields
                With Field_TEXT_250_NO_REQ_2
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "TEXTO 250 NO REQ 2"
                    .FieldName = "TEXT_250_NO_REQ_2"
                    .FieldType = "261" '"TEXTMEMO" 
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                End With

                oFields.Add(Field_TEXT_250_NO_REQ_2)

                Dim Field_TEXT_250_NO_REQ_3 As New CLS_Template_Fields
                With Field_TEXT_250_NO_REQ_3
                    .Coord_X = 305
                    .Coord_Y = 5
                    .Description = "TEXTO 250 NO REQ 3"
                    .FieldName = "TEXT_250_NO_REQ_3"
                    .FieldType = "261" '"TEXTMEMO" 
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 24
                End With

                oFields.Add(Field_TEXT_250_NO_REQ_3)

                ' From here on, every field is optional and type 9. The first four reuse the
                ' Letter codes OPT, CNC, NXP and NNE in the order IND_HIST_EMBUDO gives its right
                ' column, at the same Y 25 to 85, though the FieldNames differ.
                Dim oField_FECHA_SOLICITANTE As New CLS_Template_Fields
                With oField_FECHA_SOLICITANTE
                    .Coord_X = 305
                    .Coord_Y = 25
                    .Description = "FECHA_SOLICITANTE"
                    .FieldName = "FECHA_SOLICITANTE"
                    .FieldType = "9" ' "LISTA NOMBRES"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "OPT"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 28
                End With
                oFields.Add(oField_FECHA_SOLICITANTE)

                Dim oField_NOM_SOLICITANTE As New CLS_Template_Fields
                With oField_NOM_SOLICITANTE
                    .Coord_X = 305
                    .Coord_Y = 45
                    .Description = "NOM_SOLICITANTE"
                    .FieldName = "NOM_SOLICITANTE"
                    .FieldType = "9" ' "LISTA NOMBRES"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "CNC"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 32
                End With
                oFields.Add(oField_NOM_SOLICITANTE)

                Dim oField_TLF_SOLICITANTE As New CLS_Template_Fields
                With oField_TLF_SOLICITANTE
                    .Coord_X = 305
                    .Coord_Y = 65
                    .Description = "TLF_SOLICITANTE"
                    .FieldName = "TLF_SOLICITANTE"
                    .FieldType = "9" ' "LISTA NOMBRES"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "NXP"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 36
                End With
                oFields.Add(oField_TLF_SOLICITANTE)

                Dim oField_FECHA_DISP As New CLS_Template_Fields
                With oField_FECHA_DISP
                    .Coord_X = 305
                    .Coord_Y = 85
                    ' Description and FieldName are both FECH_DISP, while the variable says
                    ' FECHA_DISP, so lookups by name must use FECH_DISP.
                    .Description = "FECH_DISP"
                    .FieldName = "FECH_DISP"
                    .FieldType = "9" ' "LISTA NOMBRES"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "NNE"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 40
                End With
                oFields.Add(oField_FECHA_DISP)

                Dim oField_HORA_DISP As New CLS_Template_Fields
                With oField_HORA_DISP
                    .Coord_X = 305
                    .Coord_Y = 105
                    .Description = "HORA_DISP"
                    .FieldName = "HORA_DISP"
                    .FieldType = "9" ' "LISTA NOMBRES"
                    .isMandatory = False
                    .Length = 50
                    ' HORA_DISP and every field after it carry no Letter code, unlike the four
                    ' list fields above it.
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 44
                End With
                oFields.Add(oField_HORA_DISP)

                Dim oField_LUG_DISP As New CLS_Template_Fields
                With oField_LUG_DISP
                    .Coord_X = 305
                    .Coord_Y = 125
                    .Description = "Lugar de Disponibilidad"
                    .FieldName = "LUG_DISP"
                    .FieldType = "9" ' "LISTA NOMBRES"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 48
                End With
                oFields.Add(oField_LUG_DISP)

                Dim oField_DIAS_COB As New CLS_Template_Fields
                With oField_DIAS_COB
                    .Coord_X = 305
                    .Coord_Y = 145
                    .Description = "DIAS_COBER"
                    .FieldName = "DIAS_COBER"
                    .FieldType = "9" ' "LISTA NOMBRES"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 52
                End With
                oFields.Add(oField_DIAS_COB)

                Dim oField_HORA_COB As New CLS_Template_Fields
                With oField_HORA_COB
                    .Coord_X = 305
                    .Coord_Y = 165
                    .Description = "HORA_COBER"
                    .FieldName = "HORA_COBER"
                    .FieldType = "9" ' "LISTA NOMBRES"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 56
                End With
                oFields.Add(oField_HORA_COB)

                Dim oField_LUGAR_COB As New CLS_Template_Fields
                With oField_LUGAR_COB
                    .Coord_X = 305
                    ' LUGAR_COBER at Y 185 is the tenth row of the right column and the lowest
                    ' position in any of the four templates.
                    .Coord_Y = 185
                    .Description = "LUGAR_COBER"
                    .FieldName = "LUGAR_COBER"
                    .FieldType = "9" ' "LISTA NOMBRES"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 60
                End With
                oFields.Add(oField_LUGAR_COB)

                Dim oField_OBSERV As New CLS_Template_Fields
                With oField_OBSERV
                    ' The third column starts at X 505, only 200 units past the second, against
                    ' 300 between the first two. Y starts again at 5.
                    .Coord_X = 505
                    .Coord_Y = 5
                    .Description = "OBSERVACIONES"
                    .FieldName = "OBSERVACIONES"
                    .FieldType = "9" ' "LISTA NOMBRES"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 64
                End With
                oFields.Add(oField_OBSERV)

                ' PORC_RIESG is the last field: the second row of the third column at (505, 25),
                ' with TabIndex 68.
                Dim oField_RIESGO As New CLS_Template_Fields
                With oField_RIESGO
                    .Coord_X = 505
                    .Coord_Y = 25
                    .Description = "PORC_RIESG"
                    .FieldName = "PORC_RIESG"
                    .FieldType = "9" ' "LISTA NOMBRES"
                    .isMandatory = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 68
                End With
                oFields.Add(oField_RIESGO)
                ' Return comes straight after the last Add. It runs only if all eighteen fields
                ' were built, since any exception jumps to the Catch.
                Return oFields
            Catch ex As Exception
                ' Same log-and-rethrow handling as the other books, tagged with this class name.
                Console.WriteLine("CLS_IND_EMBUDO GetTemplateFieldStruct_Error=>" & ex.Message)
                Throw ex
            End Try
        End Function
    End Class

End Namespace

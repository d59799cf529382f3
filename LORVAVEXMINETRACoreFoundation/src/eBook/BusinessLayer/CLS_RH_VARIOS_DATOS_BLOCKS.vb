' Defines two fixed field templates for internal books that hold employee records: one for
' academic background (employer, names, institution, study years, degree and course entries) and
' one for a home address with a phone. Each class keeps its book name as a constant and exposes it
' through both a shared function and an instance property. Each also has a shared method that
' builds a new field collection on every call by filling one field object at a time and appending
' it. No state is shared between calls and no call order is required. Errors during construction
' are written to the console and then rethrown to the caller.
Imports System.Data.SqlClient

Namespace eBook.BusinessLayer

#Region "Empleado Block 2"

    ''' <summary>
    ''' Template for an employee's academic record. In this code it adds only the book name and the
    ''' forty-entry field layout below to CLS_InternalBook.
    ''' </summary>
    Public Class CLS_RH_DESEMPENO_ACADEMICO : Inherits CLS_InternalBook
        ''' <summary>
        ''' Public constant read by both accessors below. As a Const its value is embedded into
        ''' compiled callers, so changing it means rebuilding any assembly that refers to it.
        ''' </summary>
        Public Const m_BookName As String = "RH_DesAcad_Sist"
        ''' <summary>
        ''' Shared accessor, so callers can get the book name without creating an instance. It
        ''' returns the same constant as the BookName property.
        ''' </summary>
        Public Shared Function getBookName() As String
            Return m_BookName
        End Function
        ''' <summary>
        ''' Instance view of the same constant, so code holding an object of this class gets the
        ''' same name that getBookName returns.
        ''' </summary>
        Public ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property
        ''' <summary>
        ''' Builds the academic template from scratch on each call: forty entries appended in a
        ''' fixed order and laid out in four columns. Each caller gets its own collection, so
        ''' changes made to it do not reach later calls. The method takes no input and reads no
        ''' state, so the only failures come from creating or filling the entries.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            ' Wraps the whole build so any failure is reported on the console before it reaches
            ' the caller. When that happens, no partial collection is returned.
            Try
                ' Entries are appended in the same order in which their TabIndex values rise, from
                ' 0 to 156.
                Dim fields As New CLS_Template_Field_Collection()
                ' One variable is reused for every entry. It is pointed at a fresh object before
                ' each With block, so no setting carries over from the previous entry.
                Dim iField As New CLS_Template_Fields()
                With iField
                    ' Coordinates follow a grid. X picks the column (5, 305, 500 or 600), and Y is
                    ' 5 plus 20 per row, so the third entry in a column sits at Y = 5 + 2 × 20 =
                    ' 45.
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Obligación 1"
                    .FieldName = "RazonSocialEmpleador"
                    ' This template mixes STRING, used for names and free text, with
                    ' INTEGER_NUMBER, used for the study years and most entries from the fifth
                    ' onward.
                    .FieldType = obe_Template_Field_Type.STRING
                    ' Only the first four entries (employer, first surname, names, institution)
                    ' are mandatory; every later entry sets isMandatory to False.
                    .isMandatory = True
                    ' Length is 50 on every entry except Titulo (250) and Observaciones (500).
                    .Length = 50
                    ' Letter stays empty on this and the other text entries except
                    ' GradoMaximoDeEstudios, while every INTEGER_NUMBER entry sets one.
                    .Letter = String.Empty
                    ' No entry in either template is read-only, and all of them use the Employee
                    ' section, so these two settings never vary here.
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    ' TabIndex rises by 4 per entry in the order entries are added, so entry n
                    ' (counting from 0) gets 4 × n; this one is entry 0. The gaps of three between
                    ' neighbours let an entry be slotted in without renumbering the rest.
                    .TabIndex = 0
                End With
                ' The filled entry is added before iField is pointed at a new object. Moving a
                ' reassignment above its Add would leave that entry out of the collection.
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Primer Apellido"
                    ' Second row of the first column: Y = 5 + 1 × 20 = 25 and TabIndex = 1 × 4 =
                    ' 4.
                    .FieldName = "PrimerApellido"
                    .FieldType = obe_Template_Field_Type.STRING
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 4
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Nombre(s)"
                    .FieldName = "Nombres"
                    .FieldType = obe_Template_Field_Type.STRING
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 8
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Razón social de la institución educativa con la que concluyó o concluye sus estudios"
                    .FieldName = "RazonSocialInstitucionEdu"
                    .FieldType = obe_Template_Field_Type.STRING
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 12
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Año de inicio de estudios"
                    .FieldName = "AnioInicioEst"
                    ' From here the first column switches to INTEGER_NUMBER entries that carry a
                    ' Letter, starting at E. Letters then mostly advance alphabetically and
                    ' continue with two-letter values after Z, from AA to AN.
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    ' The study years are optional even though the institution name just before
                    ' them is required.
                    .isMandatory = False
                    .Length = 50
                    .Letter = "E"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 16
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "Año de término de estudios"
                    .FieldName = "AnioTermEst"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "F"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 20
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Aplica"
                    .FieldName = "Aplica"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "G"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 24
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "Especifique"
                    .FieldName = "Especifique"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "H"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 28
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = "Nivel"
                    .FieldName = "Nivel"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "I"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 32
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 5
                    .Coord_Y = 185
                    .Description = "Modalidad"
                    .FieldName = "Modalidad"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "J"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    ' Last entry of the first column: row 9 gives Y = 5 + 9 × 20 = 185, and entry
                    ' 9 gives TabIndex 36.
                    .TabIndex = 36
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    ' The second column starts at X = 305 and resets Y to 5, while TabIndex
                    ' continues at 40 (entry 10 × 4). TabIndex therefore runs down one column
                    ' completely before moving to the next.
                    .Coord_X = 305
                    .Coord_Y = 5
                    .Description = "Educación Especial"
                    ' Its Description repeats the one on IncompletaProfesional in the third
                    ' column, so the two entries are told apart by FieldName alone.
                    .FieldName = "ProfesionalIncompleta"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "K"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 40
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 305
                    .Coord_Y = 25
                    .Description = "Carrera"
                    .FieldName = "Carrera"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "L"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 44
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 305
                    .Coord_Y = 45
                    .Description = "Tipo de estudio"
                    .FieldName = "TipoDeEstudio"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "M"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 48
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 305
                    .Coord_Y = 65
                    .Description = "Especifique tipo de estudio"
                    .FieldName = "EspecifiqueTipoDeEstudio"
                    ' A text entry placed among numeric ones, so it sets no Letter.
                    .FieldType = obe_Template_Field_Type.STRING
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 52
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 305
                    .Coord_Y = 85
                    .Description = "Institución Educativa"
                    ' InstitucionEducativa is optional text, separate from the mandatory
                    ' RazonSocialInstitucionEdu in the first column.
                    .FieldName = "InstitucionEducativa"
                    .FieldType = obe_Template_Field_Type.STRING
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 56
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 305
                    .Coord_Y = 105
                    .Description = "Grado Maximo de Estudios"
                    .FieldName = "GradoMaximoDeEstudios"
                    .FieldType = obe_Template_Field_Type.STRING
                    .isMandatory = False
                    .Length = 50
                    .Letter = "M"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 60
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 305
                    .Coord_Y = 125
                    .Description = "Cedula"
                    .FieldName = "Cedula"
                    .FieldType = obe_Template_Field_Type.STRING
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 64
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 305
                    .Coord_Y = 145
                    .Description = "Titulo"
                    .FieldName = "Titulo"
                    .FieldType = obe_Template_Field_Type.STRING
                    .isMandatory = False
                    ' Titulo allows 250, five times the usual 50.
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 68
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 305
                    .Coord_Y = 165
                    .Description = "Observaciones"
                    .FieldName = "Observaciones"
                    .FieldType = obe_Template_Field_Type.STRING
                    .isMandatory = False
                    ' Observaciones has the largest Length in the template, 500.
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 72
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 305
                    .Coord_Y = 185
                    .Description = "Especifique"
                    ' Shares the description "Especifique" with the entry at the foot of the first
                    ' column; the doubled final e keeps its FieldName distinct.
                    .FieldName = "Especifiquee"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "S"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    ' TabIndex 76 = 19 × 4 closes the second column, which holds ten entries like
                    ' the first.
                    .TabIndex = 76
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    ' The third column at X = 500 holds nine entries (Y from 5 to 165), with
                    ' TabIndex running from 80 (entry 20) to 112.
                    .Coord_X = 500
                    .Coord_Y = 5
                    .Description = "Educación Especial"
                    .FieldName = "IncompletaProfesional"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "T"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 80
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 500
                    .Coord_Y = 25
                    .Description = "Carrera"
                    .FieldName = "CarreraIncompletaProfesional"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "U"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 84
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 500
                    .Coord_Y = 45
                    .Description = "Tipo de Estudio"
                    .FieldName = "TipoDeEstudioProfesional"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "V"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 88
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 500
                    .Coord_Y = 65
                    .Description = "Especifique Tipo de Estudio"
                    .FieldName = "EspecifiqueTipoDeEstudioProfesional"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "W"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 92
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 500
                    .Coord_Y = 85
                    .Description = "Especialidad (carrera)"
                    .FieldName = "EspecialidadCarrera"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "Y"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 96
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 500
                    .Coord_Y = 105
                    .Description = "Incompleta"
                    .FieldName = "Incompletam"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "Z"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 100
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 500
                    .Coord_Y = 125
                    .Description = "Maestría"
                    .FieldName = "Maestria"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    ' First two-letter Letter, following Z on the previous entry.
                    .Letter = "AA"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 104
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 500
                    .Coord_Y = 145
                    .Description = "Doctorado"
                    .FieldName = "Doctorado"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "AB"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 108
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 500
                    .Coord_Y = 165
                    .Description = "Especialidad (Ma-Doc)"
                    ' Three entries share the Especialidad stem and differ only by what follows
                    ' it: EspecialidadCarrera, Especialidadm and Especialidadi.
                    .FieldName = "Especialidadm"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "AC"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 112
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    ' The fourth column at X = 600 is the longest, with eleven entries, so it is
                    ' the only one that reaches row 10.
                    .Coord_X = 600
                    .Coord_Y = 5
                    .Description = "Secundaria"
                    .FieldName = "Secundaria"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "AD"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 116
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 600
                    .Coord_Y = 25
                    .Description = "Carrera tecnica orientación en ciencias de la salud"
                    ' This FieldName differs from the next entry's only in letter case, so the two
                    ' stay distinct only where names are compared case-sensitively.
                    .FieldName = "CarreraTecnicaS"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "AE"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 120
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 600
                    .Coord_Y = 45
                    .Description = "Carrera tecnica"
                    .FieldName = "CarreraTecnicas"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "AF"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 124
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 600
                    .Coord_Y = 65
                    .Description = "Especialidad Inidustrial"
                    .FieldName = "Especialidadi"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "AG"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 128
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 600
                    .Coord_Y = 85
                    .Description = "Reconocimiento de Maestro"
                    .FieldName = "ReconocimientoMaestro"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "AH"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 132
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 600
                    .Coord_Y = 105
                    .Description = "Horas o Especialidad"
                    .FieldName = "HorasOEspecialidad"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "AI"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 136
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 600
                    .Coord_Y = 125
                    .Description = "Otro"
                    .FieldName = "Otro"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "AJ"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 140
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 600
                    .Coord_Y = 145
                    .Description = "Computación (Diplomado)"
                    .FieldName = "Computacion"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "AK"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 144
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 600
                    .Coord_Y = 165
                    .Description = "Contabilidad"
                    .FieldName = "Contabilidad"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "AL"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 148
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 600
                    .Coord_Y = 185
                    .Description = "Diplomado"
                    .FieldName = "Diplomado"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "AM"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 152
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 600
                    ' Row 10: Y = 5 + 10 × 20 = 205, one row below the bottom of every other
                    ' column.
                    .Coord_Y = 205
                    .Description = "Cursos y/o Talleres"
                    .FieldName = "CursosYTalleres"
                    .FieldType = obe_Template_Field_Type.INTEGER_NUMBER
                    .isMandatory = False
                    .Length = 50
                    .Letter = "AN"
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    ' Entry 39, the last of forty, so TabIndex = 39 × 4 = 156.
                    .TabIndex = 156
                End With
                fields.Add(iField)
                ' Returns the newly built collection; this class keeps no reference to it.
                Return fields
            Catch ex As System.Exception
                ' The prefix differs from the one in CLS_RH_Domicilio, which tells the two
                ' builders apart in console output.
                Console.WriteLine("Error colocando el campo : " + ex.Message)
                ' Rethrows the caught exception object after logging. Because it uses Throw ex,
                ' the exception's stack trace is restarted at this method.
                Throw ex
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Template for an employee's home address: ten entries in a single column, mostly free text,
    ''' with the same constant-and-accessor pattern as the academic template.
    ''' </summary>
    Public Class CLS_RH_Domicilio : Inherits CLS_InternalBook
        ''' <summary>
        ''' Public constant returned by both accessors. Like the other book name, its value is
        ''' compiled into any caller that uses it.
        ''' </summary>
        Public Const m_BookName As String = "RH_Domicilio_Sist"
        ''' <summary>
        ''' Lets callers read the name without creating an instance.
        ''' </summary>
        Public Shared Function getBookName() As String
            Return m_BookName
        End Function
        ''' <summary>
        ''' Instance property that returns the same constant as getBookName.
        ''' </summary>
        Public ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property
        ''' <summary>
        ''' Builds a new ten-entry collection on each call, all at X = 5, with Y from 5 to 185 and
        ''' TabIndex from 0 to 36. It uses the same 20-unit row step and steps of 4 in TabIndex as
        ''' the academic template.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                Dim fields As New CLS_Template_Field_Collection()
                Dim iField As New CLS_Template_Fields()
                With iField
                    ' Same spacing rule: entry n sits at Y = 5 + 20 × n, so the phone entry, entry
                    ' 9, lands at 185.
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "(calle)"
                    .FieldName = "Calle"
                    .FieldType = obe_Template_Field_Type.STRING
                    ' Street is the only mandatory entry; all nine others set isMandatory to
                    ' False.
                    .isMandatory = True
                    .Length = 50
                    ' No entry in this template sets a Letter.
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 0
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "(entre calle)"
                    .FieldName = "entrecalle"
                    .FieldType = obe_Template_Field_Type.STRING
                    .isMandatory = False
                    ' Length 250 is used for the cross street and for the five clave and
                    ' descripcion entries, while street, exterior, interior and phone keep 50.
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 4
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "(exterior)"
                    .FieldName = "Exterior"
                    .FieldType = obe_Template_Field_Type.STRING
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 8
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "(interior)"
                    .FieldName = "Interior"
                    .FieldType = obe_Template_Field_Type.STRING
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 12
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "(clave país)"
                    .FieldName = "clavepais"
                    ' clavepais, claveentidadfed, clavelocalidad and clavemunicipio are STRING
                    ' entries of Length 250, not numeric entries.
                    .FieldType = obe_Template_Field_Type.STRING
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 16
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "(clave entidad federativa)"
                    .FieldName = "claveentidadfed"
                    .FieldType = obe_Template_Field_Type.STRING
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 20
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "(clave de la localidad)"
                    .FieldName = "clavelocalidad"
                    .FieldType = obe_Template_Field_Type.STRING
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 24
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "(clave municipio)"
                    .FieldName = "clavemunicipio"
                    .FieldType = obe_Template_Field_Type.STRING
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 28
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = "(descripcion_pais)"
                    .FieldName = "descripcionpais"
                    .FieldType = obe_Template_Field_Type.STRING
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    .TabIndex = 32
                End With
                fields.Add(iField)
                iField = New CLS_Template_Fields()
                With iField
                    .Coord_X = 5
                    .Coord_Y = 185
                    .Description = "(telefono)"
                    ' This FieldName is in capitals, unlike the others here, so any lookup that
                    ' compares names case-sensitively must use TELEFONO exactly.
                    .FieldName = "TELEFONO"
                    ' The only entry in either template typed CANTIDAD; every other entry in this
                    ' template is STRING.
                    .FieldType = obe_Template_Field_Type.CANTIDAD
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = obe_Template_Section_Type.Employee
                    ' TabIndex 36 = 9 × 4, the last entry.
                    .TabIndex = 36
                End With
                fields.Add(iField)
                ' Returns the ten-entry collection; a new one is built on every call.
                Return fields
            Catch ex As System.Exception
                ' A different prefix from the academic builder's catch block keeps the two apart
                ' in console output.
                Console.WriteLine("Error descripcion : " + ex.Message)
                ' Passes the same exception on to the caller after logging, so callers still see
                ' the failure.
                Throw ex
            End Try
        End Function
    End Class
#End Region

End Namespace

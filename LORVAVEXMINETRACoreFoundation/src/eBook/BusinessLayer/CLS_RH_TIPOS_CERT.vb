' Gives an internal book its fixed name and defines a four-field entry form, inheriting from
' CLS_InternalBook. The name function and name property read one constant and shadow the base
' members of the same signature. GetTemplateFieldStruct is shared and stateless. It builds a new
' collection on each call, with fields in a single column whose tab order follows their vertical
' position.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.ModelLayer
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports LORVAVEX.MINETRA.CoreFoundation.LogicLayer

Namespace eBook.BusinessLayer
Public Class CLS_RH_TIPOS_CERT
    Inherits CLS_InternalBook

    ''' <summary>
    ''' Read by both getBookName and BookName.
    ''' </summary>
    Public Const m_BookName As String = "RH_Tipos_Cert_Sist"

    Public Overloads Shared Function getBookName() As String
        Return m_BookName
    End Function

    Public Overloads ReadOnly Property BookName() As String
        Get
            Return m_BookName
        End Get
    End Property
    ''' <summary>
    ''' Position and tab order follow one pattern: field n (counting from 0) sits at Y = 5 + 20n
    ''' with TabIndex 4n. The last field, n = 3, therefore lands at Y 65 with TabIndex 12.
    ''' </summary>
    Public Overloads Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Dim objTemplateFields_List As New CLS_Template_Field_Collection
        Try

            Dim objFields As New CLS_Template_Fields

            With objFields
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Nombre del Tipo de Certificación"
                .FieldName = "Tipo_Cert_ID"
                .FieldType = DATA_TYPE_ALPHANUMERIC
                ' This name field and the Vigencia_dias field are the two mandatory entries.
                ' Comentarios and Inactivo are flagged optional.
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            objTemplateFields_List.Add(objFields)

            objFields = New CLS_Template_Fields
            With objFields
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Comentarios"
                .FieldName = "Comentarios"
                .FieldType = DATA_TYPE_MEMO
                .isMandatory = False
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
            End With
            objTemplateFields_List.Add(objFields)

            objFields = New CLS_Template_Fields
            With objFields
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Inactivo"
                .FieldName = "Inactivo"
                .FieldType = DATA_TYPE_MEMO
                .isMandatory = False
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 8
            End With
            objTemplateFields_List.Add(objFields)

            ' Vigencia_dias is appended last. Unlike the two optional memo fields above it, it is
            ' mandatory and has length 50 rather than 250.
            objFields = New CLS_Template_Fields
            With objFields
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Vigencia (Días)"
                .FieldName = "Vigencia_dias"
                .FieldType = DATA_TYPE_MEMO
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 12
            End With
            objTemplateFields_List.Add(objFields)

            Return objTemplateFields_List
        Catch ex As Exception
            ' Logs with the class and method name, then rethrows, so the caller still receives the
            ' exception.
            Console.WriteLine("Error in CLS_RH_TIPOS_CERT:getTemplateFiledStruct:" & ex.Message)
            Throw ex
        End Try
    End Function

End Class
End Namespace

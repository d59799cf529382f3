Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace eBook.BusinessLayer
    ''' <summary>
    ''' Layout of the RH_Aut_Prof book: two mandatory fields, Autoridad_profesional and Nivel.
    ''' </summary>
    Public Class CLS_RH_AUT_PROF
    Inherits CLS_InternalBook
    '
    '----------------------------------------------
    'Sistema: eBook
    'Clase: CLS_RH_AUT_PROF
    'Requerimiento: Fecha: 28/03/2013
    'Descripcion: Clase que extiende la clase eBook.BusinessLayer.CLS_InternalBook
    '                  y que guarda la información de la plantilla Campo De Certificaciones Y RH

    '
#Region "Constante"
    ''' <summary>
    ''' Must stay equal to the literals returned by getBookName and BookName below.
    ''' </summary>
    Public Const m_BookName As String = "RH_Aut_Prof"

    Public Overloads Shared Function getBookName() As String
      Return "RH_Aut_Prof"
    End Function
#End Region

    Public Overloads ReadOnly Property BookName() As String
      Get
        Return "RH_Aut_Prof"
      End Get
    End Property

    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
      Try
        'Inicializar la colección de definiciones
        Dim TemplateFieldStruct As New eBook.BusinessLayer.CLS_Template_Field_Collection
        'Inicializar definición de campos
        Dim tmpField As New eBook.BusinessLayer.CLS_Template_Fields
        '------------------------
        '-- Campo De Certificaciones Y 
        '------------------------
        '
        'Coord_X: 5  Coord_Y: 5
        'Descripcion: Autoridad profesional
        'TabIndex: 0
        '
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 5
        tmpField.Description = "Autoridad profesional"
        ' FieldName uses an underscore where Description has a space. The two strings are set
        ' independently.
        tmpField.FieldName = "Autoridad_profesional"
        tmpField.FieldType = 1
        tmpField.isMandatory = True
        tmpField.Length = 50
        tmpField.Letter = String.Empty
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 0
        '
        TemplateFieldStruct.Add(tmpField)
        '
        'Coord_X: 5  Coord_Y: 25
        'Descripcion: Nivel
        'TabIndex: 4
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        ' Sits 20 below the first field with TabIndex 4, the same spacing the other RH books use.
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 25
        tmpField.Description = "Nivel"
        tmpField.FieldName = "Nivel"
        tmpField.FieldType = 1
        tmpField.isMandatory = True
        tmpField.Length = 50
        tmpField.Letter = String.Empty
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 4
        '
        TemplateFieldStruct.Add(tmpField)
        '
        Return TemplateFieldStruct
      Catch ex As Exception
        ' Logs and rethrows, so the caller sees the failure.
        Console.WriteLine("getTemplateFieldStruct_Error: " & ex.Message)
        Throw ex
      End Try
    End Function

  End Class
End Namespace

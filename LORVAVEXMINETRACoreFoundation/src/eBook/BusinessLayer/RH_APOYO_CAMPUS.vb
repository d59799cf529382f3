' Holds two classes tied to the "RH_Apoyo_Sist" book. CLS_RELATED_FILE loads the attachment stored
' for one record of that book through CLS_FileAttach and copies its path, name, content type and
' bytes into its own properties. CLS_RH_APOYO_CAMPUS names the book and builds its six-field
' template. The two share only the book-name literal, which CLS_RELATED_FILE repeats instead of
' reading the constant.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer
  ''' <summary>
  ''' Every property starts as an empty string or a zero-length array, so an instance for which no
  ''' attachment was found reads as empty rather than Nothing.
  ''' </summary>
  Public Class CLS_RELATED_FILE
    Public Property fileName As String = String.Empty
    ''' <summary>
    ''' Extensión, Ejemplo: .pdf
    ''' </summary>
    Public Property extension As String = String.Empty
    Public Property fullPath As String = String.Empty
    ''' <summary>
    ''' A zero Length here means no attachment was loaded.
    ''' </summary>
    Public Property fileData As Byte() = New Byte() {}

    Public Sub New()
      'do nothing
    End Sub

    ''' <summary>
    ''' Looks up the attachment for one record by bookCode. If none exists, every property keeps its
    ''' empty default and no exception is raised by this method.
    ''' </summary>
    Public Sub New(bookCode As Int32)
      ' Chains to the parameterless constructor so any setup placed there also runs for this
      ' overload.
      Me.New
      '
      Dim bookEBO As New CLS_FileAttach()
      '
      Dim fileData As CLS_FileAttachInfo = bookEBO.GetFileAttach("RH_Apoyo_Sist", bookCode, True)
      ' Treats both Nothing and a record whose Id is zero or negative as absent.
      Dim existeData As Boolean = (fileData IsNot Nothing AndAlso fileData.Id > 0)
      If existeData Then
        Me.fullPath = fileData.FileName
        ' Path.GetFileName strips the folder part of the stored path, for example
        ' "folder\report.pdf" becomes "report.pdf".
        Me.fileName = System.IO.Path.GetFileName(Me.fullPath)
        ' extension takes the record's ContentType value as stored.
        Me.extension = fileData.ContentType
        Me.fileData = fileData.FileData
      End If
    End Sub

  End Class

  Public Class CLS_RH_APOYO_CAMPUS
        Inherits CLS_InternalBook
        '
        '----------------------------------------------
        'Sistema: eBook
        'Clase: CLS_RH_APOYO_CAMPUS
        'Requerimiento: Fecha:18/12/2012
        'Descripcion: Clase que extiende la clase eBook.BusinessLayer.CLS_InternalBook
        '                  y que guarda la información del libro de RH de apoyo

        '
#Region "Constante"
        ''' <summary>
        ''' Same string used by CLS_RELATED_FILE's lookup and returned by getBookName and BookName;
        ''' change every occurrence together.
        ''' </summary>
        Public Const m_BookName As String = "RH_Apoyo_Sist"

        Public Overloads Shared Function getBookName() As String
            Return "RH_Apoyo_Sist"
        End Function
#End Region

        Public Overloads ReadOnly Property BookName() As String
            Get
                Return "RH_Apoyo_Sist"
            End Get
        End Property

        ''' <summary>
        ''' Six fields follow Coord_X 5, Coord_Y = 5 + 20·n, TabIndex = 4·n. Costo (n = 5) ends at Y
        ''' 105 with TabIndex 20.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                'Inicializar la colección de definiciones
                Dim TemplateFieldStruct As New eBook.BusinessLayer.CLS_Template_Field_Collection
                'Inicializar definición de campos
                Dim tmpField As New eBook.BusinessLayer.CLS_Template_Fields
                '------------------------
                '--Apoyo a RH
                '------------------------
        '
        'Coord_X: 5  Coord_Y: 5
        'Descripcion: Nombre
        'TabIndex: 0
        '
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 5
        tmpField.Description = "Nombre"
        tmpField.FieldName = "Nombre"
        tmpField.FieldType = 1
        ' Nombre, Descripcion and Objetivo are the mandatory fields; Proveedor, Contacto and Costo
        ' are optional.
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
        'Descripcion: Descripcion
        'TabIndex: 4
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 25
        tmpField.Description = "Descripcion"
        tmpField.FieldName = "Descripcion"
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
        'Coord_X: 5  Coord_Y: 45
        'Descripcion: Objetivo
        'TabIndex: 8
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 45
        tmpField.Description = "Objetivo"
        tmpField.FieldName = "Objetivo"
        tmpField.FieldType = 1
        tmpField.isMandatory = True
        tmpField.Length = 50
        tmpField.Letter = String.Empty
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 8
        '
        TemplateFieldStruct.Add(tmpField)
        '
        'Coord_X: 5  Coord_Y: 65
        'Descripcion: Proveedor
        'TabIndex: 12
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 65
        tmpField.Description = "Proveedor"
        tmpField.FieldName = "Proveedor"
        tmpField.FieldType = 4
        tmpField.isMandatory = False
        tmpField.Length = 50
        tmpField.Letter = String.Empty
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 12
        '
        TemplateFieldStruct.Add(tmpField)
        '
        'Coord_X: 5  Coord_Y: 85
        'Descripcion: Contacto
        'TabIndex: 16
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 85
        tmpField.Description = "Contacto"
        tmpField.FieldName = "Contacto"
        tmpField.FieldType = 4
        tmpField.isMandatory = False
        tmpField.Length = 50
        tmpField.Letter = String.Empty
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 16
        '
        TemplateFieldStruct.Add(tmpField)
        '
        'Coord_X: 5  Coord_Y: 105
        'Descripcion: Costo
        'TabIndex: 20
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 105
        tmpField.Description = "Costo"
        tmpField.FieldName = "Costo"
        ' Costo is the only FieldType 10 field in this template and the only one with a non-empty
        ' Letter ("$").
        tmpField.FieldType = 10
        tmpField.isMandatory = False
        tmpField.Length = 50
        tmpField.Letter = "$"
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 20
        '
        TemplateFieldStruct.Add(tmpField)
                '
                Return TemplateFieldStruct
            Catch ex As Exception
                ' The message is logged to the console and the exception rethrown, so callers see
                ' the failure.
                Console.WriteLine("getTemplateFieldStruct_Error: " & ex.Message)
                Throw ex
            End Try
        End Function

    End Class
End Namespace

' Describes one option type. FieldName gives its column names, and eMinetraElement numbers the
' element kinds from 1 to 8.
Namespace Welravia.EntityObjects
Public Class CLS_OptionTypeInfo
#Region "Properties"
#Region "Field Names"
''' <summary>
''' The OptionType property is stored under the Name constant, and the Icon property under the
''' IconPath constant.
''' </summary>
Public Class FieldName
    Public Const Id As String = "Id"
    Public Const Name As String = "tipo02"
    Public Const Path As String = "ruta02"
    Public Const IconPath As String = "icon02"
End Class
#End Region

#Region "Enums"
''' <summary>
''' None = 0 is also the value an unset eMinetraElement variable holds.
''' </summary>
Public Enum eMinetraElement
    None = 0
    Book = 1
    Vista = 2
    Reporte = 3
    CuboDeDatos = 4
    Subconjunto = 5
    Integrador = 6
    Procedimiento = 7
    ListaDeTareas = 8
End Enum
#End Region

    Public Property Id() As Integer
    ''' <summary>
    ''' OptionType, Path and Icon start as String.Empty.
    ''' </summary>
    Public Property OptionType() As String = String.Empty
    Public Property Path() As String = String.Empty
    Public Property Icon() As String = String.Empty
#End Region
End Class
End Namespace

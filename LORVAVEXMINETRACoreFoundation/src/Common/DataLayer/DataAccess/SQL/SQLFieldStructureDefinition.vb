Imports System.Data.SqlClient

Namespace Common.DataLayer.DataAccess.SQL

    ''' <summary>
    ''' Objeto en que se puede definir un tipo a partir de su declaración SQL, representar uno ya existente del schema de una tabla.
    ''' </summary>
    Public Class SQLFieldStructureDefinition

        ''' <summary>
        ''' Nombre del campo
        ''' </summary>
        Public Property FieldName As String = String.Empty

        ''' <summary>
        ''' Tipo de datos del campo
        ''' </summary>
        Public Property FieldType As SqlDbType

        ''' <summary>
        ''' Indica que si el campo acepta nulos o no
        ''' </summary>
        Public Property IsNullable As Boolean

        ''' <summary>
        ''' Indica que el campo generado automáticamente por el servidor al hacer la inserción
        ''' </summary>
        Public Property IsIdentity As Boolean

        ''' <summary>
        ''' Indica que si el campo es parte de la llave primaria
        ''' </summary>
        Public Property IsPrimaryKey As Boolean

    End Class

End Namespace

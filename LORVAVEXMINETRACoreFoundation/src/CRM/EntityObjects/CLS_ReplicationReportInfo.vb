' Holds one replication report row: when a process ran, for which hotel, a comment, and whether it
' ended with an error. Field_ constants give the matching column names, and each property wraps a
' private backing field that carries its default.
Namespace CRM.EntityObjects

    'ZETIQUETA: CLASES ENTIDAD

    ''' <summary>
    ''' Fecha de Creación: 06/Nov/2020
    ''' Descripción: Clase entidad que contiene los atributos y propiedades de la tabla 
    ''' t_CTL_ReplicationReport 
    ''' </summary>
    Public Class CLS_ReplicationReportInfo

#Region "CONSTANTES NOMBRES DE CAMPO"
        ''' <summary>
        ''' Id maps to num_doc, the same key column name the other CRM entity classes use.
        ''' </summary>
        Public Const Field_Id As String = "num_doc"
        Public Const Field_ProcessDate As String = "ProcessDate"
        Public Const Field_HotelId As String = "HotelId"
        Public Const Field_Comment As String = "Comment"
        Public Const Field_HasError As String = "HasError"

#End Region

#Region "VARIABLES LOCALES"
        ''' <summary>
        ''' Id and HotelId start at zero and HasError at False until they are set.
        ''' </summary>
        Private _Id As Int32
        ''' <summary>
        ''' An unset ProcessDate reads as 1 January 1900 rather than Date.MinValue, so code testing
        ''' for "no date" must compare against this value.
        ''' </summary>
        Private _ProcessDate As Date = #1/1/1900#
        Private _HotelId As Int32
        Private _Comment As String = String.Empty
        Private _HasError As Boolean
#End Region

#Region "PROPIEDADES"

        Public Property Id As Int32
            Get
                Return _Id
            End Get
            Set(value As Int32)
                _Id = value
            End Set
        End Property

        Public Property ProcessDate As Date
            Get
                Return _ProcessDate
            End Get
            Set(value As Date)
                _ProcessDate = value
            End Set
        End Property

        Public Property HotelId As Int32
            Get
                Return _HotelId
            End Get
            Set(value As Int32)
                _HotelId = value
            End Set
        End Property

        Public Property Comment As String
            Get
                Return _Comment
            End Get
            Set(value As String)
                ' The setter does no checks, so assigning Nothing replaces the empty-string
                ' default with Nothing.
                _Comment = value
            End Set
        End Property

        Public Property HasError As Boolean
            Get
                Return _HasError
            End Get
            Set(value As Boolean)
                _HasError = value
            End Set
        End Property

#End Region

    End Class

End Namespace

' Holds one pairing of a source field name with a target field name, as two plain read-write
' properties with no other logic.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Namespace eBook.BusinessLayer
Public Class CLS_FIELDRELATION
    Private _sourceField As String
    Private _targetField As String
    Public Property SourceField() As String
        Get
            Return Me._sourceField
        End Get
        Set(ByVal Value As String)
            Me._sourceField = Value
        End Set
    End Property
    Public Property TargetField() As String
        Get
            Return Me._targetField
        End Get
        Set(ByVal Value As String)
            Me._targetField = Value
        End Set
    End Property
End Class
End Namespace

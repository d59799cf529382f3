' Plain data holder for one dashboard operation configuration row, with auto-properties and no
' logic of its own.
Namespace eBOOK.DataLayer
Public Class CLS_DashBoardOperationConfig
    ''' <summary>
    ''' Id, nVar and Renglon are Int32 values and default to 0 when not assigned.
    ''' </summary>
    Public Property Id As Int32

    ''' <summary>
    ''' Every String property starts as String.Empty rather than Nothing, so a new instance can be
    ''' read without null checks.
    ''' </summary>
    Public Property Encabezado As String = String.Empty
    Public Property CNivelD As String = String.Empty
    Public Property Departamento As String = String.Empty
    Public Property Oper1 As String = String.Empty
    Public Property Oper2 As String = String.Empty
    Public Property Oper3 As String = String.Empty
    ''' <summary>
    ''' Defaults to False until set.
    ''' </summary>
    Public Property Print_Row As Boolean
    Public Property C100 As String = String.Empty
    Public Property D100 As String = String.Empty
    Public Property nVar As Int32
    Public Property Renglon As Int32
    Public Property Anexo As String = String.Empty
    Public Property CampoCrystal1 As String = String.Empty
    Public Property CampoCrystal2 As String = String.Empty
    Public Property CampoCrystal3 As String = String.Empty
    Public Property CuentaContable As String = String.Empty

End Class
End Namespace

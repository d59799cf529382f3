' Holds a hotel's identity, server address and port, connection status and administrator email.
' String properties start empty rather than Nothing, Port starts at zero and StatType at "F".
Namespace CRM.EntityObjects
    Public Class CLS_HotelInfo
        Public Property Id As Long
        Public Property Code As String = String.Empty
        Public Property Name As String = String.Empty
        Public Property Description As String = String.Empty
        Public Property Server As String = String.Empty
        Public Property Port As Integer
        Public Property StatType As Char = "F"c
        Public Property ConnectionStatus As String = String.Empty
        Public Property EmailHotelAdministrator As String = String.Empty
    End Class


End Namespace

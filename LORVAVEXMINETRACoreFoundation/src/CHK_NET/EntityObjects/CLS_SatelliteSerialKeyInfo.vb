' Holds one serial key record: its program code, key text, creation and expiration dates, active
' flag, and the linked sale code and quantity.
Namespace Chk_Net.EntityObjects
    Public Class CLS_SatelliteSerialKeyInfo
        Public Property ProgramCode As String
        Public Property SerialKey As String
        Public Property CreationDate As Date
        Public Property IsActive As Boolean
        Public Property ExpirationDate As Date
        Public Property SaleCode As String
        Public Property SaleQuantity As Double
    End Class

End Namespace

' Holds one satellite program's registration, with FieldName keys spelled exactly like the
' properties.
Namespace CHK_NET.EntityObjects
Public Class CLS_SatelliteInfo
  ''' <summary>
  ''' In Visual Basic, properties declared in a class without an access modifier are Public.
  ''' </summary>
  Property ProgramCode As String
  Property SerialKey As String
  Property CreationDate As Date
  Property IsActive As Boolean
  Property ExpirationDate As Date
  Property Version As String
  Public Class FieldName
    Public Const ProgramCode As String = "ProgramCode"
    Public Const SerialKey As String = "SerialKey"
    Public Const CreationDate As String = "CreationDate"
    Public Const IsActive As String = "IsActive"
    Public Const ExpirationDate As String = "ExpirationDate"
    Public Const Version As String = "Version"
  End Class
End Class
End Namespace

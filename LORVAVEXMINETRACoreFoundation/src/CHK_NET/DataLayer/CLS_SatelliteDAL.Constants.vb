Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Namespace CHK_NET.DataLayer
Partial Public Class CLS_SatelliteDAL

    ''' <summary>
    ''' Column names of the Satellite table: the entity's own FieldName keys.
    ''' </summary>
    Private Class LITERALS
        Inherits CLS_SatelliteInfo.FieldName
    End Class

    ''' <summary>
    ''' Messages of the argument checks.
    ''' </summary>
    Private Class XLS
        Public Const Translation_Required_ProgramCode As String = "Se requiere el código del programa."
        Public Const Translation_Required_SerialKey As String = "Se requiere la serie del programa."
    End Class

    ''' <summary>
    ''' SQL of the Satellite table (System database). The registration batches are joined in this
    ''' order: count of the program's rows, the permanent flag, the insert block when the program
    ''' has no row, and the update of the existing row otherwise.
    ''' </summary>
    Private Class SQL
        Public Const DateFormat As String = "yyyy-MM-dd HH:mm:ss"
        Public Const SqlSatellite As String = "SELECT * FROM Satellite WHERE ProgramCode = '{0}'"
        Public Const SqlSatellites As String = "SELECT * FROM Satellite ORDER BY ProgramCode"
        Public Const SqlSatelliteCount As String = "DECLARE @ProgramCode NVARCHAR(50) = '{0}'" & vbCrLf &
                                                   "DECLARE @Count INT = (SELECT COUNT(*) FROM Satellite WHERE ProgramCode = @ProgramCode)"
        Public Const Satellite_Permanente As String = "DECLARE @Permanente INT = (SELECT COUNT(*) FROM Satellite WHERE ProgramCode = @ProgramCode AND ISNULL(SerialKey, '') <> '')"
        Public Const SqlCodeSystemBeginWithoutSerialKey As String = "IF @Count = 0 AND @Permanente = 0" & vbCrLf & "BEGIN"
        Public Const SqlCodeSystemBegin As String = "IF @Count = 0" & vbCrLf & "BEGIN"
        Public Const SqlCodeSystemEnd As String = "END"
        Public Const SqlCodeSystemBegin2 As String = "ELSE"
        Public Const InsertSatelliteRegistrationWithoutSerialKey As String = "INSERT INTO Satellite (ProgramCode, SerialKey, CreationDate, IsActive, ExpirationDate, Version) VALUES ('{0}', '', GETDATE(), 1, '{1}', '{2}')"
        Public Const InsertSatelliteRegistration As String = "INSERT INTO Satellite (ProgramCode, SerialKey, CreationDate, IsActive, ExpirationDate) VALUES ('{0}', '{1}', GETDATE(), 1, '{2}')"
        Public Const UpdateSatelliteVersion As String = "UPDATE Satellite SET Version = '{1}' WHERE ProgramCode = '{0}'"
        Public Const UpdateSatelliteRegistration As String = "UPDATE Satellite SET SerialKey = '{0}', ExpirationDate = '{1}', IsActive = 1 WHERE ProgramCode = '{2}'"
        Public Const DeleteSatellite As String = "DELETE FROM Satellite WHERE {0} = '{1}'"
    End Class

End Class
End Namespace

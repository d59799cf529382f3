Namespace Welravia.DataLayer

    ''' <summary>
    ''' Text formats of the dates written into the Welravia SQL.
    ''' </summary>
    Public Module ModFormatos
        Public Const FormatoSqlDate As String = "yyyy-MM-dd HH:mm:ss"
        Public Const FormatoSqlShortDate As String = "yyyy-MM-dd"
    End Module

    ''' <summary>
    ''' NIVCOD patterns (LIKE) of each kind of menu: every kind has its own root letter, and the
    ''' codes below a root append two digits per level (A01, A0101...).
    ''' </summary>
    Public Class NIVCODConst
        Public Const NIVCOD_MAINMENU As String = "A%"
        Public Const NIVCOD_TOOLSMENU As String = "B%"
        Public Const NIVCOD_SHORTCUTMENU As String = "C%"
        Public Const NIVCOD_QUERYMENU As String = "D%"
        Public Const NIVCOD_REPORTMENU As String = "E%"
        Public Const NIVCOD_PROCESSMENU As String = "F%"
        Public Const NIVCOD_TREEMENU_SCREENING As String = "G%"
    End Class

    Public Class NIVMEN00Const
        Public Const Str_TableName As String = "NIVMEN00"
        Public Const Col_PRGSHT As String = "PRGSHT"
    End Class

    ''' <summary>
    ''' Columns of WELRAVIA_RIBBON_CONFIGURATION.
    ''' </summary>
    Public Class Rb_ConfigurationFields
        Public Const ParentId As String = "ParentId"
        Public Const Descripcion As String = "Descripcion"
        Public Const ItemType As String = "ItemType"
    End Class

    ''' <summary>
    ''' SQL of the audit log (Bitacora): {0} user id, {1} time of day, {2} log type, {3} message,
    ''' {4} station; the date is the server's.
    ''' </summary>
    Public Class SqlBitcZone
        Public Class Sql
            Public Class Bitacora
                Public Const _insert As String = "INSERT INTO Bitacora (UserId, CreationDate, CreationHour, LogType, [Message], Station) VALUES ({0}, GETDATE(), '{1}', {2}, '{3}', '{4}')"
            End Class
        End Class
    End Class

    Partial Public Class CLS_CONFIG99
        Private Const TABLE_NAME_CONFIG As String = "WELRAVIA_CONFIGURATION"
        ''' <summary>
        ''' The last option type id handed out, and the statement that hands out the next one.
        ''' </summary>
        Private Const SQL_GET_CFGLASTOPTION As String = "SELECT TOP 1 ISNULL([ConfigurationOptionId], 0) FROM [WELRAVIA_CONFIGURATION]"
        Private Const SQL_SET_CFGLASTOPTION As String = "UPDATE [WELRAVIA_CONFIGURATION] SET [ConfigurationOptionId] = ISNULL([ConfigurationOptionId], 0) + 1; SELECT TOP 1 [ConfigurationOptionId] FROM [WELRAVIA_CONFIGURATION]"
    End Class

End Namespace

Namespace Welravia.ItemsAttributes
    ''' <summary>
    ''' The product version table and its columns.
    ''' </summary>
    Public Class WelraviaProduct
        Public Const TableName As String = "WELRAVIA_PRODUCT"
        Public Const Id As String = Welravia.EntityObjects.CLS_ProductInfo.Field_Id
        Public Const WelraviaVersion As String = Welravia.EntityObjects.CLS_ProductInfo.Field_WelraviaVersion
    End Class
End Namespace

Namespace CHK_NET.DataLayer
''' <summary>
''' Script texts for creating and upgrading each database, read from embedded resources when the
''' module is first accessed. The fields are public and writable, so any assignment changes what
''' later callers run.
''' </summary>
Public Module ModGlobal
    Public eBookCreateDatabaseScript As String = My.Resources.CreateDatabaseScript
    Public PassCreateDatabaseScript As String = My.Resources.PassCreateDatabaseScript
    Public WelraviaCreateDatabaseScript As String = My.Resources.WelraviaCreateDatabaseScript
    Public eBookUpgradeScript As String = My.Resources.UpgradeScript
    Public PassUpgradeScript As String = My.Resources.PassUpgradeScript
    Public WelraviaUpgradeScript As String = My.Resources.WelraviaUpgradeScript
    Public SPUpdateRelationalCreateScript As String = My.Resources.SPUpdateRelationalCreateScript
    Public SPSaveRelationalCreateScript As String = My.Resources.SPSaveRelationalCreateScript
    Public SplitFunctionCreateScript As String = My.Resources.SplitFunctionCreateScript
    Public MinetraCreateDatabaseScript As String = My.Resources.MinetraCreateDatabaseScript
    Public MinetraUpgradeScript As String = My.Resources.MinetraUpgradeScript
    ' The licence server's database and the field catalogue (catalogos) that every project's eBook
    ' database reads; no project creates them, so their scripts are run as they are given.
    Public LicenseCreateDatabaseScript As String = My.Resources.LicenseCreateDatabaseScript
    Public CatalogosCreateDatabaseScript As String = My.Resources.CatalogosCreateDatabaseScript

    ''' <summary>
    ''' Message format of the CHK_NET data layer errors ({0}: the original message), and the text
    ''' format of the dates it stores.
    ''' </summary>
    Public Const GBL_AREA_NAMESPACE_CHK_NET As String = "CHK_NET: {0}"
    Public Const FORMAT_STR_DATETIME As String = "yyyy-MM-dd HH:mm:ss"

End Module
End Namespace

' Reads and edits the pages, groups and menu options held in WELRAVIA_RIBBON_CONFIGURATION.
' Lookups return DataTables or scalar Ids. InsertParent and InsertChild add rows and return the
' new identity, which later calls can take as ParentId, PageId or GroupId. Most methods build SQL
' text with single quotes doubled in string values and run it through SqlHelper with the instance
' ConnectionString. RibbonGetFieldValue and RibbonUpdateOrder instead open their own SqlConnection
' and pass values as parameters.
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.ItemsAttributes
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Text
Imports LORVAVEX.EVRERA

Namespace Welravia.DataLayer

''' <summary>
''' Pages, groups and options share WELRAVIA_RIBBON_CONFIGURATION and are linked by ParentId. Pages
''' are ItemType 1 with ParentId 0, and groups directly under a page are ItemType 2.
''' </summary>
Public Class CLS_RibbonConfiguration

  Private da As SqlClient.SqlDataAdapter
  Private cb As SqlClient.SqlCommandBuilder

  ''' <summary>
  ''' ConnectionString is taken from the global configuration only when that value is non-empty;
  ''' otherwise it stays Nothing until a caller sets it.
  ''' </summary>
  Sub New()

    If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.WelraviaConnectionString) Then
      ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.WelraviaConnectionString
    End If

  End Sub

  Public Property ConnectionString As String

  ''' <summary>
  ''' This reads WELRAVIA_PRODUCT, not the ribbon table.
  ''' </summary>
  Public Function GetSimpleTable() As DataTable
    Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable("SELECT * FROM WELRAVIA_PRODUCT", Me.ConnectionString)
  End Function

  Public Function GetUnassignedOptionMenu() As DataTable
    Dim returnValue As DataTable
    Dim sqlCommand As StringBuilder
    ' Selects option rows (ItemType 5) with ProgramCode NA_PROCNASA whose ProgramCode is not among
    ' the MenuOptionId values of page rows (ItemType 1).
    sqlCommand = New StringBuilder("SELECT  * " +
                                   "FROM WELRAVIA_RIBBON_CONFIGURATION " +
                                   "WHERE ItemType=5 " +
                                   "AND   ProgramCode NOT IN ( " +
                                   "SELECT :OptionCode   " +
                                   "UNION ALL " +
                                   "SELECT RC_ParentId.MenuOptionId  " +
                                   "FROM WELRAVIA_RIBBON_CONFIGURATION RC_ParentId " +
                                   "WHERE RC_ParentId.ItemType=1) " +
                                   "AND ProgramCode='NA_PROCNASA' ")
    ' The line break ends the query before the appended -- line, so that note is sent as a SQL
    ' comment and does not swallow the WHERE clause.
    sqlCommand.AppendLine()
    sqlCommand.AppendLine("--NOT IN (1usuario,2grupoUsuarios,3NI,4NI, 6SEPARATOR) AND ItemType NOT IN (1usuario,2grupoUsuarios,3NI,4NI, 6SEPARATOR)")
    returnValue = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sqlCommand.ToString, ConnectionString)

    Return returnValue
  End Function

  Public Function PageAlreadyExists(PageName As String) As Boolean
    Dim returnValue As Boolean
    Dim sqlCommand As StringBuilder
    Dim tValue As Object

    sqlCommand = New StringBuilder

    ' The escaped page name fills both {1} and {3} and is matched only as a top-level page
    ' (ItemType 1, ParentId 0). The batch returns that page's Id, or 0 when there is none.
    sqlCommand.AppendLine(String.Format("IF EXISTS (SELECT 1 FROM WELRAVIA_RIBBON_CONFIGURATION WHERE {0}=1 AND {2}='{1}' AND {4}={5} ) " +
                                        "SELECT Id FROM WELRAVIA_RIBBON_CONFIGURATION WHERE {0}=1 AND {2}='{3}' AND {4}={5} " +
                                        "ELSE SELECT 0",
                                        Rb_ConfigurationFields.ItemType,
                                        Replace(PageName, "'", "''"),
                                        Rb_ConfigurationFields.Descripcion,
                                        Replace(PageName, "'", "''"),
                                        Rb_ConfigurationFields.ParentId,
                                        0))

    ' Only looks the page up: CreateRibbonPageOptions inserts a new page itself (InsertParent), as it needs its Id.
    tValue = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(sqlCommand.ToString, ConnectionString)
    ' Only a positive numeric result counts: a page with Id 12 gives 12 and True, while the ELSE
    ' branch's 0 gives False.
    returnValue = ((tValue IsNot Nothing) AndAlso IsNumeric(tValue) AndAlso CInt(tValue) > 0)
    PageAlreadyExists = returnValue
  End Function

  Public Function GetOptionMenu() As DataTable
    Dim returnValue As DataTable
    Dim sqlCommand As StringBuilder
    ' Left out: 1 usuario, 2 grupoUsuarios, 3 and 4 NI, 6 SEPARATOR.
    sqlCommand = New StringBuilder("SELECT * " +
                                   "FROM WELRAVIA_RIBBON_CONFIGURATION " +
                                   "WHERE ItemType NOT IN (1,2,3,4,6)")
    sqlCommand.AppendLine()

    returnValue = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sqlCommand.ToString, ConnectionString)
    Return returnValue
  End Function

  ''' <summary>
  ''' Returns the new row's Id, or 0 when the argument is Nothing. Unlike InsertParent it also
  ''' writes MenuOptionId, so it suits rows that carry a menu option.
  ''' </summary>
  Public Function InsertChild(ByVal RibbonConfigurationInfo As CLS_RibbonConfigurationInfo) As Integer
    Dim inserted As Integer = 0
    Dim query As String = ""

    If Not RibbonConfigurationInfo Is Nothing Then

      With RibbonConfigurationInfo

        query = "INSERT INTO [dbo].[WELRAVIA_RIBBON_CONFIGURATION] ( " &
                "[ParentId], " &
                "[Descripcion], " &
                "[MenuOptionId], " &
                "[Orden], " &
                "[ItemType], " &
                "[ProgramCode] " &
                ") VALUES " &
                String.Format("({0}, '{1}', {2}, {3}, {4}, '{5}')", .ParentId, Replace(.Descripcion, "'", "''"), .MenuOptionId, .Order, .ItemType, Replace(.ProgramCode, "'", "''")) &
                "; SELECT CAST(SCOPE_IDENTITY() AS INT)"

        inserted = ((LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(query, Me.ConnectionString)))

      End With

    End If

    Return inserted
  End Function

  ''' <summary>
  ''' Works like InsertChild but leaves MenuOptionId unset. The returned Id is the value that child
  ''' rows take as their ParentId.
  ''' </summary>
  Public Function InsertParent(ByVal RibbonConfigurationInfo As CLS_RibbonConfigurationInfo) As Integer
    Dim inserted As Integer = 0
    Dim query As String = ""

    If Not RibbonConfigurationInfo Is Nothing Then

      With RibbonConfigurationInfo

        query = "INSERT INTO [dbo].[WELRAVIA_RIBBON_CONFIGURATION] ( " &
                "[ParentId], " &
                "[Descripcion], " &
                "[Orden], " &
                "[ItemType], " &
                "[ProgramCode] " &
                ") VALUES " &
                String.Format("({0}, '{1}', {2}, {3}, '{4}')", .ParentId, Replace(.Descripcion, "'", "''"), .Order, .ItemType, Replace(.ProgramCode, "'", "''")) &
                "; SELECT CAST(SCOPE_IDENTITY() AS INT)"

        inserted = ((LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(query, Me.ConnectionString)))

      End With

    End If

    Return inserted
  End Function

  Public Function GetOptionMenu(Opcion, ProgramCode) As Integer
    Dim sqlCommand As String

    ' The placeholders run against argument order: {1} receives Opcion for MenuOptionId and {0}
    ' receives ProgramCode. When several ItemType 7 rows match, TOP 1 with ORDER BY Id DESC picks
    ' the one with the highest Id.
    sqlCommand = String.Format("SELECT TOP 1 Id from WELRAVIA_RIBBON_CONFIGURATION " +
                               "WHERE MenuOptionId='{1}' " +
                               "AND ProgramCode='{0}'" +
                               "AND ItemType=7 " +
                               "ORDER BY Id DESC",
                               Replace(Convert.ToString(ProgramCode), "'", "''"), Replace(Convert.ToString(Opcion), "'", "''"))
    ' The scalar Id is converted to Integer on return.
    GetOptionMenu = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(sqlCommand, Me.ConnectionString)

  End Function

  ''' <summary>
  ''' With no As clause the function returns Object: Nothing for a blank PageName, otherwise a
  ''' DataTable.
  ''' </summary>
  Public Function GetPageConfiguration(PageName As String, Optional ProgramCode As String = Nothing)
    Dim returnValue As Object
    Dim filterPage As String
    Dim sqlCommand As String

    If (String.IsNullOrWhiteSpace(PageName)) Then
      returnValue = Nothing
    Else
      filterPage = String.Empty
      ' The program code narrows the page match only when it is given. Without it, pages with the
      ' same description under any program code all match.
      If Not String.IsNullOrWhiteSpace(ProgramCode) Then
        filterPage = String.Format("AND ProgramCode='{0}' ", Replace(ProgramCode, "'", "''"))
      End If


      sqlCommand = String.Empty
      sqlCommand += String.Format("WITH DATA AS ", "WELRAVIA_RIBBON_CONFIGURATION")
      ' DATA holds the matching page rows (ItemType 1 with the given description, optionally
      ' filtered by program code), escaped the same way as elsewhere.
      sqlCommand += String.Format("(SELECT Id,ParentId FROM {2} WHERE ItemType=1 AND Descripcion='{0}' {1}) ", Replace(PageName, "'", "''"), filterPage, "WELRAVIA_RIBBON_CONFIGURATION")
      sqlCommand += String.Format(",GROUPSET AS (SELECT Id,ParentId FROM {0} ) ", "WELRAVIA_RIBBON_CONFIGURATION")
      sqlCommand += String.Format(",OPTIONSET AS (SELECT Id FROM {0} ) ", "WELRAVIA_RIBBON_CONFIGURATION")
      sqlCommand += String.Format(",OPTIONPARENTASSIGNED AS (SELECT Id,ISNULL(ParentId,0) as ParentId,MenuOptionId,ProgramCode FROM {0} ) ", "WELRAVIA_RIBBON_CONFIGURATION")
      ' The INNER JOIN keeps a row when it is the page, a direct child of the page, or a child of
      ' a row whose parent is the page, which gathers the page, its groups and their options.
      ' Ordering by page, group and parent keeps each page's rows together.
      sqlCommand += "SELECT RC.*,tgs.Id as Page,tgs.ParentId as PageParentId, tos.Id as Group_, tops.Id as Action_, toas.Id, toas.ParentId as ActionParentId ,toas.MenuOptionId as ActionOption,toas.ProgramCode as ActionProgramCode " &
                    "FROM (SELECT Id,ParentId,Orden,MenuOptionId,ItemType,Descripcion,ProgramCode FROM WELRAVIA_RIBBON_CONFIGURATION) RC " &
                    "INNER JOIN DATA tgs ON tgs.Id = RC.Id OR tgs.Id = RC.ParentId OR tgs.Id = (SELECT g.ParentId FROM GROUPSET g WHERE g.Id = RC.ParentId) " &
                    "LEFT JOIN GROUPSET tos ON tos.Id = RC.Id OR tos.Id = RC.ParentId " &
                    "LEFT JOIN OPTIONSET tops ON tops.Id=RC.Id " &
                    "LEFT JOIN OPTIONPARENTASSIGNED toas ON toas.Id=tops.Id " &
                    "WHERE RC.Id=RC.Id " &
                    "OR RC.ParentId=tgs.Id OR (tos.ParentId=tgs.Id OR tos.Id=tgs.Id) " &
                    "OR toas.ParentID =tgs.Id OR tos.Id=toas.ParentId OR toas.Id=tgs.Id " &
                    "ORDER BY tgs.Id,tos.Id,toas.ParentId,RC.Id"


      returnValue = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sqlCommand, ConnectionString)

    End If
    GetPageConfiguration = returnValue
  End Function

  Public Function RibbonGetElementId(ProgramCode As String, ItemType As Integer, Description As String, ParentId As Integer) As Object
    Dim returnValue As Object
    Dim sqlCommand As String


    sqlCommand = String.Format("SELECT Id FROM WELRAVIA_RIBBON_CONFIGURATION WHERE ProgramCode='{0}' AND ItemType={1} AND Descripcion='{2}' AND ParentId={3}", Replace(ProgramCode, "'", "''"), ItemType, Replace(Description, "'", "''"), ParentId)
    returnValue = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(sqlCommand, ConnectionString)

    RibbonGetElementId = returnValue
  End Function

  Public Function RibbonGetFieldValue(Id, FieldName) As Object
    Dim returnValue As Object
    Dim sqlCommand As String


    sqlCommand = String.Format("SELECT {0} FROM WELRAVIA_RIBBON_CONFIGURATION WHERE Id=@Id", QuoteColumnName(Convert.ToString(FieldName)))
    Using connection As New SqlClient.SqlConnection(ConnectionString)
      Using command As New SqlClient.SqlCommand(sqlCommand, connection)
        command.Parameters.AddWithValue("@Id", If(Id, DBNull.Value))
        connection.Open()
        returnValue = command.ExecuteScalar()
      End Using
    End Using

    RibbonGetFieldValue = returnValue
  End Function

  ''' <summary>
  ''' Strips one outer pair of brackets and unescapes ]] before re-escaping, so already-quoted input
  ''' is not quoted twice. Orden and [Orden] both give [Orden], a]b gives [a]]b], and Nothing or
  ''' blank gives [].
  ''' </summary>
  Private Shared Function QuoteColumnName(FieldName As String) As String
    Dim name As String = If(FieldName, String.Empty).Trim()
    If name.Length >= 2 AndAlso name.StartsWith("[") AndAlso name.EndsWith("]") Then
      name = name.Substring(1, name.Length - 2).Replace("]]", "]")
    End If
    Return "[" & name.Replace("]", "]]") & "]"
  End Function

  ''' <summary>
  ''' Returns the ExecuteNonQuery count of changed rows as Object; 0 means no row had that Id.
  ''' </summary>
  Public Function RibbonUpdateOrder(Id, Order) As Object
    Dim returnValue As Object
    Dim sqlCommand As String
    sqlCommand = "UPDATE WELRAVIA_RIBBON_CONFIGURATION SET Orden=@Order WHERE Id=@Id"
    Using connection As New SqlClient.SqlConnection(ConnectionString)
      Using command As New SqlClient.SqlCommand(sqlCommand, connection)
        command.Parameters.AddWithValue("@Order", If(Order, DBNull.Value))
        command.Parameters.AddWithValue("@Id", If(Id, DBNull.Value))
        connection.Open()
        returnValue = command.ExecuteNonQuery()
      End Using
    End Using

    RibbonUpdateOrder = returnValue
  End Function

  ''' <summary>
  ''' Deletes the rows directly under the page for which the database function
  ''' dbo.GET_COUNT_GROUP_ITEMS returns 0. It runs on the global configuration's connection string,
  ''' not the instance ConnectionString.
  ''' </summary>
  Public Sub RibbonRemoveEmptyGroups(PageId As Integer)
    Dim filterGroups As String
    filterGroups = String.Empty

    '''''''''''''''''''''''''''''''''''''''''GROUPS'''''''''''''''''''''''''''''''''''''''''''
    '----------REMOVER GROUPS------------------
    filterGroups += "delete GROUPS from WELRAVIA_RIBBON_CONFIGURATION GROUPS  "
    filterGroups += String.Format("WHERE GROUPS.ParentId ={0}  ", PageId)
    filterGroups += "AND dbo.GET_COUNT_GROUP_ITEMS(GROUPS.Id)=0 "

    LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(filterGroups, LORVAVEX.EVRERA.GLOBAL.CONFIG.WelraviaConnectionString)
  End Sub

  Public Sub RibbonRemoveMissingItems(GroupId As Integer, CurrentOptionsList As List(Of String))
    Dim filterIds As String
    Dim sqlDelete As String
    filterIds = String.Empty


    ' Builds a comma-separated list of quoted option ids with their quotes doubled, e.g. A and B'
    ' give 'A','B'''.
    If (CurrentOptionsList IsNot Nothing AndAlso CurrentOptionsList.Count > 0) Then
      For Each _MenuOptionId In CurrentOptionsList
        If Not String.IsNullOrWhiteSpace(filterIds) Then
          filterIds += ","
        End If
        filterIds += String.Format("'{0}'", Replace(_MenuOptionId, "'", "''"))
      Next
    End If

    ' A missing or empty list yields the single empty literal '', so the text spliced into the
    ' statement is never blank.
    If (String.IsNullOrWhiteSpace(filterIds)) Then
      filterIds = "''"
    End If

    ' Deletion is confined to rows whose ParentId is the given group.
    sqlDelete = String.Format("DELETE FROM {1} WHERE ParentId={0} ", GroupId, "WELRAVIA_RIBBON_CONFIGURATION")
    sqlDelete += String.Format("AND ParentId <> ISNULL((SELECT Id FROM {0} ", "WELRAVIA_RIBBON_CONFIGURATION")
    sqlDelete += String.Format("WHERE ItemType=5  {0}),0)", filterIds, "WELRAVIA_RIBBON_CONFIGURATION")
    sqlDelete += "SELECT RC.*,tgs.Id as Page,tgs.ParentId as PageParentId, tos.Id as Group_, tops.Id as Action_, toas.Id, toas.ParentId as ActionParentId ,toas.MenuOptionId as ActionOption,toas.ProgramCode as ActionProgramCode " &
                 "FROM (SELECT Id,ParentId,Orden,MenuOptionId,ItemType,Descripcion,ProgramCode FROM WELRAVIA_RIBBON_CONFIGURATION) RC " &
                 "INNER JOIN DATA tgs ON tgs.Id = RC.Id " &
                 "LEFT JOIN GROUPSET tos ON tos.Id = RC.Id OR tos.Id = RC.ParentId " &
                 "LEFT JOIN OPTIONSET tops ON tops.Id=RC.Id " &
                 "LEFT JOIN OPTIONPARENTASSIGNED toas ON toas.Id=tops.Id " &
                 "WHERE RC.Id=RC.Id " &
                 "OR RC.ParentId=tgs.Id OR (tos.ParentId=tgs.Id OR tos.Id=tgs.Id) " &
                 "OR toas.ParentID =tgs.Id OR tos.Id=toas.ParentId OR toas.Id=tgs.Id " &
                 "ORDER BY tgs.Id,tos.Id,toas.ParentId,RC.Id"

    LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(sqlDelete, Me.ConnectionString)

  End Sub

  Public Sub RibbonFixGroupProgramCode(PageId As Integer, ProgramCode As String)

    Dim sqlCommand As String

    ' Sets the same ProgramCode on every group row (ItemType 2) whose ParentId is the given page.
    sqlCommand = String.Format("UPDATE WELRAVIA_RIBBON_CONFIGURATION SET ProgramCode='{0}' WHERE ItemType=2 AND ParentId={1} ", Replace(ProgramCode, "'", "''"), PageId)
    LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(sqlCommand, Me.ConnectionString)
  End Sub


End Class

End Namespace

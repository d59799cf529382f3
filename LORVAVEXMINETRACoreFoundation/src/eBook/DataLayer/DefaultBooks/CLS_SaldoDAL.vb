' Data access for a balances book. The constructors pick the book by id or by name and read its
' name and header table through CLS_Conf_Bloq. They also take the connection string from the
' global config when it is set. The query methods run trial-balance stored procedures and a
' cost-center lookup on a book's "Saldos_Org" table. The stored-procedure calls always use the
' global config connection string rather than the ConnectionString property. Every object name
' placed into SQL text is first bracketed by QuoteObjectName.
Imports System.Linq
Imports Microsoft.VisualBasic
Imports LORVAVEX.EVRERA.DataAccess.SqlHelper
Imports System
Imports System.Data
Imports System.Collections
Imports LORVAVEX.MINETRA.CoreFoundation.eDictionary.DataLayer.DefaultDAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects


Namespace eBOOK.DataLayer.DefaultBooks
Public Class CLS_SaldoDAL
    Public Const BookName As String = "eSaldo"
    Public Const HeaderTableName As String = "eSaldo"

    ''' <summary>
    ''' Looks up the book only when the id is positive. For zero or a negative id, eSaldosBookName
    ''' and eSaldosHeaderTableName stay Nothing.
    ''' </summary>
    Sub New(ByVal pIdBookPolizas As Integer)
        IdBookSaldos = pIdBookPolizas
        If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
            ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End If

        If IdBookSaldos > 0 Then
            Dim infoBook As EntityObjects.CLS_BookInfo = (New CLS_Conf_Bloq() With {.ConnectionString = ConnectionString}).GetBook(IdBookSaldos)
            eSaldosBookName = infoBook.Name
            eSaldosHeaderTableName = infoBook.HeaderTableName
        End If
    End Sub

    Sub New(ByVal SaldosBookName As String)
        If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
            ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End If
        If Not String.IsNullOrEmpty(SaldosBookName) Then
            Dim confBloq As CLS_Conf_Bloq = New CLS_Conf_Bloq() With {.ConnectionString = ConnectionString}
            Dim infoBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            ' IndexOf here is case- and culture-sensitive. If the name contains "Saldos", the
            ' inverted variant is looked up instead: "Saldos" becomes "Saldos Invertido". That
            ' adjusted name is the one stored in eSaldosBookName.
            If SaldosBookName.IndexOf("Saldos") > -1 Then
                SaldosBookName = String.Format("{0} {1}", SaldosBookName, "Invertido")
            End If

            infoBook = confBloq.GetBook(SaldosBookName)
            IdBookSaldos = infoBook.Id
            eSaldosBookName = SaldosBookName
            eSaldosHeaderTableName = infoBook.HeaderTableName
        End If

    End Sub

    ''' <summary>
    ''' Leaves IdBookSaldos at 0 and both book names as Nothing, so only methods that take their own
    ''' names are usable.
    ''' </summary>
    Sub New()
        If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
            ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub

    Public Property ConnectionString As String

    Public Property IdBookSaldos As Integer

    Public Property eSaldosBookName As String
    Public Property eSaldosHeaderTableName As String


    Public Function BalanzaDeComprobacion(ByVal Mes As Integer, ByVal Anio As Integer,
                                          ByVal Sp_BalanzaComprobacion As String) As DataTable

        Dim CCAdescription As Integer = 0
        ' This first call passes only year and month, as a probe. The row count of its result
        ' decides below whether the procedure is called with an eighth parameter.
        Dim sSpBalanza As String = "Execute " & QuoteObjectName(Sp_BalanzaComprobacion) & " #Anio#, #Mes#"

        Dim tblSpBalanza As DataTable = GetTableFromStoredProcedure(sSpBalanza, New Hashtable() From {{"Mes", Mes}, {"Anio", Anio}}, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
        If tblSpBalanza IsNot Nothing Then
            CCAdescription = tblSpBalanza.Rows.Count
        End If

        Dim result As DataTable = Nothing ' Tabla con el resultado.	
        Dim parameters As Hashtable = Nothing ' Parametros del procedimiento
        Dim sLevel3To As String = String.Empty

        parameters = New Hashtable()
        parameters.Add("Mes", Mes)
        parameters.Add("Anio", Anio)
        parameters.Add("Level1From", String.Empty)
        parameters.Add("Level1To", 0)
        parameters.Add("Level2From", 0)
        parameters.Add("Level2To", String.Empty)
        parameters.Add("Level3From", String.Empty)
        ' Exactly 8 probe rows adds Level3To and its placeholder. Any other count, including a
        ' Nothing table (count stays 0), calls the procedure with seven parameters.
        If CCAdescription = 8 Then
            parameters.Add("Level3To", String.Empty)
            sLevel3To = ", #Level3To#"
        End If

        ' IIf evaluates both branches before choosing, so QuoteObjectName always runs. An empty
        ' procedure name falls back to Sys_NmBalanzaComprobacion. The #Name# placeholders match
        ' the hashtable keys added above.
        result = GetTableFromStoredProcedure(CStr(IIf(Sp_BalanzaComprobacion = String.Empty, "Execute Sys_NmBalanzaComprobacion #Anio#, #Mes#, #Level1From#, #Level1To#, #Level2From#, #Level2To#, #Level3From#" & sLevel3To,
                                                 String.Format("Execute {0} #Anio#, #Mes#, #Level1From#, #Level1To#, #Level2From#, #Level2To#, #Level3From#", QuoteObjectName(Sp_BalanzaComprobacion)) & sLevel3To)), parameters, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)


        Return result
    End Function

    ''' <summary>
    ''' Closing-period variant: a fixed procedure that takes only year and month.
    ''' </summary>
    Public Function BalanzaDeComprobacionCierre(ByVal Mes As Integer, ByVal Anio As Integer) As DataTable
        Dim result As DataTable = Nothing ' Tabla con el resultado.
        Dim SpbalanzaCierre As String = "Execute Sys_NmBalanzaComprobacionCierre #Anio#, #Mes#"
        Dim parameters As Hashtable = Nothing ' Parametros del procedimiento

        parameters = New Hashtable()
        parameters.Add("Mes", Mes)
        parameters.Add("Anio", Anio)
        result = GetTableFromStoredProcedure(SpbalanzaCierre, parameters, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

        Return result
    End Function


    Public Function GetSaldosInvert(BookName As String, anioPoliza As Integer) As Object
        ' The BookName parameter shadows the class constant. For "eSaldo" the table becomes
        ' [eSaldoSaldos_Org]. The year is an Integer, so it is formatted directly into the WHERE
        ' clause.
        Dim query As String = String.Format("SELECT CentroDeCostos, Descripcion FROM {0} INNER JOIN LK_CENTRO_COSTOS ON CentroDeCostos = Numero WHERE Referencia = {1}", QuoteObjectName(BookName & "Saldos_Org"), anioPoliza)

        Return ExecuteDatatable(query, ConnectionString)
    End Function

    ''' <summary>
    ''' Brackets each dot-separated part after trimming spaces and any outer brackets, and doubles
    ''' inner "]". For example, "dbo.[Sp]" becomes "[dbo].[Sp]" and "a]b" becomes "[a]]b]". A null
    ''' or empty name is returned unchanged.
    ''' </summary>
    Private Shared Function QuoteObjectName(ByVal name As String) As String
        If String.IsNullOrEmpty(name) Then Return name
        Return String.Join(".", name.Split("."c).Select(Function(part) "[" & part.Trim().TrimStart("["c).TrimEnd("]"c).Replace("]", "]]") & "]"))
    End Function
End Class
End Namespace

' Converts dashboard column settings between this business object and the data-layer record
' CLS_CONF_NIVEL. That record holds the same values under other field names and stores the column
' type as a text code. The constructors either load a record by Id or wrap an existing one, and
' both paths go through [Set]; Convert2DataObject maps the values back the other way. FindBy
' builds a partial CLS_CONF_NIVEL holding only the values that differ from a fresh default
' instance, passes it to CLS_CONF_NIVEL.FindBy, and wraps each returned record. All three paths
' map the codes NIVEL, DPTO, DATA and FORMULA to Level, Department, Data and Formula.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace eBook.BusinessLayer
Public Class CLS_DashBoard_ColumnConfiguration

#Region "Members"


#End Region

#Region "Constructors"
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Builds the record through CLS_CONF_NIVEL's Id constructor and then copies its fields into
    ''' this object.
    ''' </summary>
    Public Sub New(ByVal Id As Integer)
        Dim dataconfig As CLS_CONF_NIVEL

        dataconfig = New CLS_CONF_NIVEL(Id)
        Call [Set](dataconfig)

    End Sub
    Public Sub New(ByVal ColumnConfig As CLS_CONF_NIVEL)
        Call [Set](ColumnConfig)
    End Sub

#End Region

#Region "Public Properties"
    Public Property Id As Integer
    Public Property ColumnName As String = String.Empty
    Public Property DescriptionColumn As String = String.Empty
    ''' <summary>
    ''' The value -1 lies outside the enum's range of 0 to 3 and marks "no type". FindBy relies on
    ''' it to leave the type out of the search filter.
    ''' </summary>
    Public Property ColumnType As eConfigurationType = CType(-1, eConfigurationType)
    Public Property Order As Integer
    Public Property DashBoardId As Integer
    Public Property Status As String = String.Empty
    Public Property Hide As Boolean
    Public Property ShowPercentage As Boolean
#End Region


#Region "Public Methods"

    ''' <summary>
    ''' A Nothing record leaves every property at its default. Tipo is trimmed and uppercased before
    ''' matching, so " dpto " becomes Department. A code matching no case leaves ColumnType
    ''' unchanged, which is -1 on a new object. Errors are logged to the console and rethrown as a
    ''' plain Exception that carries only the message text.
    ''' </summary>
    Private Sub [Set](ByVal dataConfig As CLS_CONF_NIVEL)
        Try
            If dataConfig IsNot Nothing Then
                With dataConfig
                    Me.ColumnName = .Columna.Trim
                    Select Case .Tipo.Trim.ToUpper
                        Case "NIVEL"
                            Me.ColumnType = eConfigurationType.Level
                        Case "DPTO"
                            Me.ColumnType = eConfigurationType.Department
                        Case "DATA"
                            Me.ColumnType = eConfigurationType.Data
                        Case "FORMULA"
                            Me.ColumnType = eConfigurationType.Formula
                    End Select
                    Me.DashBoardId = .Tablero
                    Me.DescriptionColumn = .Col_Descri.Trim
                    Me.Hide = .Ocultar
                    ' Id is filled from IdTablero and DashBoardId from Tablero; Convert2DataObject
                    ' and FindBy use the same pairing.
                    Me.Id = .IdTablero
                    Me.Order = .Orden
                    Me.ShowPercentage = .ShowPercentage
                    Me.Status = .Estatus
                End With
            End If

        Catch ex As Exception
            Console.WriteLine("Error en Class CLS_DashBoard_ColumnConfiguration>>Set>>" & ex.Message)
            Throw New Exception("Error en Class CLS_DashBoard_ColumnConfiguration>>Set>>" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new record from the current properties. A ColumnType of -1 matches no case, so
    ''' Tipo keeps whatever initial value CLS_CONF_NIVEL gives it.
    ''' </summary>
    Public Function Convert2DataObject() As CLS_CONF_NIVEL
        Dim dataColumnConfig As CLS_CONF_NIVEL
        Convert2DataObject = Nothing
        Try
            dataColumnConfig = New CLS_CONF_NIVEL
            With dataColumnConfig
                .Col_Descri = DescriptionColumn
                .Columna = ColumnName
                .Estatus = Status
                .IdTablero = Id
                .Ocultar = Hide
                .Orden = Order
                .ShowPercentage = ShowPercentage
                .Tablero = DashBoardId
                Select Case ColumnType
                    Case eConfigurationType.Data
                        .Tipo = "DATA"
                    Case eConfigurationType.Department
                        .Tipo = "DPTO"
                    Case eConfigurationType.Formula
                        .Tipo = "FORMULA"
                    Case eConfigurationType.Level
                        .Tipo = "NIVEL"
                End Select
            End With
            Convert2DataObject = dataColumnConfig
        Catch ex As Exception
            Console.WriteLine("Error en Class CLS_DashBoard_ColumnConfiguration>>Convert2DataObject>>" & ex.Message)
            Throw New Exception("Error en Class CLS_DashBoard_ColumnConfiguration>>Convert2DataObject>>" & ex.Message)
        End Try

    End Function
#End Region

#Region "Private Methods"

#End Region

#Region "Public Shared Methods"
    ''' <summary>
    ''' Members take the values 0 to 3 in declaration order, so -1 never collides with a real type.
    ''' </summary>
    Public Enum eConfigurationType
        Level
        Department
        Data
        Formula
    End Enum

#Region "Methods FindBy*"
    ''' <summary>
    ''' Works as a query by example. Each property is compared with a new default instance, whose
    ''' strings are empty, integers zero and type -1, and only differing values go into the filter.
    ''' For example, ColumnName "Sales" and DashBoardId 7 produce a filter with Columna "Sales" and
    ''' Tablero 7. A search for a default value such as Order 0 cannot be expressed, and Hide and
    ''' ShowPercentage are never added to the filter.
    ''' </summary>
    Public Shared Function FindBy(ByVal ColumnCfg As CLS_DashBoard_ColumnConfiguration) As List(Of CLS_DashBoard_ColumnConfiguration)

        Dim pColumnConfigList As List(Of CLS_CONF_NIVEL)
        Dim pColumnConfig As CLS_CONF_NIVEL
        Dim ColumnConfigReferece As CLS_DashBoard_ColumnConfiguration
        Try
            FindBy = Nothing

            If ColumnCfg IsNot Nothing Then
                ColumnConfigReferece = New CLS_DashBoard_ColumnConfiguration

                Dim FindColumnDashboardParamns As CLS_DashBoard_ColumnConfiguration
                FindColumnDashboardParamns = ColumnCfg

                pColumnConfig = New CLS_CONF_NIVEL
                With pColumnConfig

                    ' The comparison trims and ignores case, so a name made only of spaces counts
                    ' as the default and is left out.
                    If Not FindColumnDashboardParamns.ColumnName.Trim.ToUpper = ColumnConfigReferece.ColumnName.Trim.ToUpper Then
                        .Columna = FindColumnDashboardParamns.ColumnName.Trim
                    End If

                    ' Any type from 0 to 3 passes this check and is turned into its text code.
                    If FindColumnDashboardParamns.ColumnType > -1 Then
                        Select Case FindColumnDashboardParamns.ColumnType
                            Case eConfigurationType.Level
                                .Tipo = "NIVEL"
                            Case eConfigurationType.Department
                                .Tipo = "DPTO"
                            Case eConfigurationType.Data
                                .Tipo = "DATA"
                            Case eConfigurationType.Formula
                                .Tipo = "FORMULA"
                        End Select
                    End If

                    If Not FindColumnDashboardParamns.DashBoardId = ColumnConfigReferece.DashBoardId Then
                        .Tablero = FindColumnDashboardParamns.DashBoardId
                    End If

                    If Not FindColumnDashboardParamns.DescriptionColumn.Trim.ToUpper = ColumnConfigReferece.DescriptionColumn.Trim.ToUpper Then
                        .Col_Descri = FindColumnDashboardParamns.DescriptionColumn
                    End If

                    If Not FindColumnDashboardParamns.Id = ColumnConfigReferece.Id Then
                        .IdTablero = FindColumnDashboardParamns.Id
                    End If

                    If Not FindColumnDashboardParamns.Order = ColumnConfigReferece.Order Then
                        .Orden = FindColumnDashboardParamns.Order
                    End If

                    ' Status is compared as is, without trimming or case folding, unlike the name
                    ' and description.
                    If Not FindColumnDashboardParamns.Status = ColumnConfigReferece.Status Then
                        .Estatus = FindColumnDashboardParamns.Status
                    End If
                End With

                pColumnConfigList = CLS_CONF_NIVEL.FindBy(pColumnConfig)

                ' Returns Nothing rather than an empty list when the input is Nothing or no
                ' records match. Entries that are Nothing are skipped.
                If pColumnConfigList IsNot Nothing AndAlso pColumnConfigList.Count > 0 Then
                    Dim _Rturn = New List(Of CLS_DashBoard_ColumnConfiguration)

                    For Each _R In pColumnConfigList
                        If _R IsNot Nothing Then
                            _Rturn.Add(New CLS_DashBoard_ColumnConfiguration(_R))
                        End If
                    Next
                    FindBy = _Rturn
                End If
            End If

        Catch ex As Exception
            Console.WriteLine("Error en Class CLS_DashBoard_ColumnConfiguration>>FindBy>>" & ex.Message)
            Throw New Exception("Error en Class CLS_DashBoard_ColumnConfiguration>>FindBy>>" & ex.Message)
        End Try

    End Function

#End Region

#End Region

End Class

End Namespace

Namespace BackgroundTask
Public Class CLS_BackgroundResponseInfo
    'PORQUE LE VOY A PASAR EL DATATABLE A LA UI
    'Framework 4.5 is Reasonably thread_safe, Concurrency Collection BlockingCollection

    ''' <summary>
    '''     Building this class is like adding variables in an assembly Method to be used by its siblings
    ''' </summary>
    Public Sub New()
        IsProcessing = False
        MssgGral = String.Empty
        MssgDet = String.Empty
        MssgError = String.Empty
        StrValue = String.Empty
        IntValue = 0
        DoubleValue = 0.0
        DecimalValue = 0D
        BoolValue = False
        ' Starts as an empty table, not Nothing, so Rows can be read without a null check.
        TableValue = New DataTable
        StepSQL = StepSQLType.None
        ' DictionaryEntry is a structure, so this sets its default, with Key and Value Nothing.
        DictionaryPair = Nothing
        DictionaryList = Nothing
        Obj = Nothing
        ObjList = Nothing
    End Sub

    'Only One FLAG is accepted
    Public Enum StepSQLType
        None = 0
        Selecting = 1
        Inserting = 2
        Updating = 3
        Deleting = 4
    End Enum

    Public Property IsProcessing As Boolean
    Public Property MssgGral As String
    Public Property MssgDet As String
    Public Property MssgError As String

    Public Property StrValue As String
    Public Property IntValue As Integer
    Public Property DoubleValue As Double
    Public Property DecimalValue As Decimal
    Public Property BoolValue As Boolean


    Public Property TableValue As DataTable
    Public Property StepSQL As StepSQLType
    ''' <summary>
    ''' Not set in the constructor, so it starts as Nothing, unlike the other strings.
    ''' </summary>
    Public Property StepCustom As String
    Public Property DictionaryPair As DictionaryEntry
    Public Property DictionaryList As List(Of DictionaryEntry)

    Public Property Obj As Object
    Public Property ObjList As List(Of Object)

End Class
End Namespace

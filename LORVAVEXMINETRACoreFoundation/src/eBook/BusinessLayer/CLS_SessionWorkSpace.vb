' Wraps a CLS_SessWorkSpace data record that holds a report workspace: chain, SQL text, prompts,
' filter selection and three extra info strings. The constructors that take an id or a record copy
' its values in through populate and keep the record in _Repository. Save copies the properties
' back onto that record, creating one if none was loaded, and inserts or updates by Id. The shared
' FindBy turns a filled-in instance into a query-by-example and wraps each match. Failures are
' printed to the console and rethrown as a new exception whose message names the method.
Option Strict Off
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Namespace eBook.BusinessLayer
Public Class CLS_SessionWorkSpace

#Region "Private Declarations"

    ''' <summary>
    ''' The record Save writes through; it stays Nothing after the parameterless constructor until
    ''' Save creates one.
    ''' </summary>
    Private _Repository As CLS_SessWorkSpace
    Private _Id As Integer
    Private _ReportId As Integer
    ''' <summary>
    ''' String fields start as String.Empty and numeric ones at 0; FindBy treats these defaults as
    ''' "not specified" when it builds a search.
    ''' </summary>
    Private _UserInitials As String = String.Empty
    Private _Chain As String = String.Empty
    Private _SqlStatement As String = String.Empty
    Private _ActualPrompts As String = String.Empty
    Private _FilterSelection As String = String.Empty
    Private _AditionalInfo1 As String = String.Empty
    Private _AditionalInfo2 As String = String.Empty
    Private _AditionalInfo3 As String = String.Empty
#End Region


#Region "Public Properties"

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Public Property ReportId() As Integer
        Get
            Return _ReportId
        End Get
        Set(ByVal value As Integer)
            _ReportId = value
        End Set
    End Property

    Public Property UserInitials() As String
        Get
            Return _UserInitials
        End Get
        Set(ByVal value As String)
            _UserInitials = value
        End Set
    End Property

    Public Property Chain() As String
        Get
            Return _Chain
        End Get
        Set(ByVal value As String)
            _Chain = value
        End Set
    End Property

    Public Property SqlStatement() As String
        Get
            Return _SqlStatement
        End Get
        Set(ByVal value As String)
            _SqlStatement = value
        End Set
    End Property

    Public Property ActualPrompts() As String
        Get
            Return _ActualPrompts
        End Get
        Set(ByVal value As String)
            _ActualPrompts = value
        End Set
    End Property

    Public Property FilterSelection() As String
        Get
            Return _FilterSelection
        End Get
        Set(ByVal value As String)
            _FilterSelection = value
        End Set
    End Property

    Public Property AditionalInfo1() As String
        Get
            Return _AditionalInfo1
        End Get
        Set(ByVal value As String)
            _AditionalInfo1 = value
        End Set
    End Property

    Public Property AditionalInfo2() As String
        Get
            Return _AditionalInfo2
        End Get
        Set(ByVal value As String)
            _AditionalInfo2 = value
        End Set
    End Property

    Public Property AditionalInfo3() As String
        Get
            Return _AditionalInfo3
        End Get
        Set(ByVal value As String)
            _AditionalInfo3 = value
        End Set
    End Property
#End Region

#Region "Public Constructors"

    ''' <summary>
    ''' Leaves every field at its default and no record attached, so a later Save with Id 0 inserts
    ''' a new row.
    ''' </summary>
    Sub New()

    End Sub

    Sub New(ByVal Id As Integer)
        ' Loads the record for this id in the data layer, then copies its values in through
        ' populate.
        Me.populate(New CLS_SessWorkSpace(Id))

    End Sub

    Sub New(ByVal Session As CLS_SessWorkSpace)

        Me.populate(Session)

    End Sub

#End Region


#Region "Private Functions/Subs"

    Private Sub populate(ByVal source As CLS_SessWorkSpace)

        Dim ws As CLS_SessWorkSpace
        Try
            ' A Nothing record is rejected before anything is copied, so the object is never
            ' partly filled from it.
            If source Is Nothing Then
                Throw New Exception("No hay datos para cargar el Work Space.")
            End If

            ' Keeping the source lets a later Save write back into the same record instead of
            ' creating a new one.
            Me._Repository = source
            ws = Me._Repository

            Me.ActualPrompts = ws.Actual_Prompts
            Me.AditionalInfo1 = ws.Aditional_Info1
            Me.AditionalInfo2 = ws.Aditional_Info2
            Me.AditionalInfo3 = ws.Aditional_Info3
            Me.Chain = ws.Chain
            Me.FilterSelection = ws.Filter_Selection
            Me.Id = ws.Id
            Me.ReportId = ws.WsReport_Id
            Me.SqlStatement = ws.SqlStatement
            Me.UserInitials = ws.User_Ini

            ws = Nothing

        Catch ex As Exception
            ' The message is prefixed with the method's location and rethrown, so callers see the
            ' failure under a plain Exception type.
            Dim msg = "clib300/CLS_SessWorkSpace/populate: " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Sub


#End Region


#Region "Public Methods"


    Function Save() As Integer
        Dim session As CLS_SessWorkSpace
        Dim success As Integer
        Try
            ' Only reached when the object was not loaded from a record, as after the
            ' parameterless constructor.
            If Me._Repository Is Nothing Then Me._Repository = New CLS_SessWorkSpace

            Dim tmp = Me._Repository
            session = tmp

            session.Actual_Prompts = Me.ActualPrompts
            session.Aditional_Info1 = Me.AditionalInfo1
            session.Aditional_Info2 = Me.AditionalInfo2
            session.Aditional_Info3 = Me.AditionalInfo3
            session.Chain = Me.Chain
            session.Filter_Selection = Me.FilterSelection
            session.Id = Me.Id
            session.SqlStatement = Me.SqlStatement
            session.User_Ini = Me.UserInitials
            session.WsReport_Id = Me.ReportId

            ' Id chooses the operation: 0 inserts and any other value updates, so a workspace
            ' loaded with Id 7 is updated. The data layer's Integer result is returned unchanged.
            If Me.Id = 0 Then
                success = session.Insert
            Else
                success = session.Update
            End If

        Catch ex As Exception
            Dim msg = "clib300/CLS_SessWorkSpace/save: " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try


        Return success

    End Function

    Shared Function FindBy(ByVal Session As CLS_SessionWorkSpace) As List(Of CLS_SessionWorkSpace)
        Dim _search As CLS_SessWorkSpace
        Dim _results As List(Of CLS_SessWorkSpace)
        Dim _retValue As List(Of CLS_SessionWorkSpace) = Nothing
        Dim _retValueTmp As List(Of CLS_SessionWorkSpace)
        Dim _exists As Boolean

        Try


            ' A missing example is an error, not a search for everything.
            If Session Is Nothing Then
                Throw New Exception("Se debe especificar una secci√≥n para buscar.")

            Else
                ' A fresh instance supplies the default values. Each field of Session is compared
                ' with its default after trimming and ignoring case, and only differing fields are
                ' copied, trimmed, into the search record. For example, Chain " abc " and ReportId
                ' 5 with all else default search on Chain "abc" and WsReport_Id 5 alone. A field
                ' of only spaces trims to empty and is ignored.
                Dim tmp = New CLS_SessionWorkSpace
                With tmp
                    _search = New CLS_SessWorkSpace

                    If Session.ActualPrompts.Trim.ToUpper <> ._ActualPrompts.Trim.ToUpper Then _search.Actual_Prompts = Session.ActualPrompts.Trim()
                    If Session.AditionalInfo1.Trim.ToUpper <> ._AditionalInfo1.Trim.ToUpper Then _search.Aditional_Info1 = Session.AditionalInfo1.Trim()
                    If Session.AditionalInfo2.Trim.ToUpper <> ._AditionalInfo2.Trim.ToUpper Then _search.Aditional_Info2 = Session.AditionalInfo2.Trim()
                    If Session.AditionalInfo3.Trim.ToUpper <> ._AditionalInfo3.Trim.ToUpper Then _search.Aditional_Info3 = Session.AditionalInfo3.Trim()
                    If Session.Chain.Trim.ToUpper <> ._Chain.Trim.ToUpper Then _search.Chain = Session.Chain.Trim()
                    If Session.FilterSelection.Trim.ToUpper <> ._FilterSelection.Trim.ToUpper Then _search.Filter_Selection = Session.FilterSelection.Trim()
                    If Session.Id <> ._Id Then _search.Id = Session.Id
                    If Session.ReportId <> ._ReportId Then _search.WsReport_Id = Session.ReportId
                    If Session.SqlStatement.Trim.ToUpper <> ._SqlStatement.Trim.ToUpper Then _search.SqlStatement = Session.SqlStatement.Trim()
                    If Session.UserInitials.Trim.ToUpper <> ._UserInitials.Trim.ToUpper Then _search.User_Ini = Session.UserInitials.Trim()


                End With

                _results = CLS_SessWorkSpace.FindBy(_search)
                _exists = Not (_results Is Nothing) AndAlso (_results.Count > 0)

                ' When nothing matches, the result stays Nothing rather than an empty list, so
                ' callers must test for Nothing.
                If _exists Then
                    _retValueTmp = New List(Of CLS_SessionWorkSpace)
                    For Each result In _results
                        ' Null entries in the data-layer result are skipped rather than wrapped.
                        If Not result Is Nothing Then
                            _retValueTmp.Add(New CLS_SessionWorkSpace(result))
                        End If
                    Next
                    _retValue = _retValueTmp
                End If


            End If

        Catch ex As Exception
            Dim msg = "clib300/CLS_SessWorkSpace/FindBy: " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

        Return _retValue

    End Function


#End Region


End Class
End Namespace

' Wraps the help-table data layer with input checks so the database is reached only when a record
' carries enough to work with. Save picks insert or update from the Id. DeleteLogic first runs
' IsHelpInFields as a guard that throws when a published template still references the help. The
' table getters require both TableName and Field1, and GetHelpTable merges the caller's filter
' with a stored template filter before querying through HelpesDB.
Option Strict On
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

Namespace eBook.BusinessLayer
Public Class CLS_HELP
    ''' <summary>
    ''' Single data-layer object used by every method here; the ConnectionString property below
    ''' reads and writes its value rather than keeping one on this class.
    ''' </summary>
    Dim HelpesDB As New DataLayer.CLS_HELP()

    Public Property ConnectionString() As String
        Get
            Return Me.HelpesDB.ConnectionString
        End Get
        Set(ByVal Value As String)
            Me.HelpesDB.ConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' An Id of 0 marks an unsaved record and is inserted; any other Id, negatives included, goes
    ''' to Update. A null record falls to the Else branch and throws.
    ''' </summary>
    Public Function Save(ByVal HelpInfo As CLS_TabEstInfo) As Integer
        If Not HelpInfo Is Nothing AndAlso _
                HelpInfo.Id = 0 Then
            Save = HelpesDB.Insert(HelpInfo)
        ElseIf Not HelpInfo Is Nothing AndAlso _
                HelpInfo.Id <> 0 Then
            Save = HelpesDB.Update(HelpInfo)
        Else
            Throw New Exception("El libro no posee ninguna información")
        End If
    End Function

    Public Function DeleteLogic(ByVal HelpInfo As CLS_TabEstInfo) As Integer
        Try
            ' IsHelpInFields works by throwing, so entering this block means no published template
            ' references the help.
            If Not IsHelpInFields(HelpInfo.Id) AndAlso Not HelpInfo Is Nothing Then
                If HelpInfo.MultipleBookId > 0 Then

                    ' The book is read before it is deleted so its TemplateId is still at hand to
                    ' mark the template "ELIMINADO".
                    Dim cBooks As New CLS_Book
                    Dim loBookInfo As CLS_BookInfo = cBooks.GetBook(HelpInfo.MultipleBookId)

                    cBooks.DeleteLogic(HelpInfo.MultipleBookId)
                    Dim loTemplate As New CLS_Template(loBookInfo.TemplateId)
                    loTemplate.Status = "ELIMINADO"
                    loTemplate.Save()

                End If

                Return Me.HelpesDB.DeleteLogic(HelpInfo.Id)
            End If
        Catch ex As Exception
            ' Any failure, including the guard's, is logged and replaced by a new exception that
            ' keeps only the original message text, not its type or stack trace.
            Console.WriteLine("No se puede eliminar el libro. Mensaje de error: " & ex.Message)
            Throw New Exception("No se puede eliminar el libro. Mensaje de error: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Finds every template field whose HelpId matches; for COMBOFOLDER or CBTEMPLATES fields
    ''' (trimmed, upper-cased) it loads the owning template, and a status equal to "PUBLICADO" in
    ''' any letter case raises an exception naming the field and template. Otherwise the loop ends
    ''' and the function returns its default False.
    ''' </summary>
    Private Function IsHelpInFields(ByVal liHelpId As Integer) As Boolean
        Dim loTemplate As CLS_Template
        Dim lcollTemplateFields As CLS_Template_Field_Collection
        Dim loTemplateField As CLS_Template_Fields
        Dim loFilter As New CLS_Template_Fields
        loFilter.HelpId = liHelpId
        lcollTemplateFields = CLS_Template_Fields.FindBy(loFilter)

        If Not lcollTemplateFields Is Nothing AndAlso lcollTemplateFields.Count > 0 Then
            For Each loTemplateField In lcollTemplateFields
                If Not loTemplateField Is Nothing AndAlso (loTemplateField.FieldType.Trim.ToUpper = "COMBOFOLDER" Or loTemplateField.FieldType.Trim.ToUpper = "CBTEMPLATES") Then
                    loTemplate = New CLS_Template(loTemplateField.TemplateId)
                    If String.Compare(loTemplate.Status, "PUBLICADO", True) = 0 Then
                        Throw New Exception("No se puede eliminar el libro. Se encuentra referenciado en el Campo : " & loTemplateField.Description & _
                              " del Expediente : """ & loTemplate.Description & """.")

                    End If

                End If
            Next
        End If
    End Function


    Public Function GetHelp(ByVal HelpId As Integer) As CLS_TabEstInfo
        GetHelp = Nothing
        If HelpId > 0 Then
            GetHelp = HelpesDB.GetHelp(HelpId)
        End If
    End Function

    Public Function GetHelpId(ByVal HelpName As String) As Integer
        GetHelpId = 0
        ' In VB a Nothing string compares equal to String.Empty here, so a null or empty name
        ' returns 0 without a query.
        If HelpName <> String.Empty Then
            GetHelpId = HelpesDB.GetHelpId(HelpName)
        End If
    End Function

    Public Function ChkifExistsinHelp(ByVal HelpInfo As CLS_TabEstInfo, ByVal sOption As String) As Boolean
        ' Missing Field1 or TableName ends the function without a Return, which yields False.
        If Not HelpInfo Is Nothing AndAlso Not String.IsNullOrEmpty(HelpInfo.Field1) AndAlso Not String.IsNullOrEmpty(HelpInfo.TableName) Then
            If Not String.IsNullOrEmpty(HelpInfo.TableName) Then
                Dim cBooks As New CLS_Book()
                ' The table name is resolved to a book id and then to the book; a workspace book
                ' is refreshed so the existence check below sees current data.
                Dim loTable As CLS_BookInfo = cBooks.GetBook(cBooks.GetBookId(HelpInfo.TableName))
                If Not loTable Is Nothing AndAlso loTable.IsWorkSpace Then
                    Dim cWrkSpce As New eBook.CLS_WORKSPACE(loTable.Id)
                    cWrkSpce.refresh()
                End If
            End If
            Return HelpesDB.ChkifExistsinHelp(HelpInfo, sOption)
        Else
            HelpInfo = Nothing
        End If
    End Function

    Public Function GetHelpTable(ByVal HelpInfo As CLS_TabEstInfo, ByVal sFilter As String) As System.Data.DataTable
        Dim loTabInfo As CLS_TabEstInfo
        Dim tblBook As System.Data.DataTable = Nothing
        Dim msErr As String
        Try
            If Not HelpInfo Is Nothing Then
                loTabInfo = HelpInfo
                If HelpInfo.FilterId > 0 Then
                    Dim loFilter As New InternalBooks.CLS_TemplateFilters(HelpInfo.FilterId)

                    If sFilter Is Nothing Then
                        sFilter = String.Empty
                    End If
                    ' Environment variables are applied before ModifiedQuery and FilterSelection
                    ' are read, so those reads see the filter after that call.
                    If loFilter.HasEnvironmentVariables Then
                        loFilter.ApplyEnvironmentVariables()
                    End If
                    ' A modified query replaces the caller's filter outright. Otherwise, with no
                    ' questions, the selection is appended: caller "A=1" and selection "B=2" give
                    ' "A=1 AND B=2", and an empty caller filter gives "B=2". With questions, the
                    ' caller's filter passes unchanged.
                    If loFilter.ModifiedQuery Then
                        sFilter = loFilter.FilterSelection
                    Else
                        If Not loFilter.HasQuestions Then
                            If sFilter <> String.Empty Then
                                sFilter = sFilter & " AND " & loFilter.FilterSelection
                            Else
                                sFilter = sFilter & loFilter.FilterSelection
                            End If
                        End If
                    End If
                End If
                If Not String.IsNullOrEmpty(loTabInfo.TableName) AndAlso _
                   Not String.IsNullOrEmpty(loTabInfo.Field1) Then
                    tblBook = HelpesDB.GetHelpTable(HelpInfo, sFilter)
                Else
                    loTabInfo = Nothing
                End If
            End If
        Catch ex As Exception
            msErr = String.Format("Ocurrió un error al recuperar la Tabla de Ayuda que corresponde al Libro." & vbNewLine & "Mensaje : {0}", ex.Message)
            System.Console.WriteLine(msErr)
            Throw New Exception(msErr)
        End Try
        Return tblBook
    End Function

    ''' <summary>
    ''' Same TableName and Field1 requirement as GetHelpTable, but sFilter is passed as given with
    ''' no stored-filter merge; when the requirement fails the result is 0.
    ''' </summary>
    Public Function GetHelpTableLength(ByVal HelpInfo As CLS_TabEstInfo, ByVal sFilter As String) As Integer
        If Not HelpInfo Is Nothing Then
            With HelpInfo
                If Not String.IsNullOrEmpty(.TableName) AndAlso _
                  Not String.IsNullOrEmpty(.Field1) Then
                    Return HelpesDB.GetHelpTableLength(HelpInfo, sFilter)
                End If
            End With
        End If
    End Function

    Public Function getHelpTableSchema(ByVal HelpInfo As CLS_TabEstInfo) As DataTable
        getHelpTableSchema = Nothing
        If Not HelpInfo Is Nothing Then
            With HelpInfo
                If Not String.IsNullOrEmpty(.TableName) AndAlso _
                  Not String.IsNullOrEmpty(.Field1) Then
                    getHelpTableSchema = HelpesDB.GetHelpTableSchema(HelpInfo)
                End If
            End With

        End If

    End Function

    ''' <summary>
    ''' Only a non-null record is required here; TableName and Field1 are not checked.
    ''' </summary>
    Public Function GetTop10HelpTable(ByVal HelpInfo As CLS_TabEstInfo) As System.Data.DataTable
        GetTop10HelpTable = Nothing
        If Not HelpInfo Is Nothing Then
            GetTop10HelpTable = HelpesDB.GetTop10HelpTable(HelpInfo)
        End If
    End Function

    Public Function GetBookRelations() As System.Data.DataTable
        GetBookRelations = HelpesDB.GetBookRelations
    End Function

    Public Function GetBookRelations(ByVal MasterBookId As Integer) As System.Data.DataTable
        GetBookRelations = HelpesDB.GetBookRelations(MasterBookId)
    End Function

    Public Function FindBy(ByVal Help As CLS_TabEstInfo) As List(Of CLS_TabEstInfo)
        FindBy = HelpesDB.FindBy(Help)
    End Function


    Public Function GetSimpleHelpTable() As System.Data.DataTable
        GetSimpleHelpTable = HelpesDB.GetSimpleHelpTable()
    End Function

End Class
End Namespace

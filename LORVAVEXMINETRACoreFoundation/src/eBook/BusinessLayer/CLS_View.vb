' Wraps a data-layer CLS_VIEW record as a business-layer CLS_View and offers search and lookup
' helpers over it. The constructor reads the record through its CLS_CONF_DOC base and copies its
' fields into the inherited properties. FindBy and SimpleHelp_FindBy go the other way. They turn a
' populated CLS_View into a data-layer criteria object, setting only the fields that differ from a
' freshly constructed CLS_View, then pass it to the data layer and wrap what comes back. The
' remaining shared functions and GetId hand their calls straight to the data layer.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Namespace eBook.BusinessLayer
    Partial Public Class CLS_View

        Inherits CLS_Template

        ''' <summary>
        ''' A Nothing record leaves every property at its default value.
        ''' </summary>
        Public Sub New(ByVal Template As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_VIEW)
            Initiate(Template)
        End Sub

        Public Property ConnectionString As String

        ''' <summary>
        ''' Any failure during the copy is written to the console and rethrown as a new Exception
        ''' whose text is the formatted resource message, so the original exception type is not
        ''' kept.
        ''' </summary>
        Private Sub Initiate(ByVal Template As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_VIEW)
            Try
                If Template IsNot Nothing Then
                    With CType(Template, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_CONF_DOC)
                        Me.BookId = .Cve_Bloq
                        Me.CommonTemplate = .Common_Template
                        Me.Description = .Desc_Doc
                        Me.Id = .Cve_Doc
                        Me.LastModification = .Ult_Acc
                        Me.LastPassword = .Ult_Pasw
                        Me.ParentTemplate = .PlantillaPadre
                        Me.PnlHeight = .Alto_Pnlenc
                        Me.Status = .Estatus
                        Me.Version = .Version
                    End With
                End If
            Catch ex As Exception
                Dim cadena As String = String.Format(My.Resources.MissingLocal.Cls_View_msg_1, ex.Message)
                Console.WriteLine(cadena)
                Throw New Exception(cadena)
            End Try
        End Sub
        ''' <summary>
        ''' Works as a query by example, where each property that differs from a default CLS_View
        ''' becomes a filter. Returns Nothing, not an empty list, when Template is Nothing or
        ''' nothing is found, and Nothing rows are dropped. LastModification, LastPassword and
        ''' Version are never used as filters.
        ''' </summary>
        Public Shared Function FindBy(ByVal Template As CLS_View) As List(Of CLS_View)
            Dim Source As CLS_View
            Dim Criteria As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_VIEW
            Dim Blank As CLS_View
            Dim Found() As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_VIEW
            Dim Retval As List(Of CLS_View) = Nothing
            Dim Message As String
            Try
                If Template IsNot Nothing Then
                    Blank = New CLS_View
                    Criteria = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_VIEW
                    Source = Template
                    With CType(Criteria, CLS_CONF_DOC)
                        ' A fresh instance supplies the defaults, so untouched properties are not
                        ' sent. For example, if only Id was set on Template, only Cve_Doc is
                        ' filled.
                        If (Source.BookId <> Blank.BookId) Then
                            .Cve_Bloq = Source.BookId
                        End If
                        If (Source.CommonTemplate <> Blank.CommonTemplate) Then
                            .Common_Template = Source.CommonTemplate
                        End If
                        ' Description and Status are compared ignoring case and surrounding
                        ' spaces, so a value that differs from the default only in case or padding
                        ' is not sent. Trim runs on both sides, so a Nothing value on either side
                        ' raises an exception that the Catch wraps.
                        If (Source.Description.Trim.ToUpper <> Blank.Description.Trim.ToUpper) Then
                            .Desc_Doc = Source.Description
                        End If
                        If (Source.Id <> Blank.Id) Then
                            .Cve_Doc = Source.Id
                        End If
                        If (Source.ParentTemplate <> Blank.ParentTemplate) Then
                            .PlantillaPadre = Source.ParentTemplate
                        End If
                        If (Source.PnlHeight <> Blank.PnlHeight) Then
                            .Alto_Pnlenc = Source.PnlHeight
                        End If
                        If (Source.Status.Trim.ToUpper <> Blank.Status.Trim.ToUpper) Then
                            .Estatus = Source.Status
                        End If
                        ' Criteria serves as both the target of the data-layer search and its
                        ' argument.
                        Found = Criteria.FindBy(Criteria)
                        If ((Found IsNot Nothing) AndAlso (Found.Length > 0)) Then
                            Retval = New List(Of CLS_View)
                            For Each Item As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_VIEW In Found
                                If (Item IsNot Nothing) Then
                                    Retval.Add(New CLS_View(Item))
                                End If
                            Next
                            Return Retval
                        End If
                        Source = Nothing
                    End With
                End If
            Catch ex As Exception
                ' The rethrown exception carries only the formatted message.
                Message = String.Format(My.Resources.MissingLocal.Cls_View_msg_2, ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Retval
        End Function

        ''' <summary>
        ''' Unlike FindBy, this compares values exactly and also filters on LastPassword, and each
        ''' result carries only Id and Description. Returns Nothing when View is Nothing or the data
        ''' layer returns Nothing.
        ''' </summary>
        Public Shared Function SimpleHelp_FindBy(ByVal View As CLS_View) As CLS_View()
            Dim Criteria As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_VIEW
            Dim Retval() As CLS_View = Nothing
            Try
                If View IsNot Nothing Then
                    Dim Blank As New CLS_View
                    Criteria = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_VIEW
                    With CType(Criteria, CLS_CONF_DOC)
                        If (View.BookId <> Blank.BookId) Then
                            .Cve_Bloq = View.BookId
                        End If
                        If (View.CommonTemplate <> Blank.CommonTemplate) Then
                            .Common_Template = View.CommonTemplate
                        End If
                        If (View.Description <> Blank.Description) Then
                            .Desc_Doc = View.Description
                        End If
                        If (View.Id <> Blank.Id) Then
                            .Cve_Doc = View.Id
                        End If
                        If (View.LastPassword <> Blank.LastPassword) Then
                            .Ult_Pasw = View.LastPassword
                        End If
                        If (View.ParentTemplate <> Blank.ParentTemplate) Then
                            .PlantillaPadre = View.ParentTemplate
                        End If
                        If (View.PnlHeight <> Blank.PnlHeight) Then
                            .Alto_Pnlenc = View.PnlHeight
                        End If
                        If (View.Status <> Blank.Status) Then
                            .Estatus = View.Status
                        End If
                        Dim Tmp() As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_VIEW = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_VIEW.SimpleHelp_FindBy(Criteria)
                        If (Tmp IsNot Nothing) Then
                            ' Starting from an empty array means a non-null result that is empty
                            ' or all Nothing yields a zero-length array rather than Nothing.
                            ReDim Retval(-1)
                            For i As Integer = 0 To (Tmp.Length - 1)
                                If (Tmp(i) IsNot Nothing) Then
                                    ' The array grows by one for each non-null row. For a Tmp of
                                    ' three items with the middle one Nothing, Retval ends with
                                    ' two elements built from items 0 and 2.
                                    ReDim Preserve Retval(Retval.Length)
                                    Retval(Retval.Length - 1) = New CLS_View
                                    With Retval(Retval.Length - 1)
                                        .Id = CType(Tmp(i), CLS_CONF_DOC).Cve_Doc
                                        .Description = CType(Tmp(i), CLS_CONF_DOC).Desc_Doc
                                    End With
                                End If
                            Next
                        End If
                        Return Retval
                    End With
                End If
            Catch ex As Exception
                ' Errors are written to the console and then rethrown to the caller.
                Console.WriteLine(My.Resources.MissingLocal.Cls_View_msg_3 & ex.TargetSite.Name & My.Resources.MissingLocal.Cls_View_msg_4 & ex.Message)
                ' A plain Throw keeps the original exception and its stack trace, unlike the
                ' wrapping done in FindBy.
                Throw
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Both overloads return the data layer's table unchanged, and the second passes BookId
        ''' through.
        ''' </summary>
        Public Shared Function GetSimpleHelpTable() As System.Data.DataTable
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_VIEW.GetSimpleHelpTable()
        End Function

        Public Shared Function GetSimpleHelpTable(ByVal BookId As Integer) As System.Data.DataTable
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_VIEW.GetSimpleHelpTable(BookId)
        End Function
        ''' <summary>
        ''' This uses no instance state; the id comes from the data layer's lookup by ViewName.
        ''' </summary>
        Public Function GetId(ByVal ViewName As String) As Integer
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_VIEW.GetViewId(ViewName)
        End Function

        ''' <summary>
        ''' Delegates directly to the data-layer function of the same name.
        ''' </summary>
        Public Shared Function GetSimpleHelpTableActualizarProyectobyBiblioteca() As System.Data.DataTable
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_VIEW.GetSimpleHelpTableActualizarProyectobyBiblioteca()
        End Function


    End Class
End Namespace

Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.CLS_NOVASOFT
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects

Namespace eBook.BusinessLayer.InternalBooks

    ''' <summary>
    ''' Business-side wrapper over the data-layer filter of the same name. Loading copies the data
    ''' object's values and details into these properties, and Save copies them back. Between those
    ''' two steps, callers can fill in asked values with FillFilter or ApplyEnvironmentVariables,
    ''' and can build condition text from a detail list with GenerateFilterString.
    ''' </summary>
    Public Class CLS_TemplateFilters
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' This is the data-layer object that was last loaded or saved. Save writes into this same
        ''' instance, creating one first if it is Nothing, so Insert or Update runs on the object
        ''' LoadMe kept.
        ''' </summary>
        Public objFilter As DataLayer.InternalBooks.CLS_TemplateFilters

#Region " Constructors "

        ''' <summary>
        ''' Leaves every property at its default: FilterId and TemplateId 0, empty strings,
        ''' ModifiedQuery False, FilterCollection and objFilter Nothing. FindBy relies on such a
        ''' blank instance as its reference for which criteria were set.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' An id of zero or less leaves the instance blank, exactly as the parameterless
        ''' constructor does. Any other id is loaded through the data layer.
        ''' </summary>
        Public Sub New(ByVal filterid As Integer)
            LoadMe(filterid)
        End Sub

        ''' <summary>
        ''' Passing Nothing raises an exception rather than producing a blank instance.
        ''' </summary>
        Public Sub New(ByVal Filter As DataLayer.InternalBooks.CLS_TemplateFilters)
            LoadMe(Filter)
        End Sub

#End Region

#Region "Propiedades del Libro"

        ''' <summary>
        ''' Browsable(False) keeps BookName out of property grids, while the data properties below
        ''' are browsable there but marked read-only.
        ''' </summary>
        <System.ComponentModel.Category("Data"),
                        System.ComponentModel.Browsable(False), _
                        System.ComponentModel.DesignOnly(False), _
                        System.ComponentModel.Bindable(False), _
                        System.ComponentModel.ReadOnly(True), _
                        System.ComponentModel.Description("Indicates the name of the book.")> _
        Public ReadOnly Property BookName() As String
            Get
                ' The value is fixed and does not depend on the instance or its loaded data.
                Return p.a(1344480238)
            End Get

        End Property
#End Region

#Region "Propiedades"

        ''' <summary>
        ''' Zero means the filter has not been stored yet. Save calls Insert in that case and Update
        ''' for any other value.
        ''' </summary>
        <System.ComponentModel.Category("Data"), _
            System.ComponentModel.Browsable(True), _
            System.ComponentModel.DesignOnly(False), _
            System.ComponentModel.Bindable(True), _
            System.ComponentModel.Description("Indica el id de la configuración de este filtro."), _
            System.ComponentModel.ReadOnly(True), _
            System.ComponentModel.DisplayName("Id")> _
        Public Property FilterId As Integer

        ''' <summary>
        ''' The default empty string matters to FindBy, which treats any description equal to it
        ''' (after trimming and ignoring case) as no criterion.
        ''' </summary>
        <System.ComponentModel.Category("Data"), _
            System.ComponentModel.Browsable(True), _
            System.ComponentModel.DesignOnly(False), _
            System.ComponentModel.Bindable(True), _
            System.ComponentModel.Description("Indicates the description of the filter."), _
            System.ComponentModel.ReadOnly(True), _
            System.ComponentModel.DisplayName("Descripción")> _
        Public Property FilterDescription As String = String.Empty

        <System.ComponentModel.Category("Data"), _
            System.ComponentModel.Browsable(True), _
            System.ComponentModel.DesignOnly(False), _
            System.ComponentModel.Bindable(True), _
            System.ComponentModel.Description("Indicates the template id used to generate this filter."), _
            System.ComponentModel.ReadOnly(True), _
            System.ComponentModel.DisplayName("Plantilla")> _
        Public Property TemplateId As Integer

        ''' <summary>
        ''' ApplyEnvironmentVariables rewrites this text in place, replacing each asked detail's
        ''' VariableName with the variable's value.
        ''' </summary>
        <System.ComponentModel.Category("Data"), _
            System.ComponentModel.Browsable(True), _
            System.ComponentModel.DesignOnly(False), _
            System.ComponentModel.Bindable(True), _
            System.ComponentModel.Description("Indicates the filter string generated for this filter."), _
            System.ComponentModel.ReadOnly(True), _
            System.ComponentModel.DisplayName("Filtro")> _
        Public Property FilterSelection As String = String.Empty

        ''' <summary>
        ''' FindBy can use this as a criterion only when it is True, because False equals the blank
        ''' default and is skipped.
        ''' </summary>
        <System.ComponentModel.Category("Data"), _
            System.ComponentModel.Browsable(True), _
            System.ComponentModel.DesignOnly(False), _
            System.ComponentModel.Bindable(True), _
            System.ComponentModel.Description("Indicates if the filter query has been modified."), _
            System.ComponentModel.ReadOnly(True), _
            System.ComponentModel.DisplayName("Filtro Modificado")> _
        Public Property ModifiedQuery As Boolean = False


        ''' <summary>
        ''' This stays Nothing after default construction and after loading a filter that has no
        ''' details, so every reader checks both Nothing and Count before looping.
        ''' </summary>
        <System.ComponentModel.Category("Data"), _
            System.ComponentModel.Browsable(True), _
            System.ComponentModel.DesignOnly(False), _
            System.ComponentModel.Bindable(True), _
            System.ComponentModel.Description("Indica la colección de detalles del filtro."), _
            System.ComponentModel.ReadOnly(True), _
            System.ComponentModel.DisplayName("Detalles")> _
        Public Property FilterCollection As List(Of CLS_TemplateFilters_Detail)

#End Region

#Region " Métodos Privados "

        ''' <summary>
        ''' An id of zero or less returns before objFilter is touched, leaving it Nothing. Otherwise
        ''' the data layer builds the filter from the id and the overload below copies it. Every
        ''' exception is logged and rethrown as a plain Exception carrying only the formatted
        ''' message, so the original exception type does not reach the caller.
        ''' </summary>
        Private Sub LoadMe(ByVal filterid As Integer)
            Try
                If filterid <= 0 Then
                    Exit Sub
                End If

                LoadMe(New DataLayer.InternalBooks.CLS_TemplateFilters(filterid))
            Catch ex As Exception
                Console.WriteLine(String.Format(p.a(1344509460), ex.Message))
                Throw New Exception(String.Format(p.a(1344509460), ex.Message))
            End Try

        End Sub

        ''' <summary>
        ''' objFilter is stored even when the given filter's FilterId is zero or less. In that case
        ''' none of its values are copied, so this instance stays at its defaults, and a later Save
        ''' overwrites the kept object with those defaults.
        ''' </summary>
        Private Sub LoadMe(ByVal Filter As DataLayer.InternalBooks.CLS_TemplateFilters)
            Try
                If Filter Is Nothing Then
                    Throw New Exception(p.a(1344509895))
                End If
                objFilter = Filter
                With objFilter
                    If .FilterId > 0 Then
                        Me.FilterId = .FilterId
                        Me.TemplateId = .TemplateId
                        Me.FilterDescription = .FilterDescription
                        Me.FilterSelection = .FilterSelection
                        Me.ModifiedQuery = .ModifiedQuery

                        ' A source list that is Nothing or empty leaves FilterCollection as
                        ' Nothing, not an empty list. This matches what the other methods expect.
                        If .FilterCollection IsNot Nothing AndAlso .FilterCollection.Count > 0 Then
                            Me.FilterCollection = New List(Of CLS_TemplateFilters_Detail)
                            For Each fdetail In .FilterCollection
                                ' Each data-layer detail is wrapped in a new business detail. The
                                ' resulting list is separate from the source's list, so adding or
                                ' removing entries here does not change objFilter until Save runs.
                                Me.FilterCollection.Add(New CLS_TemplateFilters_Detail(fdetail))
                            Next
                        End If
                    End If
                End With

            Catch ex As Exception
                Console.WriteLine(String.Format(p.a(1344509460), ex.Message))
                Throw New Exception(String.Format(p.a(1344509460), ex.Message))
            End Try
        End Sub

#End Region

#Region " Métodos Públicos "

        ''' <summary>
        ''' Copies the header values onto objFilter, rebuilds its detail list from this instance's
        ''' details, then inserts or updates. It returns whatever Insert or Update returns.
        ''' </summary>
        Public Function Save() As Integer
            Dim oBSEntity As DataLayer.InternalBooks.CLS_TemplateFilters
            Try
                ' objFilter is Nothing after the parameterless constructor or after loading an id
                ' of zero or less. In that case a fresh data object is used.
                If Me.objFilter Is Nothing Then
                    Me.objFilter = New DataLayer.InternalBooks.CLS_TemplateFilters
                End If
                oBSEntity = Me.objFilter
                With oBSEntity
                    .FilterDescription = Me.FilterDescription
                    .FilterId = Me.FilterId
                    .FilterSelection = Me.FilterSelection
                    .ModifiedQuery = Me.ModifiedQuery
                    .TemplateId = Me.TemplateId
                    ' The data object's detail list is always replaced with a new one. Details
                    ' removed here therefore disappear from it too, and with no details it
                    ' receives an empty list rather than Nothing.
                    Dim hasdetails As Boolean = If(Me.FilterCollection Is Nothing, False, If(Me.FilterCollection.Count > 0, True, False))
                    .FilterCollection = New List(Of DataLayer.CLS_TemplateFilters_Detail)
                    If hasdetails = True Then
                        For Each fdetail In Me.FilterCollection
                            ' Nothing entries are dropped, so the saved list can be shorter than
                            ' FilterCollection.
                            If fdetail Is Nothing Then
                                Continue For
                            End If
                            ' Every detail field is copied by hand. A new property on the detail
                            ' types is not saved unless it is also copied here.
                            Dim filterDetail As New DataLayer.CLS_TemplateFilters_Detail
                            With filterDetail
                                .Ask = fdetail.Ask
                                .Concatena = fdetail.Concatena
                                .DefValue = fdetail.DefValue
                                .FieldBookType = fdetail.FieldBookType
                                .FieldDescription = fdetail.FieldDescription
                                .FieldName = fdetail.FieldName
                                .Id = fdetail.Id
                                .Operator = fdetail.Operator
                                .SectionType = fdetail.SectionType
                                .VariableName = fdetail.VariableName
                                .EnvironmentVariable = fdetail.EnvironmentVariable
                                .FieldHelpId = fdetail.FieldHelpId
                                .Obligatorio = fdetail.Obligatorio
                            End With
                            .FilterCollection.Add(filterDetail)
                        Next
                    End If
                    ' Example: a filter built with the parameterless constructor has FilterId 0
                    ' and is inserted, while one loaded with FilterId 12 is updated. Insert's
                    ' result is returned to the caller and is not written back into Me.FilterId
                    ' here.
                    If .FilterId = 0 Then
                        Return .Insert
                    Else
                        Return .Update
                    End If
                End With
            Catch ex As Exception
                ' The same exception object is rethrown after logging, unlike the other methods,
                ' which wrap the exception in a new one.
                Console.WriteLine(p.a(1344509796) + ex.Message)
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns True as soon as any non-Nothing detail still has Ask set. An empty or Nothing
        ''' collection returns False.
        ''' </summary>
        Public Function HasQuestions() As Boolean
            Dim Detail As CLS_TemplateFilters_Detail
            Try
                If Me.FilterCollection IsNot Nothing AndAlso Me.FilterCollection.Count > 0 Then
                    For Each item In Me.FilterCollection
                        Detail = item
                        Dim hasask As Boolean = If(Detail Is Nothing, False, Detail.Ask)
                        If hasask = True Then
                            Return True
                        End If
                    Next
                End If
                Return False
            Catch ex As Exception
                Dim errstring As String = String.Format(p.a(1344509765), ex.Message)
                Console.WriteLine(errstring)
                Throw New Exception(errstring)
            End Try
        End Function

        ''' <summary>
        ''' Maps parameters to asked details by position: the n-th detail with Ask True receives
        ''' arrParams(n). Example: with details [asked, not asked, asked] and params ["A ",
        ''' Nothing], the first asked detail gets DefValue "A" and Ask False. The second asked
        ''' detail meets Nothing at index 1 and stays asked. The method returns 0 on the normal
        ''' path, including when nothing was filled.
        ''' </summary>
        Public Function FillFilter(ByVal arrParams As ArrayList) As Integer
            Dim pIndex As Integer = 0
            Try
                If Me.HasQuestions = True Then
                    If Me.FilterCollection IsNot Nothing AndAlso Me.FilterCollection.Count > 0 Then
                        If arrParams IsNot Nothing AndAlso arrParams.Count > 0 Then
                            For Each Detail In Me.FilterCollection
                                If Detail IsNot Nothing Then
                                    If Detail.Ask = True Then
                                        ' With more asked details than parameters, the extra
                                        ' details keep Ask True. A Nothing parameter is skipped,
                                        ' but its position is still used up.
                                        If pIndex <= (arrParams.Count - 1) AndAlso arrParams(pIndex) IsNot Nothing Then
                                            ' Clearing Ask makes GenerateFilterString use this
                                            ' DefValue instead of the VariableName placeholder.
                                            Detail.DefValue = arrParams(pIndex).ToString.Trim
                                            Detail.Ask = False
                                        End If
                                        ' The index advances for every asked detail, filled or
                                        ' not, so later parameters stay aligned with later asked
                                        ' details.
                                        pIndex = pIndex + 1
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
                Return 0
            Catch ex As Exception
                ' Unlike the other methods, a failure here is logged and reported as -1 instead of
                ' being thrown.
                Console.WriteLine(p.a(1344509745) + ex.TargetSite.Name + p.a(1344410934) + ex.Message, p.a(1344412663), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' Only details still marked Ask with an EnvironmentVariable above zero count. Details
        ''' already answered by FillFilter or ApplyEnvironmentVariables do not. A date detail whose
        ''' value was not a date keeps Ask set, so this can stay True after
        ''' ApplyEnvironmentVariables has run.
        ''' </summary>
        Public Function HasEnvironmentVariables() As Boolean
            Dim Detail As CLS_TemplateFilters_Detail
            Try
                If FilterCollection IsNot Nothing AndAlso FilterCollection.Count > 0 Then
                    For Each item In Me.FilterCollection
                        Detail = item
                        Dim hasvar As Boolean = If(Detail Is Nothing, False, If(Detail.Ask, If(Detail.EnvironmentVariable > 0, True, False), False))
                        If hasvar = True Then
                            Return True
                        End If
                    Next
                End If
                Return False
            Catch ex As Exception
                Dim errstring As String = String.Format(p.a(1344508104), ex.Message)
                Console.WriteLine(errstring)
                Throw New Exception(errstring)
            End Try
        End Function

        ''' <summary>
        ''' For each asked detail linked to an environment variable, fetches the variable's value
        ''' and substitutes it into FilterSelection for every occurrence of the detail's
        ''' VariableName. It then stores the value in DefValue and clears Ask, so the detail is not
        ''' asked again.
        ''' </summary>
        Public Sub ApplyEnvironmentVariables()
            Dim Detail As CLS_TemplateFilters_Detail
            Try
                If Me.FilterCollection IsNot Nothing AndAlso Me.FilterCollection.Count > 0 Then
                    For Each item In Me.FilterCollection
                        Detail = item
                        Dim hasvar As Boolean = If(Detail.Ask, If(Detail.EnvironmentVariable > 0, True, False), False)
                        If hasvar = True Then
                            ' The value is looked up by the detail's EnvironmentVariable number,
                            ' and its type depends on that variable.
                            Dim value As Object = CLS_EnvironmentVariables.GetEnvironmentVariableValue(Detail.EnvironmentVariable)
                            ' For the two block-counter variables, the value is turned into a
                            ' string and one fixed substring is replaced before the value is used.
                            Select Case Detail.EnvironmentVariable
                                Case CLS_EnvironmentVariables.eVariable.ContadorBloqueRemision, CLS_EnvironmentVariables.eVariable.ContadorBloqueTransmittal
                                    value = value.ToString.Replace(p.a(1344457676), p.a(1344455279))
                            End Select

                            ' The type is trimmed and upper-cased, so differences in case or
                            ' spacing in FieldBookType do not change which branch runs.
                            Dim fieldtype As String = Detail.FieldBookType.Trim.ToUpper

                            Select Case fieldtype
                                ' These are the two text types, also used by GenerateFilterString.
                                ' The value is wrapped in one of two format patterns, chosen by
                                ' whether the detail's Operator equals one particular operator.
                                Case p.a(1344424361), p.a(1344423740)
                                    Me.FilterSelection = Replace(Me.FilterSelection, Detail.VariableName, IIf(Detail.Operator = p.a(1344508083), String.Format(p.a(1344508046), value.ToString), String.Format(p.a(1344409005), value.ToString)))
                                    Detail.DefValue = value
                                    Detail.Ask = False
                                ' For the date type, substitution happens only when IsDate accepts
                                ' the value. Otherwise FilterSelection, DefValue and Ask are all
                                ' left unchanged.
                                Case p.a(1344424032)
                                    If IsDate(value) = True Then
                                        ' The date is written with a fixed format pattern, so the
                                        ' text does not depend on how the value was stored.
                                        Me.FilterSelection = Replace(Me.FilterSelection, Detail.VariableName, String.Format(p.a(1344409005), Format(value, p.a(1344440718))))
                                        Detail.DefValue = value
                                        Detail.Ask = False
                                    End If
                                Case Else
                                    ' All other types are inserted as the value's plain text,
                                    ' without the wrapping used for text and date types.
                                    Me.FilterSelection = Replace(Me.FilterSelection, Detail.VariableName, value.ToString)
                                    Detail.DefValue = value
                                    Detail.Ask = False
                            End Select
                        End If
                    Next
                End If
            Catch ex As Exception
                Dim errstring As String = String.Format(p.a(1344508056), ex.Message)
                Console.WriteLine(errstring)
                Throw New Exception(errstring)
            End Try
        End Sub

        ''' <summary>
        ''' Builds one condition string from a detail list, without touching any instance. A row
        ''' counts only when FieldName, FieldBookType, Operator and DefValue are all non-blank after
        ''' trimming. Valid rows become fragments that are joined in list order and wrapped as a
        ''' whole. A Nothing or empty list, or a list with no valid rows, yields an empty string.
        ''' </summary>
        Public Shared Function GenerateFilterString(Filters As List(Of CLS_TemplateFilters_Detail), Optional UseBrackets As Boolean = True) As String
            Dim Detail As CLS_TemplateFilters_Detail
            Dim filterstring As String = String.Empty
            Dim trimmedstring As String = String.Empty
            Dim FinalSQL As String = String.Empty

            Try
                If Filters IsNot Nothing AndAlso Filters.Count > 0 Then
                    For Each Detail In Filters
                        filterstring = String.Empty
                        If Detail IsNot Nothing Then
                            ' DefValue must be non-blank even for asked rows that will output
                            ' VariableName instead. A Nothing in any of the four tested fields
                            ' raises, and the error surfaces as the wrapped exception below.
                            Dim validrow As Boolean = If(Detail.FieldName.Trim = String.Empty OrElse Detail.FieldBookType.Trim = String.Empty OrElse Detail.Operator.Trim = String.Empty, False, If(Detail.DefValue.Trim = String.Empty, False, True))
                            If validrow = True Then
                                ' The text-type test trims and upper-cases FieldBookType, matching
                                ' ApplyEnvironmentVariables.
                                Dim isstring As Boolean = _
                                    If(Detail.FieldBookType.Trim.ToUpper = p.a(1344424361) OrElse _
                                       Detail.FieldBookType.Trim.ToUpper = p.a(1344423740), True, False)

                                If isstring = True Then
                                    ' One particular operator switches text rows to a different
                                    ' layout, in which the operator itself is not written and
                                    ' fixed pieces surround the value instead.
                                    Dim canusefunctions As Boolean = If(Detail.Operator = p.a(1344424432), True, False)
                                    If canusefunctions = True Then
                                        ' UseBrackets decides whether the field name gets the
                                        ' surrounding pieces. When it is False, this layout adds
                                        ' nothing after the name, while the other layouts add a
                                        ' separator.
                                        filterstring = IIf(UseBrackets, p.a(1344507969), String.Empty) &
                                                 Detail.FieldName &
                                                 IIf(UseBrackets, p.a(1344461336), String.Empty) &
                                                 p.a(1344507993) &
                                                 IIf(Detail.Ask = False, sqlEscape(Detail.DefValue), Detail.VariableName.Trim) &
                                                 p.a(1344507944)
                                    Else
                                        filterstring = IIf(UseBrackets, p.a(1344507969), String.Empty) &
                                                 Detail.FieldName &
                                                 IIf(UseBrackets, p.a(1344507937), p.a(1344479266)) &
                                                 Detail.Operator &
                                                 p.a(1344507966) &
                                                 IIf(Detail.Ask = False, sqlEscape(Detail.DefValue), Detail.VariableName.Trim) &
                                                 p.a(1344458172)
                                    End If
                                Else
                                    ' Here FieldBookType is compared as stored, without the Trim
                                    ' and ToUpper used in the text test above.
                                    If Detail.FieldBookType = p.a(1344424032) Then
                                        ' IsDate checks DefValue even when the row is asked.
                                        ' Example: Ask True, DefValue "x", VariableName "@F"
                                        ' produces no fragment, so the row is silently dropped.
                                        If IsDate(Detail.DefValue) Then
                                            filterstring = IIf(UseBrackets, p.a(1344507969), String.Empty) &
                                                     Detail.FieldName &
                                                     IIf(UseBrackets, p.a(1344507937), p.a(1344479266)) &
                                                     Detail.Operator &
                                                     p.a(1344507966) &
                                                     IIf(Detail.Ask = False, Detail.DefValue, Detail.VariableName.Trim) &
                                                     p.a(1344458172)
                                        End If
                                    Else
                                        ' Other types place the value directly after the operator
                                        ' and a separator, with no pieces around it.
                                        filterstring = IIf(UseBrackets, p.a(1344507969), String.Empty) &
                                                     Detail.FieldName &
                                                     IIf(UseBrackets, p.a(1344507937), p.a(1344479266)) &
                                                     Detail.Operator &
                                                     p.a(1344479266) &
                                                     IIf(Detail.Ask = False, Detail.DefValue, Detail.VariableName.Trim)
                                    End If
                                End If

                                ' The first non-empty fragment starts the text with no connector.
                                ' Each later fragment is preceded by a connector chosen from its
                                ' own Concatena, so the first valid row's Concatena is never used.
                                ' Example: rows A, B, C, where B's Concatena matches the tested
                                ' value and C's does not, give A, then the first connector, then
                                ' B, then the other connector, then C.
                                If filterstring.Trim <> String.Empty Then
                                    If trimmedstring.Trim = String.Empty Then
                                        trimmedstring += filterstring
                                    Else
                                        Dim hasAndCond As Boolean = If(Detail.Concatena.Trim.ToUpper = p.a(1344493514), True, False)
                                        If hasAndCond = True Then
                                            trimmedstring += p.a(1344507959) + filterstring
                                        Else
                                            trimmedstring += p.a(1344456987) + filterstring
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    Next
                    ' The outer wrapping is added only when some fragment was produced, so an
                    ' input with no valid rows yields an empty string, not an empty pair of
                    ' wrappers.
                    If trimmedstring.Trim <> String.Empty Then
                        trimmedstring = p.a(1344507906) + trimmedstring + p.a(1344507930)
                    End If
                End If
                FinalSQL = trimmedstring
            Catch ex As Exception
                Dim errstring As String = String.Format(p.a(1344507922), ex.Message)
                Console.WriteLine(errstring)
                Throw New Exception(errstring)
            End Try
            Return FinalSQL
        End Function

        ''' <summary>
        ''' Copies the array into a list and delegates, so both overloads follow the same rules. A
        ''' Nothing or empty array passes a Nothing list, which yields an empty string.
        ''' </summary>
        Public Shared Function GenerateFilterString(filterCollection() As CLS_TemplateFilters_Detail, Optional UseBrackets As Boolean = True) As String
            Dim result As String = String.Empty
            Dim detailsArray As List(Of CLS_TemplateFilters_Detail) = Nothing

            Try
                Dim hasdetails As Boolean = If(filterCollection Is Nothing, False, If(filterCollection.Length > 0, True, False))
                If hasdetails = True Then
                    detailsArray = New List(Of CLS_TemplateFilters_Detail)

                    For Each item In filterCollection
                        detailsArray.Add(item)
                    Next
                End If

                result = GenerateFilterString(detailsArray, UseBrackets)

            Catch ex As Exception
                Dim errstring As String = String.Format(p.a(1344507922), ex.Message)
                Console.WriteLine(errstring)
                Throw New Exception(errstring)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Defers entirely to the data layer. Only the error is changed, rethrown as a plain
        ''' Exception with a formatted message.
        ''' </summary>
        Public Shared Function FilterisValidforTemplate(ByVal FilterId As Integer, ByVal TemplateId As Integer) As Boolean
            Try
                Return DataLayer.InternalBooks.CLS_TemplateFilters.FilterisValidforTemplate(FilterId, TemplateId)
            Catch ex As Exception
                Dim errstring As String = String.Format(p.a(1344508358), ex.Message)
                Console.WriteLine(errstring)
                Throw New Exception(errstring)
            End Try
        End Function

        ''' <summary>
        ''' FixedHeaderTable reports this constant, so every instance answers True.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

        ''' <summary>
        ''' Query by example. Each header property of FilterCfg is compared with a freshly built
        ''' blank instance, and only values that differ are set on the data-layer criteria. Example:
        ''' a FilterCfg with only TemplateId 7 searches by TemplateId alone. A consequence is that
        ''' FilterId 0, an empty description or ModifiedQuery False can never be searched for.
        ''' FilterCollection is not used as a criterion.
        ''' </summary>
        Public Shared Function FindBy(ByVal FilterCfg As CLS_TemplateFilters) As List(Of CLS_TemplateFilters)
            Dim returnarray As List(Of CLS_TemplateFilters) = Nothing
            Try
                If FilterCfg Is Nothing Then
                    Throw New Exception(p.a(1344508302))
                End If

                Dim blankfilter As New CLS_TemplateFilters
                Dim filter As New DataLayer.InternalBooks.CLS_TemplateFilters
                With FilterCfg

                    ' The strings are compared after trimming and ignoring case, so an all-blank
                    ' description counts as unset. When the value differs, the untrimmed original
                    ' is passed to the data layer.
                    If .FilterDescription.Trim.ToUpper <> blankfilter.FilterDescription.Trim.ToUpper Then filter.FilterDescription = .FilterDescription
                    If .FilterId <> blankfilter.FilterId Then filter.FilterId = .FilterId
                    If .FilterSelection.Trim.ToUpper <> blankfilter.FilterSelection.Trim.ToUpper Then filter.FilterSelection = .FilterSelection
                    If .ModifiedQuery <> blankfilter.ModifiedQuery Then filter.ModifiedQuery = .ModifiedQuery
                    If .TemplateId <> blankfilter.TemplateId Then filter.TemplateId = .TemplateId

                End With

                Dim dTable As List(Of DataLayer.InternalBooks.CLS_TemplateFilters) = DataLayer.InternalBooks.CLS_TemplateFilters.FindBy(filter)
                ' When no rows come back, the method returns Nothing, not an empty list, so
                ' callers must check for Nothing.
                If dTable IsNot Nothing AndAlso dTable.Count > 0 Then
                    Dim ArrCollection As New List(Of CLS_TemplateFilters)
                    For Each row As DataLayer.InternalBooks.CLS_TemplateFilters In dTable
                        ' Each row goes through the wrapping constructor, so a row with FilterId
                        ' zero or less becomes a blank instance that still keeps that row as its
                        ' objFilter.
                        ArrCollection.Add(New CLS_TemplateFilters(row))
                    Next
                    returnarray = ArrCollection
                End If
            Catch ex As Exception
                Console.WriteLine(p.a(1344508206) + ex.Message)
                Throw ex
            End Try
            Return returnarray
        End Function

        ''' <summary>
        ''' This and the next three shared functions pass straight through to the data layer with no
        ''' logging or wrapping, so its exceptions reach the caller as thrown.
        ''' </summary>
        Public Shared Function GetSimpleHelpByTemplate(ByVal TemplateId As Integer) As DataTable
            Return DataLayer.InternalBooks.CLS_TemplateFilters.GetSimpleHelpByTemplate(TemplateId)
        End Function

        Public Shared Function GetSimpleHelpTable() As DataTable
            Return DataLayer.InternalBooks.CLS_TemplateFilters.GetSimpleHelpTable
        End Function

        Public Shared Function GetFilterId(ByVal FilterDescription As String) As Integer
            Return DataLayer.InternalBooks.CLS_TemplateFilters.GetFilterId(FilterDescription)
        End Function

        Public Shared Function GetSimpleHelpTableActualizarProyectobyBiblioteca() As DataTable
            Return DataLayer.InternalBooks.CLS_TemplateFilters.GetSimpleHelpTableActualizarProyectobyBiblioteca()
        End Function

#End Region

#Region " IInternalBook "

        ''' <summary>
        ''' Both this and Version return fixed values, the same for every instance.
        ''' </summary>
        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return p.a(1344508173)
            End Get
        End Property

        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return p.a(1344520771)
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property
        ''' <summary>
        ''' Builds the fixed field layout of the filter book. Four header fields (section "E") are
        ''' placed at Y 5, 25, 45 and 65 with tab stops 0 to 12. Twelve detail fields (section "D")
        ''' follow, with tab stops 0 to 44 in steps of 4 and no coordinates set. Every field is
        ''' read-only. All are mandatory except the last two, and the collection keeps the order in
        ''' which fields are added.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim newFieldsarray As CLS_Template_Field_Collection = Nothing
            Try

                newFieldsarray = New CLS_Template_Field_Collection
                Dim newField As New CLS_Template_Fields

                With newField
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = p.a(1344484025)
                    .FieldName = p.a(1344483977)
                    .FieldType = p.a(1344421894)
                    .isMandatory = True
                    ' In this layout, fields given a Length above zero leave Letter empty or
                    ' unset, while the remaining fields get a Letter value.
                    .Letter = p.a(1344421907)
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 0
                End With
                newFieldsarray.Add(newField)

                newField = New CLS_Template_Fields
                With newField
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = p.a(1344508649)
                    .FieldName = p.a(1344508666)
                    .FieldType = p.a(1344424361)
                    .isMandatory = True
                    .Length = 4000
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 4
                End With
                newFieldsarray.Add(newField)

                newField = New CLS_Template_Fields
                With newField
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = p.a(1344422136)
                    .FieldName = p.a(1344508617)
                    .FieldType = p.a(1344424361)
                    .isMandatory = True
                    .Length = 1000
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 8
                End With
                newFieldsarray.Add(newField)

                newField = New CLS_Template_Fields
                With newField
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = p.a(1344508637)
                    .FieldName = p.a(1344508578)
                    .FieldType = p.a(1344421894)
                    .isMandatory = True
                    .Length = 0
                    .Letter = p.a(1344422762)
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 12
                End With
                newFieldsarray.Add(newField)

                newField = New CLS_Template_Fields
                With newField
                    .Description = p.a(1344508598)
                    .FieldName = p.a(1344532567)
                    .FieldType = p.a(1344424361)
                    .isMandatory = True
                    .Length = 50
                    .Read_Only = True
                    .SectionType = "D"c
                    .TabIndex = 0
                End With
                newFieldsarray.Add(newField)

                newField = New CLS_Template_Fields
                With newField
                    .Description = p.a(1344508545)
                    .FieldName = p.a(1344508545)
                    .FieldType = p.a(1344424361)
                    .Length = 20
                    .isMandatory = True
                    .Read_Only = True
                    .SectionType = "D"c
                    .TabIndex = 4
                End With
                newFieldsarray.Add(newField)

                newField = New CLS_Template_Fields
                With newField
                    .Description = p.a(1344508563)
                    .FieldName = p.a(1344481594)
                    .FieldType = p.a(1344424361)
                    .Length = 50
                    .isMandatory = True
                    .Read_Only = True
                    .SectionType = "D"c
                    .TabIndex = 8
                End With
                newFieldsarray.Add(newField)

                newField = New CLS_Template_Fields
                With newField
                    .Description = p.a(1344460517)
                    .FieldName = p.a(1344508539)
                    .FieldType = p.a(1344424361)
                    .Length = 50
                    .isMandatory = True
                    .Read_Only = True
                    .SectionType = "D"c
                    .TabIndex = 12
                End With
                newFieldsarray.Add(newField)

                newField = New CLS_Template_Fields
                With newField
                    .Description = p.a(1344465597)
                    .FieldName = p.a(1344508489)
                    .FieldType = p.a(1344424361)
                    .Length = 20
                    .isMandatory = True
                    .Read_Only = True
                    .SectionType = "D"c
                    .TabIndex = 16
                End With
                newFieldsarray.Add(newField)

                newField = New CLS_Template_Fields
                With newField
                    .Description = p.a(1344508509)
                    .FieldName = p.a(1344508463)
                    .FieldType = p.a(1344424361)
                    .Length = 8
                    .isMandatory = True
                    .Read_Only = True
                    .SectionType = "D"c
                    .TabIndex = 20
                End With
                newFieldsarray.Add(newField)

                newField = New CLS_Template_Fields
                With newField
                    .Description = p.a(1344508478)
                    .FieldName = p.a(1344508425)
                    .FieldType = p.a(1344424361)
                    .Length = 30
                    .isMandatory = True
                    .Read_Only = True
                    .SectionType = "D"c
                    .TabIndex = 24
                End With
                newFieldsarray.Add(newField)

                newField = New CLS_Template_Fields
                With newField
                    .Description = p.a(1344478855)
                    .FieldName = p.a(1344508440)
                    .FieldType = p.a(1344424361)
                    .Length = 1000
                    .isMandatory = True
                    .Read_Only = True
                    .SectionType = "D"c
                    .TabIndex = 28
                End With
                newFieldsarray.Add(newField)

                newField = New CLS_Template_Fields
                With newField
                    .Description = p.a(1344508907)
                    .FieldName = p.a(1344508923)
                    .FieldType = p.a(1344421894)
                    .Letter = p.a(1344410276)
                    .isMandatory = True
                    .Read_Only = True
                    .SectionType = "D"c
                    .TabIndex = 32
                End With
                newFieldsarray.Add(newField)

                newField = New CLS_Template_Fields
                With newField
                    .Description = p.a(1344508913)
                    .FieldName = p.a(1344534050)
                    .FieldType = p.a(1344421894)
                    .Letter = p.a(1344410198)
                    .isMandatory = True
                    .Read_Only = True
                    .SectionType = "D"c
                    .TabIndex = 36
                End With
                newFieldsarray.Add(newField)

                newField = New CLS_Template_Fields
                With newField
                    .Description = p.a(1344508888)
                    .Documentation = p.a(1344508843)
                    .FieldName = p.a(1344508831)
                    .FieldType = p.a(1344421894)
                    .Letter = p.a(1344410572)
                    .isMandatory = False
                    .Read_Only = True
                    .SectionType = "D"c
                    .TabIndex = 40
                End With
                newFieldsarray.Add(newField)

                newField = New CLS_Template_Fields
                With newField
                    .Description = p.a(1344534021)
                    .Documentation = p.a(1344508781)
                    .FieldName = p.a(1344534021)
                    .FieldType = p.a(1344438349)
                    .Letter = p.a(1344410490)
                    .isMandatory = False
                    .Read_Only = True
                    .SectionType = "D"c
                    .TabIndex = 44
                    ' Only the last field sets a DefaultValue, so every other field keeps whatever
                    ' CLS_Template_Fields starts with.
                    .DefaultValue = 0
                End With
                newFieldsarray.Add(newField)

            Catch ex As Exception
                ' Any failure while building the layout is logged and rethrown as a plain
                ' Exception, so no partly built collection is returned.
                Dim errstring As String = String.Format(p.a(1344508736), ex.Message)
                Console.WriteLine(errstring)
                Throw New Exception(errstring)
            End Try
            Return newFieldsarray
        End Function

#End Region

    End Class

End Namespace

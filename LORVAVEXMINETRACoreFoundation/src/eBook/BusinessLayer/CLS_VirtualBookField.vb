' Maps one virtual-book column between typed properties and a CLS_FileVirtualConf record that
' stores them as short text codes. The constructors and Load copy a record into the properties.
' Save copies the properties back into the held record, or into a new one, and calls Insert or
' Update. FindBy builds a filter record from the properties that differ from a fresh instance, and
' wraps each match. Load and Save share the record kept in m_VirtualBookColumn. Every method
' rethrows failures as a new Exception with a Spanish prefix.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Namespace eBook.BusinessLayer
Public Class CLS_VirtualBookField
    ''' <summary>
    ''' The underlying record, set by Load or created on the first Save, and written back on each
    ''' Save.
    ''' </summary>
    Private m_VirtualBookColumn As CLS_FileVirtualConf
    Public Property Id As Integer
    Public Property VirtualBookId As Integer
    Public Property TemplateId As Integer
    Public Property WorkSheet As String = String.Empty
    Public Property BookDescription As String = String.Empty
    ''' <summary>
    ''' Defaults to the moment of construction, so a new field saved without setting it stamps that
    ''' time.
    ''' </summary>
    Public Property LastImportDate As Date = Now()
    Public Property LastFileName As String = String.Empty
    Public Property IncludeColumn As Boolean
    Public Property ColumnName As String = String.Empty
    Public Property ColumnType As CLS_Template_Fields.eFieldTypes
    ''' <summary>
    ''' Held as text: Load assigns True, which becomes "True", and Save converts it with CBool, so
    ''' any non-empty value must convert to Boolean.
    ''' </summary>
    Public Property IsKeyColumn As String = String.Empty
    Public Property OriginalColumn As String = String.Empty
    ''' <summary>
    ''' Leaves Id at 0, so Save inserts a new record.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Passes a record built from Id into Load.
    ''' </summary>
    Public Sub New(Id As Integer)
        Me.Load(New CLS_FileVirtualConf(Id))
    End Sub
    Public Sub New(VirtualBookColumn As CLS_FileVirtualConf)
        Me.Load(VirtualBookColumn)
    End Sub
    ''' <summary>
    ''' A Nothing record leaves every property at its default and keeps m_VirtualBookColumn unset, so a later Save
    ''' inserts when Id is 0.
    ''' </summary>
    Private Sub Load(VirtualBookColumn As CLS_FileVirtualConf)
        Try
            If VirtualBookColumn IsNot Nothing Then
                Me.m_VirtualBookColumn = VirtualBookColumn
                With Me.m_VirtualBookColumn
                    Me.BookDescription = .Des_Bloq
                    Me.ColumnName = .Nom_Col
                    ' Codes are trimmed and upper-cased before matching; an unknown code leaves
                    ' ColumnType at its default.
                    Select Case .Tip_Col.Trim().ToUpper()
                        Case "TXT"
                            Me.ColumnType = CLS_Template_Fields.eFieldTypes.Texto
                        Case "DAT"
                            Me.ColumnType = CLS_Template_Fields.eFieldTypes.Fecha
                        Case "KEY"
                            Me.ColumnType = CLS_Template_Fields.eFieldTypes.Clave
                        Case "NUM"
                            Me.ColumnType = CLS_Template_Fields.eFieldTypes.Numero
                    End Select
                    Me.Id = .Id
                    ' Any value other than NUM counts as included: "INC" gives True, while " num "
                    ' trims and upper-cases to NUM and leaves False.
                    If .Inc_Col.Trim().ToUpper() <> "NUM" Then Me.IncludeColumn = True
                    ' Only KEY sets the flag; otherwise IsKeyColumn stays empty, which Save writes
                    ' back as CON.
                    If .Key_Col.Trim().ToUpper() = "KEY" Then Me.IsKeyColumn = True
                    Me.LastFileName = .Ult_Archivo
                    Me.LastImportDate = .Ult_Import
                    Me.OriginalColumn = .Org_Col
                    Me.TemplateId = .Id_Doc
                    Me.VirtualBookId = .Cve_Bloq
                    Me.WorkSheet = .Hoja_Trabajo
                End With

            End If
        Catch ex As Exception
            ' Callers get a plain Exception whose message is this prefix plus the cause's message.
            Dim Err As String = "Error al cargar la columna. " & ex.Message
            Console.WriteLine(Err)
            Throw New Exception(Err)
        End Try
    End Sub
    Public Function Save() As Integer
        Dim res As Integer
        Try
            ' An object built with New() or from Nothing gets a fresh record here, which is kept
            ' for later saves.
            If Me.m_VirtualBookColumn Is Nothing Then Me.m_VirtualBookColumn = New CLS_FileVirtualConf()
            With Me.m_VirtualBookColumn
                .Cve_Bloq = Me.VirtualBookId
                .Des_Bloq = Me.BookDescription
                .Hoja_Trabajo = Me.WorkSheet
                .Id = Me.Id
                .Id_Doc = Me.TemplateId
                Dim _clsInc As Boolean = Me.IncludeColumn
                If _clsInc = True Then
                    .Inc_Col = "INC"
                Else
                    .Inc_Col = "NUM"
                End If
                ' Empty text counts as not a key; other text goes through CBool, so "True" yields
                ' KEY and "False" yields CON.
                If Not String.IsNullOrEmpty(Me.IsKeyColumn) AndAlso CBool(Me.IsKeyColumn) = True Then
                    .Key_Col = "KEY"
                Else
                    .Key_Col = "CON"
                End If
                .Nom_Col = Me.ColumnName
                .Org_Col = Me.OriginalColumn
                ' Reverse of the mapping in Load, so a field that is loaded and then saved keeps
                ' its type code.
                Select Case Me.ColumnType
                    Case CLS_Template_Fields.eFieldTypes.Clave
                        .Tip_Col = "KEY"
                    Case CLS_Template_Fields.eFieldTypes.Fecha
                        .Tip_Col = "DAT"
                    Case CLS_Template_Fields.eFieldTypes.Numero
                        .Tip_Col = "NUM"
                    Case CLS_Template_Fields.eFieldTypes.Texto
                        .Tip_Col = "TXT"
                End Select
                .Ult_Archivo = Me.LastFileName
                .Ult_Import = Me.LastImportDate
                ' Id 0 means a new row; res is whatever Insert or Update returns.
                If Me.Id = 0 Then res = .Insert() Else res = .Update()
            End With
        Catch ex As Exception
            Dim Err As String = "Error al guardar el formato del libro virtual. " & ex.Message
            Console.WriteLine(Err)
            Throw New Exception(Err)
        End Try
        Return res
    End Function
    ''' <summary>
    ''' Query by example: only properties that differ from a freshly constructed instance become
    ''' filter values on the record passed to CLS_FileVirtualConf.FindBy.
    ''' </summary>
    Public Shared Function FindBy(ColumnCfg As CLS_VirtualBookField) As List(Of CLS_VirtualBookField)
        Dim res As List(Of CLS_VirtualBookField) = Nothing
        Dim lts As List(Of CLS_FileVirtualConf)
        Try
            If ColumnCfg IsNot Nothing Then
                ' emp supplies the defaults to compare against; LastImportDate is never copied to
                ' the filter.
                Dim emp As New CLS_VirtualBookField()
                Dim kp As New CLS_FileVirtualConf()
                With ColumnCfg
                    ' Text is compared trimmed and case-insensitively, so whitespace-only text
                    ' matches the empty default and is left out of the filter.
                    If .BookDescription.Trim().ToUpper() <> emp.BookDescription.Trim().ToUpper() Then kp.Des_Bloq = .BookDescription.Trim()
                    If .ColumnName.Trim().ToUpper() <> emp.ColumnName.Trim().ToUpper() Then kp.Nom_Col = .ColumnName.Trim()
                    If .ColumnType <> emp.ColumnType Then
                        Select Case .ColumnType
                            Case CLS_Template_Fields.eFieldTypes.Clave
                                kp.Tip_Col = "KEY"
                            Case CLS_Template_Fields.eFieldTypes.Fecha
                                kp.Tip_Col = "DAT"
                            Case CLS_Template_Fields.eFieldTypes.Numero
                                kp.Tip_Col = "NUM"
                            Case CLS_Template_Fields.eFieldTypes.Texto
                                kp.Tip_Col = "TXT"
                        End Select
                    End If
                    If .Id <> emp.Id Then kp.Id = .Id
                    If .IncludeColumn <> emp.IncludeColumn Then
                        Dim _Incl As Boolean = .IncludeColumn
                        If _Incl = True Then kp.Inc_Col = "INC" Else kp.Inc_Col = "NUM"
                    End If
                    ' The default is empty text, so any set value goes through CBool, and
                    ' non-Boolean text throws into the Catch below.
                    If .IsKeyColumn <> emp.IsKeyColumn Then
                        Dim _Incl As Boolean = CBool(.IsKeyColumn)
                        If _Incl = True Then kp.Key_Col = "KEY" Else kp.Key_Col = "CON"
                    End If
                    If .LastFileName.Trim().ToUpper() <> emp.LastFileName.Trim().ToUpper() Then kp.Ult_Archivo = .LastFileName.Trim()
                    ' Unlike the other text filters, this value is also upper-cased.
                    If .OriginalColumn.Trim().ToUpper() <> emp.OriginalColumn.Trim().ToUpper() Then kp.Org_Col = .OriginalColumn.Trim().ToUpper()
                    If .TemplateId <> emp.TemplateId Then kp.Id_Doc = .TemplateId
                    If .VirtualBookId <> emp.VirtualBookId Then kp.Cve_Bloq = .VirtualBookId
                    If .WorkSheet.Trim().ToUpper() <> emp.WorkSheet.Trim().ToUpper() Then kp.Hoja_Trabajo = .WorkSheet.Trim()
                End With
                lts = CLS_FileVirtualConf.FindBy(kp)
                ' When nothing matches, or ColumnCfg is Nothing, the result is Nothing rather than
                ' an empty list.
                If lts IsNot Nothing AndAlso lts.Count > 0 Then
                    Dim lst As New List(Of CLS_VirtualBookField)
                    ' kp is reused as the loop variable, and each match is wrapped through the
                    ' record constructor and Load.
                    For Each kp In lts
                        If kp IsNot Nothing Then
                            lst.Add(New CLS_VirtualBookField(kp))
                        End If
                    Next
                    res = lst
                End If
            End If
        Catch ex As Exception
            Dim Err As String = "Error al loacalizar el registro de formato de libro virtual. " & ex.Message
            Console.WriteLine(Err)
            Throw New Exception(Err)
        End Try
        Return res
    End Function
End Class
End Namespace

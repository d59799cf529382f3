' Wraps the data-layer note type CPY as a business object with plain properties. Load copies a
' stored note into the fields when its Id is above 0. Save copies the fields back and calls Update
' when Id is above 0, or Insert otherwise. FindBy builds a CPY filter from only those properties
' that differ from a fresh instance, then maps each result back. Errors go to the console: Load
' rethrows them, while Save and FindBy return 0 or Nothing instead.
Imports CPY = LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_NOTAS_CAMPO
Namespace eBook.BusinessLayer
Public Class CLS_FIELDNOTES
    ''' <summary>
    ''' The CPY object from the latest Load or Save; each call replaces it with a new one.
    ''' </summary>
    Private _storedNote As CPY
    ''' <summary>
    ''' Leaves Id at 0 and the strings empty, so calling Save on this instance inserts a new note.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(ByVal Id As Integer)
        Load(Id)
    End Sub
    ''' <summary>
    ''' Copies fields only when CPY reports an Id above 0. Otherwise the defaults stay and the
    ''' problem is written only to the console. An error is written to the console and rethrown.
    ''' </summary>
    Private Sub Load(ByVal noteId As Integer)
        Try
            Me._storedNote = New CPY(noteId)
            If _storedNote.Id > 0 Then
                With _storedNote
                    Me._id = .Id
                    Me._bookId = .Cve_Bloq
                    Me._numero_Documento = .Num_Doc
                    Me._fieldName = .Campo
                    Me._SectionType = .Tipo_Sec
                    Me._detalle_grid = .Renglon
                    Me._note = .Nota
                End With
            Else
                Console.Write("Elemento no existe")
            End If
        Catch ex As Exception
            Console.WriteLine("Error method: " + ex.TargetSite.Name + " >> " + ex.Message)
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Returns the result of Update or Insert. The instance's own Id is not changed by an insert.
    ''' </summary>
    Public Function Save() As Integer
        Try
            If Me.Id > 0 Then
                _storedNote = New CPY(Me.Id)
            Else
                _storedNote = New CPY
            End If
            With _storedNote
                .Campo = Me.FieldName
                .Cve_Bloq = Me.BookId
                .Nota = Me.Note
                .Num_Doc = Me.NumDoc
                .Renglon = Me.DetailRow
                ' Only the first character of SectionType is passed to CPY, which holds it as a
                ' Char.
                .Tipo_Sec = CType(Me.SectionType, Char)
                If Me.Id > 0 Then
                    Return .Update()
                Else
                    Return .Insert()
                End If
            End With
        Catch ex As Exception
            Console.WriteLine("Error al guardar Nota " + ex.Message)
        End Try
        ' Reached only after an exception, and New Integer is 0.
        Return New Integer
    End Function
    ''' <summary>
    ''' Returns Nothing when Note is Nothing, when CPY.findBy returns Nothing, or on an error.
    ''' Otherwise it returns an array that may be empty. A property equal to its default, such as a
    ''' BookId of 0 or an empty FieldName, cannot be searched for, because it is left out of the
    ''' filter. A Note with only BookId 5 set searches on Cve_Bloq = 5 alone.
    ''' </summary>
    Public Shared Function FindBy(ByVal Note As CLS_FIELDNOTES) As CLS_FIELDNOTES()
        Dim cy As CPY
        Dim ia As Integer
        Dim oResult() As CLS_FIELDNOTES = Nothing
        Dim nto As CLS_FIELDNOTES = Nothing
        Try
            If Not (Note Is Nothing) Then
                ' nto serves only as the set of default values that each criterion is compared
                ' against.
                nto = New CLS_FIELDNOTES
                cy = New CPY
                With cy
                    If Not (Note.BookId = nto.BookId) Then .Cve_Bloq = Note.BookId
                    If Not (Note.DetailRow = nto.DetailRow) Then .Renglon = Note.DetailRow
                    If Not (Note.FieldName = nto.FieldName) Then .Campo = Note.FieldName
                    If Not (Note.Id = nto.Id) Then .Id = Note.Id
                    If Not (Note.Note = nto.Note) Then .Nota = Note.Note
                    If Not (Note.NumDoc = nto.NumDoc) Then .Num_Doc = Note.NumDoc
                    If Not (Note.SectionType = nto.SectionType) Then .Tipo_Sec = CType(Note.SectionType, Char)
                    Dim allPyNotes() As CPY = CPY.findBy(cy)
                    If Not (allPyNotes Is Nothing) Then
                        oResult = New CLS_FIELDNOTES() {}
                        For ia = 0 To allPyNotes.Length - 1
                            If Not (allPyNotes(ia) Is Nothing) Then
                                ' Grows by one slot per entry that is not Nothing, so the result
                                ' can be shorter than allPyNotes.
                                ReDim Preserve oResult(oResult.Length)
                                oResult(oResult.Length - 1) = New CLS_FIELDNOTES
                                With oResult(oResult.Length - 1)
                                    .Id = allPyNotes(ia).Id
                                    .BookId = allPyNotes(ia).Cve_Bloq
                                    .DetailRow = allPyNotes(ia).Renglon
                                    .FieldName = allPyNotes(ia).Campo
                                    .Note = allPyNotes(ia).Nota
                                    .NumDoc = allPyNotes(ia).Num_Doc
                                    ' The Char from Tipo_Sec is converted implicitly to a
                                    ' one-character String.
                                    .SectionType = allPyNotes(ia).Tipo_Sec
                                End With
                            End If
                        Next
                    End If
                End With
            End If
            Return oResult
        Catch ex As Exception
            Console.WriteLine("Error method: " + ex.TargetSite.Name + " >> " + ex.Message)
        End Try
        Return Nothing
    End Function
    Private _id As Integer
    Public Property Id As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            Me._id = value
        End Set
    End Property
    Private _bookId As Integer
    Public Property BookId As Integer
        Get
            Return Me._bookId
        End Get
        Set(ByVal value As Integer)
            Me._bookId = value
        End Set
    End Property
    Private _numero_Documento As Integer
    Public Property NumDoc As Integer
        Get
            Return Me._numero_Documento
        End Get
        Set(ByVal value As Integer)
            Me._numero_Documento = value
        End Set
    End Property
    Private _fieldName As String = String.Empty
    Public Property FieldName As String
        Get
            Return Me._fieldName
        End Get
        Set(ByVal value As String)
            Me._fieldName = value
        End Set
    End Property
    Private _SectionType As String = String.Empty
    Public Property SectionType As String
        Get
            Return Me._SectionType
        End Get
        Set(ByVal value As String)
            Me._SectionType = value
        End Set
    End Property
    Private _detalle_grid As Integer
    Public Property DetailRow As Integer
        Get
            Return Me._detalle_grid
        End Get
        Set(ByVal value As Integer)
            Me._detalle_grid = value
        End Set
    End Property
    Private _note As String = String.Empty
    Public Property Note As String
        Get
            Return Me._note
        End Get
        Set(ByVal value As String)
            Me._note = value
        End Set
    End Property
End Class
End Namespace

' Finds every public class in this assembly that can be assigned to IInternalBook, creates each
' one and makes sure its stored book matches the template the class describes. It reports progress
' through row 0 of a ProgressTableDataTable. VerifyBookStruct looks up the book by name: it
' creates the template, the book record and the tables for a new book, and for an existing book it
' saves the template again only when the version calls for it. After each book is verified, books
' that have known names get their default data installed. CompareBookVersions decides whether an
' existing template is old enough to be replaced.
Imports MinetraCore.MinetraExceptionLogger
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Data.GeneralTables
Imports System.Windows.Forms

Namespace eBook.BusinessLayer
    Public Class CLS_InternalBook_StructVerification
        ''' <summary>
        ''' The progress table is exposed through ProgressTable so a caller can bind to it or
        ''' replace it. Only its first row is ever updated.
        ''' </summary>
        Protected m_ProgressTable As ProgressTableDataTable
        Public Sub New()
            ' In a new instance the field is always Nothing at this point, so every instance
            ' starts with its own empty progress table.
            If ProgressTable Is Nothing Then ProgressTable = New ProgressTableDataTable
        End Sub
        Public Property ProgressTable() As ProgressTableDataTable
            Get
                Return m_ProgressTable
            End Get
            Set(ByVal value As ProgressTableDataTable)
                m_ProgressTable = value
            End Set
        End Property
        ''' <summary>
        ''' Control goes through two loops. The first collects the book instances, and the second
        ''' verifies each book and seeds its data. The form message loop is pumped between books so
        ''' a bound progress display can repaint.
        ''' </summary>
        Public Function ExecuteBookVerification() As Integer
            Dim InternalBooks() As Type = Nothing
                InternalBooks = System.Reflection.Assembly.GetExecutingAssembly.GetExportedTypes
                Dim ThereAreBooks As Boolean = InternalBooks IsNot Nothing AndAlso InternalBooks.Length > 0
                If ThereAreBooks Then
                    Dim Books As New List(Of IInternalBook)
                    For idx = 0 To InternalBooks.Length - 1
                        Dim BTemp = InternalBooks(idx)
                        Dim IsClass As Boolean = BTemp.IsClass
                        Dim IsInterfaceDefinition As Boolean = False
                        If IsClass Then
                            ' IsClass is also true for abstract classes. Only assignability to
                            ' IInternalBook is tested here.
                            IsInterfaceDefinition = GetType(IInternalBook).IsAssignableFrom(BTemp)
                        End If
                        If IsClass AndAlso IsInterfaceDefinition Then
                            ' CreateInstance by full name uses the type's public parameterless
                            ' constructor. The object is added to the list as IInternalBook.
                            Books.Add(System.Reflection.Assembly.GetExecutingAssembly.CreateInstance(BTemp.FullName))
                        End If
                    Next
                    If ProgressTable Is Nothing Then ProgressTable = New ProgressTableDataTable
                    ' Makes sure row 0 exists, because the line below reads Rows(0) without
                    ' checking.
                    If ProgressTable IsNot Nothing AndAlso Not ProgressTable.Rows.Count > 0 Then
                        ProgressTable.Rows.Add(ProgressTable.NewRow)
                    End If
                    Dim ProgressRow As ProgressTableRow = ProgressTable.Rows(0)

                    ' The / operator gives a Double, and assigning it to an Integer rounds to
                    ' even. For 7 books, 14.28 gives 14 and the bar ends at 98. For 8 books, 12.5
                    ' gives 12. With no books, 100/0 is Infinity and the conversion throws
                    ' OverflowException.
                    Dim Paso As Integer = 100 / Books.Count
                    ProgressRow.Value = 0
                    ProgressRow.Maximum = 100
                    Application.DoEvents()
                    Dim IsCreated As Boolean
                    Dim tmp As String
                    For Each ib In Books
                      Try
                        ProgressRow.Message = String.Format("Validando {0}", ib.BookName)
                        ' The structure is verified before any seeding below, so the book's tables
                        ' exist before default rows are inserted or the table is altered.
                        VerifyBookStruct(ib.BookName, ib.BookDescription, ib.GetTemplateFieldStruct, ib.Version, ib.FixedHeaderTable, IsCreated)
                        ' The name is trimmed and upper-cased and then compared with the name of a
                        ' newly built instance of each known book. Only the first match runs.
                        ' CLS_ClaveBusquedaBAL is compared through its shared getBookName instead.
                        tmp = ib.BookName.ToString.Trim.ToUpper
                        If tmp = New CLS_ScheduleActivityTypes().BookName.Trim.ToUpper Then
                            ' CObj makes this a late-bound call on the verified instance itself,
                            ' resolved at run time. A missing method raises an exception that the
                            ' Catch below handles.
                            CObj(ib).GetOrInstallDefaultScheduleActivities()
                        ElseIf tmp = New CLS_ScheduleUserBookConfigurationBAL().BookName.Trim.ToUpper Then
                            CObj(ib).GetOrInstallDefaultScheduleActivities()
                        ElseIf tmp = New CLS_PasswordsTable().BookName.Trim.ToUpper Then
                            Dim cpt As New CLS_PasswordsTable
                            cpt.UpdateFromTabPass()
                        ElseIf tmp = New CLS_ScheduleConfigBAL().BookName.Trim.ToUpper Then
                            Dim cScheduleConfig As New CLS_ScheduleConfigBAL
                            cScheduleConfig.GetOrInstallDefaultSchedule()
                        ElseIf tmp = New CLS_ContactDirectoryConfigBAL().BookName.Trim.ToUpper Then
                            Dim cContactConfig As New CLS_ContactDirectoryConfigBAL
                            cContactConfig.GetOrInstallDefaultDirectory()
                        ElseIf tmp = New CLS_ForumTopic().BookName.Trim.ToUpper Then
                            Dim cForumTopic As New CLS_ForumTopic
                            cForumTopic.InstallDefaultTopics()
                        ElseIf tmp = New CLS_TiposDeCuentaBAL().BookName.Trim.ToUpper Then
                            Dim cCLS_TiposDeCuentaBAL As New CLS_TiposDeCuentaBAL
                            cCLS_TiposDeCuentaBAL.InsertaRegistrosDefault()
                        ElseIf tmp = New CLS_MesesBAL().BookName.Trim.ToUpper Then
                            Dim cCLS_MesesBAL As New CLS_MesesBAL
                            cCLS_MesesBAL.InsertaRegistrosDefault()
                        ElseIf tmp = New CLS_AniosBAL().BookName.Trim.ToUpper Then
                            Dim cCLS_AniosBAL As New CLS_AniosBAL
                            cCLS_AniosBAL.InsertaRegistrosDefault()
                        ElseIf tmp = CLS_ClaveBusquedaBAL.getBookName.Trim.ToUpper Then
                            Dim cCLS_ClaveBusquedaBAL As New CLS_ClaveBusquedaBAL
                            cCLS_ClaveBusquedaBAL.InsertaRegistrosDefault()
                        ElseIf tmp = New CLS_TipoMovimientosBAL().BookName.Trim.ToUpper Then
                            Dim cCLS_TipoMovimientosBAL As New CLS_TipoMovimientosBAL
                            cCLS_TipoMovimientosBAL.InsertaRegistrosDefault()
                        ElseIf tmp = New CLS_AyudaTablerosCrystalBAL().BookName.Trim.ToUpper Then
                            Dim cCLS_AyudaTablerosCrystalBAL As New CLS_AyudaTablerosCrystalBAL
                            cCLS_AyudaTablerosCrystalBAL.InsertaRegistrosDefault()
                        ElseIf tmp = New CLS_iDigitalizador_DoctosBAL().BookName.ToString.Trim.ToUpper Then
                            Dim cCLS_iDigitalizador_Doctos As New CLS_iDigitalizador_DoctosBAL
                            cCLS_iDigitalizador_Doctos.AlterTable_iDigitalizador()
                        End If
                        ' Progress advances only when verification and seeding both finish without
                        ' an exception.
                        ProgressRow.Value += Paso
                        Application.DoEvents()
                      Catch ex As Exception
                        ' A book that fails is written to the console and left behind, not
                        ' counted in the progress; the remaining books are still verified.
                        Console.WriteLine(String.Format("BookInstallation: {0}", ex.Message))
                      End Try
                    Next
                End If
        End Function
        ''' <summary>
        ''' Returns 0 without doing anything when the name is blank or there are no fields. For an
        ''' existing book it may save the template again and returns 0. For a new book it creates
        ''' the template, the book record and the tables, and returns the result of
        ''' CreateNormalBookTables.
        ''' </summary>
        Public Shared Function VerifyBookStruct(ByVal BookName As String, _
                                         ByVal BookDescription As String, _
                                         ByVal Fields As CLS_Template_Field_Collection, _
                                         ByVal BookVersion As String, _
                                         ByVal FixedTableName As Boolean, ByRef BookCreated As Boolean) As Integer
            BookCreated = False
            If BookName IsNot Nothing AndAlso Not BookName.Trim = String.Empty AndAlso Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                Dim CBook As New CLS_Book
                ' A positive id means a book with this name already exists. Zero or a negative
                ' value leads to the creation branch.
                Dim TmpNewID As Integer = CBook.GetId(BookName)
                If TmpNewID > 0 Then
                    BookCreated = False
                    Dim BookInfo As CLS_BookInfo = CBook.GetBook(TmpNewID)
                    ' An existing book with no template id is left as it is.
                    If BookInfo.TemplateId > 0 Then
                        Dim cTemplate As New CLS_Template(BookInfo.TemplateId)
                        cTemplate.TemplateType = CLS_TemplateInfo.eType.InternalBook
                        ' The new fields replace the template's fields only in memory. They are
                        ' persisted only if the version check below leads to Save.
                        cTemplate.Fields = Fields
                        ' Saves when no version is given, or when BookVersion is newer than the
                        ' stored version. Dot-separated parts are compared as numbers when both
                        ' are numeric, so "1.10" is newer than "1.9".
                        If String.IsNullOrEmpty(BookVersion) OrElse Not CompareBookVersions(BookVersion, cTemplate.Version) <= 0 Then
                            cTemplate.Version = BookVersion
                            cTemplate.Save()
                        End If
                    End If
                Else
                    BookCreated = True
                    Dim cTemplate As New CLS_Template
                    With cTemplate
                        .Description = BookName
                        .LastPassword = gUsuario.Login
                        .Fields = Fields
                        .Version = BookVersion
                        .TemplateType = CLS_TemplateInfo.eType.InternalBook
                        TmpNewID = .Save
                        ' Stops before any book record is written when the template could not be
                        ' saved, so no book points at a missing template.
                        If TmpNewID <= 0 Then Throw New Exception(String.Format("No se pudo crear la plantilla {0}", .Description.Trim))
                    End With
                    Dim BookInfo As New CLS_BookInfo
                    With BookInfo
                        .ActualFolio = 1
                        .Description = BookDescription
                        .InitialFolio = 1
                        .IsInternalBook = True
                        .LastUser = gUsuario.Login
                        .Name = BookName
                        .TemplateId = TmpNewID
                        ' For a book named "X", the header table is named "X" and the detail table
                        ' "X_Detalle". Without FixedTableName, both names are left unset here.
                        If FixedTableName Then
                            .HeaderTableName = BookName
                            .DetailTableName = String.Concat(BookName, "_Detalle")
                        End If
                    End With
                    CBook.Save(BookInfo)
                    ' ModuleName is assigned after CBook.Save, so that call does not see it. It
                    ' reaches CreateNormalBookTables through BookInfo.
                    BookInfo.ModuleName = "SGI: Libros Internos"
                    Return CBook.CreateNormalBookTables(BookInfo)
                End If
            End If
        End Function

        ''' <summary>
        ''' Returns a negative, zero or positive value, like CompareTo. Missing parts count as "0",
        ''' so "1.2" equals "1.2.0". Parts that both parse as Integer are compared numerically, so
        ''' "1.10" is greater than "1.9". Otherwise the parts are compared as text without regard to
        ''' case, so "1.a" is less than "1.B". A number too large for Integer falls back to the text
        ''' comparison.
        ''' </summary>
        Friend Shared Function CompareBookVersions(ByVal a As String, ByVal b As String) As Integer
            Dim pa() As String = If(a, String.Empty).Split("."c)
            Dim pb() As String = If(b, String.Empty).Split("."c)
            For i As Integer = 0 To Math.Max(pa.Length, pb.Length) - 1
                Dim sa As String = If(i < pa.Length, pa(i).Trim, "0")
                Dim sb As String = If(i < pb.Length, pb(i).Trim, "0")
                Dim na As Integer
                Dim nb As Integer
                Dim c As Integer
                If Integer.TryParse(sa, na) AndAlso Integer.TryParse(sb, nb) Then
                    c = na.CompareTo(nb)
                Else
                    c = String.Compare(sa, sb, True)
                End If
                ' The first part that differs decides the result. Later parts are not looked at.
                If c <> 0 Then Return c
            Next
            Return 0
        End Function

    End Class
End Namespace

' Defines and seeds a reference book named "Colonias" with three text fields: a municipality id, a
' code and a name. GetBookStructure combines the field template from GetTemplateFieldCollection
' with book metadata. FillHelpBook loads rows once by running a resource SQL script inside a
' transaction. GetorCreateHelp finds or creates a lookup-help record that points at the book's
' header table. FillHelpBook and GetorCreateHelp both resolve the book from m_BookName, so the
' book must already exist before they can do any work.
Option Explicit On
Option Strict On

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL


Namespace eBook.BusinessLayer.DefaultBooks.BookDeAyudas
    Public Class cceColonias
        ''' <summary>
        ''' Version string that GetBookStructure copies into the template's Version.
        ''' </summary>
        Private Property Version As String = "1.00.00"
        ''' <summary>
        ''' Book name used by every method: it names the book and template, opens the dataset,
        ''' resolves the header table and finds the book in GetorCreateHelp, so changing it points
        ''' the whole class at a different book.
        ''' </summary>
        Public m_BookName As String = "Colonias"

        ''' <summary>
        ''' Builds a new collection on every call. The FieldName values are the same strings that
        ''' GetorCreateHelp stores in Field1 to Field3, so a rename has to be made in both places.
        ''' </summary>
        Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Try
                Dim oFieldCollection As New CLS_Template_Field_Collection
                Dim oTemplateField As CLS_Template_Fields


                oTemplateField = New CLS_Template_Fields
                oTemplateField = New CLS_Template_Fields
                ''Propiedades del southor (Id Municipio)

                oTemplateField.Coord_X = 5
                ' Fields sit in one column at X = 5 and step down 20 units each, at Y = 25, 45 and
                ' 65.
                oTemplateField.Coord_Y = 25
                oTemplateField.Description = "Id Municipio"
                oTemplateField.Documentation = "Id Municipio"
                oTemplateField.FieldName = "Id Municipio"
                oTemplateField.FieldType = "String"
                oTemplateField.Hide = False
                ' The municipality id allows five characters, the code six and the name 300.
                oTemplateField.Length = 5
                ' Both key fields are mandatory; only the name field further down may be left
                ' empty.
                oTemplateField.isMandatory = True
                oTemplateField.Letter = String.Empty
                oTemplateField.Read_Only = False
                oTemplateField.SectionType = "E"c
                oTemplateField.TabIndex = 1
                oTemplateField.Width = 112

                oFieldCollection.Add(oTemplateField)

                oTemplateField = New CLS_Template_Fields
                ''Propiedades del field pres (Código Colonia)
                oTemplateField.Coord_X = 5
                oTemplateField.Coord_Y = 45
                oTemplateField.Description = "Código Colonia"
                oTemplateField.Documentation = "Código Colonia"
                oTemplateField.FieldName = "Código Colonia"
                oTemplateField.FieldType = "String"
                oTemplateField.Hide = False
                oTemplateField.Length = 6
                oTemplateField.isMandatory = True
                oTemplateField.Letter = String.Empty
                oTemplateField.Read_Only = False
                oTemplateField.SectionType = "E"c
                oTemplateField.TabIndex = 1
                oTemplateField.Width = 112
                oFieldCollection.Add(oTemplateField)


                oTemplateField = New CLS_Template_Fields
                ''Propiedades del field tot (Título de la Colonia)
                oTemplateField.Coord_X = 5
                oTemplateField.Coord_Y = 65
                oTemplateField.Description = "Denominación"
                oTemplateField.Documentation = "Denominación"
                oTemplateField.FieldName = "Denominación"
                oTemplateField.FieldType = "String"
                oTemplateField.Hide = False
                oTemplateField.Length = 300
                oTemplateField.isMandatory = False
                oTemplateField.Letter = String.Empty
                oTemplateField.Read_Only = False
                oTemplateField.SectionType = "E"c
                oTemplateField.TabIndex = 2
                oTemplateField.Width = 112
                oFieldCollection.Add(oTemplateField)

                Return oFieldCollection
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Assembles the book definition passed to CLS_BookStructure; the book info and the
        ''' template both take m_BookName, and the fields come from GetTemplateFieldCollection. Any
        ''' failure, including one raised while building the fields, is rethrown with a prefixed
        ''' message and the original as inner exception, so no partial structure is returned.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim oBookInfo As New CLS_BookInfo
            Dim oTemplate As New CLS_Template
            Dim oBookStructure As CLS_BookStructure = Nothing

            Try
                With oBookInfo
                    .Description = m_BookName
                    .IsForModule = True
                    .Name = m_BookName
                End With

                With oTemplate
                    .Description = m_BookName
                    .Fields = GetTemplateFieldCollection()
                    .Version = Version
                End With

                oBookStructure = New CLS_BookStructure(AssemblyName, oBookInfo, m_BookName, oTemplate)
            Catch ex As Exception
                Dim strMessage As String = String.Format("Error al cargBookStructure del libro." & vbCrLf & "{0}", ex.Message)
                Throw New Exception(strMessage, ex)
            End Try

            Return oBookStructure
        End Function

        ''' <summary>
        ''' Seeds the book only when its header table exists and has no rows, which stops repeated
        ''' calls from inserting the same data twice. It returns True after the commit; when rows
        ''' already exist the If is skipped, the function ends without a Return, and it yields the
        ''' Boolean default False.
        ''' </summary>
        Public Function FillHelpBook() As Boolean
            Dim m_Dataset As New CLS_BookDataset(Me.m_BookName)
            If (Not m_Dataset Is Nothing AndAlso Not m_Dataset.HeaderTable Is Nothing AndAlso m_Dataset.HeaderTable.Rows.Count = 0) Then
                Dim oMaestra As CLS_MAESTRA = New CLS_MAESTRA
                ' The header table name and its book id are looked up from the book name, so the
                ' book must already be created; both values fill the script's placeholders.
                Dim sTableName As String = oMaestra.GetHeaderTableName(Me.m_BookName)
                Dim lBookid As Integer = oMaestra.GetBookIdbyTableName(sTableName)
                ' Resource script whose statements are separated by '|', with @@tablename and
                ' @@IdLibro as placeholders.
                Dim sSQL As String = My.Resources.Scriptscolonias

                sSQL = sSQL.Replace("@@tablename", sTableName)
                ' Example: with table name T and book id 12, every "@@tablename" becomes T and
                ' every "@@IdLibro" becomes 12 before the text is split.
                sSQL = sSQL.Replace("@@IdLibro", CStr(lBookid))
                ' One array element per statement; a trailing '|' would add an empty final element
                ' that is still passed to ExecuteNonQuery.
                Dim arrs() As String = sSQL.Split(CChar("|"))
                Dim regafectados As Integer = 0

                ' All statements run through one command object opened on the system connection
                ' string.
                Dim oCmdTrans As New CLS_SqlCommandWithTransaction(CONFIG.SystemConnectionString)
                For Each strComando As String In arrs
                    regafectados += 1
                    oCmdTrans.ExecuteNonQuery(strComando)
                Next
                ' Reached only if every statement succeeded; an exception inside the loop leaves
                ' the method before CommitTransaction is called.
                oCmdTrans.CommitTransaction()
                Return True


            End If
        End Function
        ''' <summary>
        ''' Returns the id of this book's lookup-help record, creating the record on first use. It
        ''' returns 0 when the book is not found or its Id is not positive, because idHelpBook keeps
        ''' its Integer default.
        ''' </summary>
        Public Function GetorCreateHelp() As Integer
            Try
                Dim oCLS_Book As New CLS_Book
                Dim oBookInfo As CLS_BookInfo = oCLS_Book.GetBook(Me.m_BookName)
                Dim idHelpBook As Integer
                Dim existhelp As Boolean = If(oBookInfo Is Nothing, False, oBookInfo.Id > 0)
                If existhelp Then

                    Dim oCLS_HELP As New CLS_HELP
                    Dim objtabestinfo As New CLS_TabEstInfo
                    ' The description is the search key for FindBy and stays on the same object
                    ' when it is saved below, so later calls find the saved record instead of
                    ' creating another.
                    objtabestinfo.Description = "AyuColonias"
                    Dim FindHelp As List(Of CLS_TabEstInfo) = oCLS_HELP.FindBy(objtabestinfo)
                    Dim exisAyudaColonias As Boolean = (FindHelp IsNot Nothing AndAlso FindHelp.Count > 0)
                    If exisAyudaColonias Then
                        ' When several records match, the first one's Id is used.
                        idHelpBook = CInt(FindHelp(0).Id)
                    Else
                        objtabestinfo.Field1 = "Id Municipio"
                        objtabestinfo.Field2 = "Código Colonia"
                        objtabestinfo.Field3 = "Denominación"
                        ' For example, book Id 7 gives the code "INTERNO7".
                        objtabestinfo.Code = "INTERNO" & oBookInfo.Id.ToString()
                        objtabestinfo.Header1 = "Clave Municipio"
                        objtabestinfo.Header2 = "Clave Colonia"
                        objtabestinfo.Header3 = "Denominación"
                        ' The help record reads from the header table reported by the book info.
                        objtabestinfo.TableName = oBookInfo.HeaderTableName
                        ' The value returned by Save becomes the id handed back to the caller.
                        idHelpBook = oCLS_HELP.Save(objtabestinfo)
                    End If
                End If

                Return idHelpBook
            Catch ex As Exception
                ' Exceptions from the book lookup, FindBy or Save propagate to the caller.
                Throw ex
            End Try
        End Function
    End Class

End Namespace

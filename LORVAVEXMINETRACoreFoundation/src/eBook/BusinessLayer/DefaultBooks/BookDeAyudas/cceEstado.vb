' Defines and seeds a reference book named "Ent. Federativas" whose rows hold two key codes and a
' name. GetBookStructure combines the field template with book metadata. FillHelpBook parses a
' resource string into rows of the empty header table and passes them to the dataset's Update.
' GetorCreateHelp finds or creates a lookup-help record for the book's header table. The same
' three field names appear as template FieldName values, as column names while filling, and as
' Field1 to Field3 of the help record, so they must change together.
Option Explicit On
Option Strict On

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

Namespace eBook.BusinessLayer.DefaultBooks.BookDeAyudas
    Public Class cceEstado
        ''' <summary>
        ''' Version string that GetBookStructure copies into the template's Version.
        ''' </summary>
        Private Property Version As String = "1.00.00"
        ''' <summary>
        ''' Book name used by every method to build the structure, open the dataset and find the
        ''' book.
        ''' </summary>
        Public m_BookName As String = "Ent. Federativas"

        ''' <summary>
        ''' Returns a new collection on every call, with three String fields at X = 5 and Y = 25, 45
        ''' and 65 and tab indexes 1 to 3.
        ''' </summary>
        Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Try
                Dim oFieldCollection As New CLS_Template_Field_Collection
                Dim oTemplateField As CLS_Template_Fields


                oTemplateField = New CLS_Template_Fields
                oTemplateField = New CLS_Template_Fields
                ''Propiedades del Estado (CLAVE de ENTIDAD FEDERATIVA)

                oTemplateField.Coord_X = 5
                oTemplateField.Coord_Y = 25
                oTemplateField.Description = "CLAVE de ENTIDAD FEDERATIVA"
                oTemplateField.Documentation = "CLAVE de ENTIDAD FEDERATIVA"
                oTemplateField.FieldName = "CLAVE de ENTIDAD FEDERATIVA"
                oTemplateField.FieldType = "String"
                oTemplateField.Hide = False
                ' Both key codes allow three characters; the name field allows 300 and is the only
                ' optional field.
                oTemplateField.Length = 3
                oTemplateField.isMandatory = True
                oTemplateField.Letter = String.Empty
                oTemplateField.Read_Only = False
                oTemplateField.SectionType = "E"c
                oTemplateField.TabIndex = 1
                oTemplateField.Width = 112

                oFieldCollection.Add(oTemplateField)

                oTemplateField = New CLS_Template_Fields
                ''Propiedades del field pres (CLAVE DE LA ENTIDAD)
                oTemplateField.Coord_X = 5
                oTemplateField.Coord_Y = 45
                oTemplateField.Description = "CLAVE DE LA ENTIDAD"
                oTemplateField.Documentation = "CLAVE DE LA ENTIDAD"
                oTemplateField.FieldName = "CLAVE DE LA ENTIDAD"
                oTemplateField.FieldType = "String"
                oTemplateField.Hide = False
                oTemplateField.Length = 3
                oTemplateField.isMandatory = True
                oTemplateField.Letter = String.Empty
                oTemplateField.Read_Only = False
                oTemplateField.SectionType = "E"c
                oTemplateField.TabIndex = 2
                oTemplateField.Width = 112
                oFieldCollection.Add(oTemplateField)


                oTemplateField = New CLS_Template_Fields
                ''Propiedades del field tot (NOMBRE DE LA ENTIDAD FEDERATIVA)
                oTemplateField.Coord_X = 5
                oTemplateField.Coord_Y = 65
                oTemplateField.Description = "Denominación"
                oTemplateField.Documentation = "Nombre entidad federativa"
                oTemplateField.FieldName = "Denominación"
                oTemplateField.FieldType = "String"
                oTemplateField.Hide = False
                oTemplateField.Length = 300
                oTemplateField.isMandatory = False
                oTemplateField.Letter = String.Empty
                oTemplateField.Read_Only = False
                oTemplateField.SectionType = "E"c
                oTemplateField.TabIndex = 3
                oTemplateField.Width = 112
                oFieldCollection.Add(oTemplateField)

                Return oFieldCollection
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Builds book info and a template from m_BookName and the field collection, then wraps
        ''' them in CLS_BookStructure. Any failure is rethrown with a prefixed message and the
        ''' original exception as the inner exception.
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

        Public Function FillHelpBook() As Boolean
            Dim m_Dataset As New CLS_BookDataset(Me.m_BookName)
            ' Fills the book only when the header table exists and is still empty, so a second
            ' call adds nothing and returns False.
            If (Not m_Dataset Is Nothing AndAlso Not m_Dataset.HeaderTable Is Nothing AndAlso m_Dataset.HeaderTable.Rows.Count = 0) Then
                ' Rows in the resource text are separated by '|', and the fields within a row by
                ' ';'.
                Dim strcontafila As String = My.Resources.EntidadFed
                Dim arrs() As String = strcontafila.Split(CChar("|"))
                Dim regtabenc As DataRow
                Dim arrcampos() As String

                For Each strreg As String In arrs
                    regtabenc = m_Dataset.HeaderTable.NewRow
                    ' Example: the record "a;b;c" gives arrcampos(0) = "a", (1) = "b" and (2) =
                    ' "c". A record with fewer than three parts, such as an empty one after a
                    ' trailing '|', throws IndexOutOfRangeException before Update is reached.
                    arrcampos = strreg.Split(CChar(";"))

                    ' These column names must exist in the header table, otherwise the DataRow
                    ' indexer throws ArgumentException.
                    regtabenc("CLAVE de ENTIDAD FEDERATIVA") = arrcampos(0)
                    regtabenc("CLAVE DE LA ENTIDAD") = arrcampos(1)
                    regtabenc("Denominación") = arrcampos(2)
                    m_Dataset.HeaderTable.Rows.Add(regtabenc)
                Next
                ' Update is called once, after all rows have been added, so a parse failure part
                ' way through hands nothing to it.
                m_Dataset.Update()
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' Returns the id of the lookup-help record for this book, creating it when none matches
        ''' the description. It returns 0 if the book is missing or its Id is not positive.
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
                    ' This description is the FindBy key and is saved with the new record, which
                    ' lets the next call find it rather than create a duplicate.
                    objtabestinfo.Description = "AyuEntidades federativas"
                    Dim FindHelp As List(Of CLS_TabEstInfo) = oCLS_HELP.FindBy(objtabestinfo)
                    Dim exisAyudaEntidades As Boolean = (FindHelp IsNot Nothing AndAlso FindHelp.Count > 0)
                    If exisAyudaEntidades Then
                        ' With several matches, the first one's Id is returned.
                        idHelpBook = CInt(FindHelp(0).Id)
                    Else
                        objtabestinfo.Field1 = "CLAVE de ENTIDAD FEDERATIVA"
                        objtabestinfo.Field2 = "CLAVE DE LA ENTIDAD"
                        objtabestinfo.Field3 = "Denominación"
                        ' For example, book Id 7 yields "INTERNO7".
                        objtabestinfo.Code = "INTERNO" & oBookInfo.Id.ToString()
                        objtabestinfo.Header1 = "CLAVE de ENTIDAD FEDERATIVA"
                        objtabestinfo.Header2 = "CLAVE DE LA ENTIDAD"
                        objtabestinfo.Header3 = "Denominación"
                        ' Header table taken from the book info, not from a separate lookup.
                        objtabestinfo.TableName = oBookInfo.HeaderTableName
                        ' Save's return value becomes the returned id.
                        idHelpBook = oCLS_HELP.Save(objtabestinfo)
                    End If
                End If

                Return idHelpBook
            Catch ex As Exception
                ' Exceptions from the lookups or the save propagate to the caller.
                Throw ex
            End Try
        End Function
    End Class

End Namespace

' Defines and seeds a reference book named "Localidades" with three text fields per row.
' GetBookStructure pairs the field template with book metadata. FillHelpBook parses the Municipio
' resource string into rows of the empty header table and calls Update once. GetorCreateHelp finds
' or creates a lookup-help record for the book's header table. The strings "Id Estado", "CLAVE de
' ENTIDAD FEDERATIVA" and "Id Municipio Inegi" serve as template field names, as column names
' while filling, and as Field1 to Field3 of the help record, so they must stay identical.
Option Explicit On
Option Strict On

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

Namespace eBook.BusinessLayer.DefaultBooks.BookDeAyudas
    Public Class cceLocalidades

        ''' <summary>
        ''' Version string that GetBookStructure copies into the template's Version.
        ''' </summary>
        Private Property Version As String = "1.00.00"
        ''' <summary>
        ''' Book name used by every method to build the structure, open the dataset and find the
        ''' book.
        ''' </summary>
        Public m_BookName As String = "Localidades"
        ''' <summary>
        ''' Returns a new collection on every call, with fields at X = 5 and Y = 25, 45 and 65 and
        ''' tab indexes 1 to 3.
        ''' </summary>
        Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Try
                Dim oFieldCollection As New CLS_Template_Field_Collection
                Dim oTemplateField As CLS_Template_Fields


                oTemplateField = New CLS_Template_Fields
                oTemplateField = New CLS_Template_Fields
                ''Propiedades del Estado (Clave de la Entidad-id)

                oTemplateField.Coord_X = 5
                oTemplateField.Coord_Y = 25
                oTemplateField.Description = "Id Estado"
                oTemplateField.Documentation = "Clave de la Entidad"
                oTemplateField.FieldName = "Id Estado"
                oTemplateField.FieldType = "String"
                oTemplateField.Hide = False
                ' The first two fields allow three characters and are mandatory; the third allows
                ' 300 and is optional.
                oTemplateField.Length = 3
                oTemplateField.isMandatory = True
                oTemplateField.Letter = String.Empty
                oTemplateField.Read_Only = False
                oTemplateField.SectionType = "E"c
                oTemplateField.TabIndex = 1
                oTemplateField.Width = 112

                oFieldCollection.Add(oTemplateField)

                oTemplateField = New CLS_Template_Fields
                ''Propiedades del Municipio
                oTemplateField.Coord_X = 5
                oTemplateField.Coord_Y = 45
                oTemplateField.Description = "CLAVE de ENTIDAD FEDERATIVA"
                oTemplateField.Documentation = "Id Municipio"
                oTemplateField.FieldName = "CLAVE de ENTIDAD FEDERATIVA"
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
                ''Propiedades del Campo de Clave INEGI
                oTemplateField.Coord_X = 5
                oTemplateField.Coord_Y = 65
                oTemplateField.Description = "Id Municipio Inegi"
                oTemplateField.Documentation = "Clave"
                oTemplateField.FieldName = "Id Municipio Inegi"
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
        ''' them in CLS_BookStructure. Errors are rethrown with a prefixed message and the original
        ''' exception as the inner exception.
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
            ' Seeds only an existing, empty header table, so a repeated call inserts nothing and
            ' returns False.
            If (Not m_Dataset Is Nothing AndAlso Not m_Dataset.HeaderTable Is Nothing AndAlso m_Dataset.HeaderTable.Rows.Count = 0) Then
                ' Rows are separated by '|' and fields by ';'; each row needs at least three
                ' fields.
                Dim strcontafila As String = My.Resources.Municipio
                Dim arrs() As String = strcontafila.Split(CChar("|"))
                Dim regtabenc As DataRow
                Dim arrcampos() As String

                For Each strreg As String In arrs
                    regtabenc = m_Dataset.HeaderTable.NewRow
                    ' Example: "x;y;z" fills Id Estado with "x", CLAVE de ENTIDAD FEDERATIVA with
                    ' "y" and Id Municipio Inegi with "z". An empty or shorter record throws
                    ' IndexOutOfRangeException, and Update is then never reached.
                    arrcampos = strreg.Split(CChar(";"))

                    ' Each column name must exist in the header table, otherwise the DataRow
                    ' indexer throws ArgumentException.
                    regtabenc("Id Estado") = arrcampos(0)
                    regtabenc("CLAVE de ENTIDAD FEDERATIVA") = arrcampos(1)
                    regtabenc("Id Municipio Inegi") = arrcampos(2)
                    m_Dataset.HeaderTable.Rows.Add(regtabenc)
                Next
                ' Called once, after every row has been added in memory.
                m_Dataset.Update()
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' Returns the id of the lookup-help record for this book, creating it when none matches
        ''' the description. It returns 0 if the book is not found or its Id is not positive.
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
                    ' This description is both the FindBy key and part of the saved record, so
                    ' once saved, later calls reuse it.
                    objtabestinfo.Description = "AyuMunicipios"
                    Dim FindHelp As List(Of CLS_TabEstInfo) = oCLS_HELP.FindBy(objtabestinfo)
                    Dim exisAyudaMunicipios As Boolean = (FindHelp IsNot Nothing AndAlso FindHelp.Count > 0)
                    If exisAyudaMunicipios Then
                        ' With several matches, the first one's Id is returned.
                        idHelpBook = CInt(FindHelp(0).Id)
                    Else
                        objtabestinfo.Field1 = "Id Estado"
                        objtabestinfo.Field2 = "CLAVE de ENTIDAD FEDERATIVA"
                        objtabestinfo.Field3 = "Id Municipio Inegi"
                        ' For example, book Id 7 yields "INTERNO7".
                        objtabestinfo.Code = "INTERNO" & oBookInfo.Id.ToString()
                        objtabestinfo.Header1 = "Clave Estado"
                        objtabestinfo.Header2 = "CLAVE de ENTIDAD FEDERATIVA"
                        objtabestinfo.Header3 = "Id Municipio Inegi"
                        ' Header table taken from the book info returned by GetBook.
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

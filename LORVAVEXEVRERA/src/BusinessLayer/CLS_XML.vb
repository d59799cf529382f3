Imports System.IO
Imports System.Text
Imports System.Xml

Imports System.Xml.Serialization
Imports LORVAVEX.EVRERA.BusinessLayer
Namespace BusinessLayer

    ''' <summary>
    ''' Shared helpers for loading, writing and (de)serializing XML. The two attribute readers are
    ''' instance methods and need an object.
    ''' </summary>
    Public Class CLS_Xml

        ''' <summary>
        ''' Regresa el documentdo XML como cadena de texto
        ''' </summary>
        ''' <param name="XMLPath">Path del documento XML a obtener</param>
        ''' <param name="ErrorMessage">Mensaje de error</param>
        ''' <remarks>No usar este metodo para archivos zip</remarks>
        Public Shared Function GetXMLString(ByVal XMLPath As String, Optional ByRef ErrorMessage As String = "") As String
            Try
                ' A path to a file that does not exist gets the same message as an empty path.
                If String.IsNullOrEmpty(XMLPath) OrElse Not File.Exists(XMLPath) Then Throw New Exception("Por favor, especifique la ruta del archivo XML que se desea procesar.")
                Dim xdoc As New XmlDocument, strw As StringWriter
                ' The result is the parsed document written back out by XmlTextWriter, not the raw
                ' text of the file.
                xdoc.Load(XMLPath) : strw = New StringWriter : xdoc.WriteTo(New XmlTextWriter(strw)) : Return strw.ToString


            Catch ex As Exception
                ' Nothing is thrown from here. The caller gets Nothing, and the reason comes back
                ' through ErrorMessage.
                ErrorMessage = ex.Message
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Regresa el documentdo XML como cadena de texto desde una cadena de bytes
        ''' </summary>
        ''' <param name="XMLBytes">Cadena de bytes</param>
        Public Shared Function GetXMLString(ByVal XMLBytes() As Byte) As String
            ' The bytes are always decoded as UTF-8, whatever the XML declaration says. A leading
            ' byte-order mark stays in the string as U+FEFF.
            Dim unicode As New UTF8Encoding
            Return unicode.GetString(XMLBytes)
        End Function

        ''' <summary>
        ''' Escribe una cadena de texto en disco
        ''' </summary>
        ''' <param name="FullFileName">Path del archivo a crear</param>
        ''' <param name="XMLString">Cadena de texto a incluir</param>
        Public Shared Function WriteXMLString(ByVal FullFileName As String, ByVal XMLString As String) As Boolean
            Try
                Dim xdoc As New XmlDocument
                ' Content is parsed before anything touches disk, so malformed XML fails without
                ' creating the file.
                xdoc.LoadXml(XMLString.Trim)
                xdoc.Save(FullFileName)
                Return True


            Catch ex As Exception
                Dim message As String = String.Format("Se produjo un error al escribir el archivo en disco. Err: {0}", ex.Message)
                ' The message is printed to the console and then raised as a new exception that
                ' carries only the text.
                Console.WriteLine(message) : Throw New Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Obtiene el atributo de la raíz del documento
        ''' </summary>
        ''' <param name="Document">Documento XML a obtener información</param>
        ''' <param name="AttributeName">Nombre del atributo de la raíz</param>
        Public Function GetDocumentAttribute(ByVal Document As XmlDocument, ByVal AttributeName As String) As XmlAttribute
            Dim xAttr As XmlAttribute = Nothing
            ' A null document or an empty name throws. A root without the attribute returns
            ' Nothing.
            If Document IsNot Nothing AndAlso Not String.IsNullOrEmpty(AttributeName) Then
                If Document.DocumentElement IsNot Nothing AndAlso Document.DocumentElement.Attributes IsNot Nothing AndAlso Document.DocumentElement.Attributes.Count > 0 Then
                    For Each attr As XmlAttribute In Document.DocumentElement.Attributes
                        ' Names are compared ignoring case, and the first match wins.
                        If String.Compare(AttributeName, attr.Name, True) = 0 Then xAttr = attr : Exit For
                    Next
                End If

            Else

                Throw New ArgumentException("Por favor, indique los argumentos necesarios para encontrar el atributo del documento xml requerido.")
            End If
            Return xAttr

        End Function

        ''' <summary>
        ''' Obtiene el valor del atributo de un nodo específico
        ''' </summary>
        ''' <param name="Document">Documento XML a obtener información</param>
        ''' <param name="NodeName">Nombre del nodo a leer</param>
        ''' <param name="AttributeName">Nombre del atributo del nodo</param>
        ''' <returns>Regresa el valor de un atributo de un nodo estático o cadena vacía si no se encuentra</returns>
        ''' <remarks>Solo funciona para nodos estáticos</remarks>
        Public Function GetAttributeFromNode(ByVal Document As XmlDocument, ByVal NodeName As String, ByVal AttributeName As String) As String
            Dim rValue As String = String.Empty
            If Document IsNot Nothing AndAlso Not String.IsNullOrEmpty(NodeName) AndAlso Not String.IsNullOrEmpty(AttributeName) Then
                ' GetElementsByTagName matches the name at any depth, and only the first element
                ' found is read.
                Dim xnCollection As XmlNodeList = Document.GetElementsByTagName(NodeName)
                If xnCollection IsNot Nothing AndAlso xnCollection.Count > 0 AndAlso xnCollection.Item(0).Attributes IsNot Nothing AndAlso xnCollection.Item(0).Attributes.Count > 0 Then
                    Dim attr As XmlAttribute

                    For Each attr In xnCollection.Item(0).Attributes
                        If String.Compare(AttributeName, attr.Name, True) = 0 Then rValue = attr.Value : Exit For
                    Next
                End If
                ' Returns an empty string when the node or attribute is absent, while
                ' GetDocumentAttribute returns Nothing in that case.
                Return rValue
            Else
                Throw New Exception("Por favor, indique los argumentos necesarios para leer el atributo de un nodo de documento XML.")
            End If
        End Function

        ''' <summary>
        ''' Limpia las cadenas para que no haya problemas con el maquetado de los archivos XML
        ''' </summary>
        ''' <param name="XMLString">String con caracteres especiales en XML</param>
        Public Shared Function XMLScape(ByVal XMLString As String) As String
            Dim result As String = String.Empty
            Dim value As String = String.Empty
            Dim cadena As String = XMLString 'Cadena original

            ' Only <, > and & are escaped; quotes and apostrophes pass through unchanged. For
            ' example "a<b & c" becomes "a&lt;b &amp; c". A Nothing argument throws here on
            ' Length.
            For i As Integer = 0 To cadena.Length - 1
                Dim charTemp As String = cadena(i)
                Select Case charTemp
                    Case "<" : value = "&lt;"
                    Case ">" : value = "&gt;"
                    Case "&" : value = "&amp;"
                    Case Else : value = charTemp
                End Select
                result += value
            Next
            Return result
        End Function

        ''' <summary>
        ''' Deserializa una cadena de metadatos dentro de un objeto
        ''' </summary>
        ''' <param name="XmlString">Cadena de metadatos</param>
        ''' <param name="Obj">Tipo de Objeto</param>
        ''' <returns>Objeto deserializado</returns>
        Public Shared Function DeserializeXmlIntoObject(ByVal XmlString As String, ByVal Obj As Type) As Object
            Try
                ' An empty or whitespace string, or a null type, returns Nothing instead of
                ' throwing.
                If Not String.IsNullOrWhiteSpace(XmlString) AndAlso Obj IsNot Nothing Then
                    Using mStr As New MemoryStream(System.Text.Encoding.UTF8.GetBytes(XmlString))
                        Dim xmSerializer As New XmlSerializer(Obj)
                        Return xmSerializer.Deserialize(mStr)
                    End Using
                Else : Return Nothing
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("No se pudo deserializar el objeto. Error: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Serializa un objeto a una cadena de metadatos dentro de un objeto
        ''' </summary>
        ''' <param name="Obj">Objeto con datos a serializar</param>
        ''' <returns>Cadena de metadatos del objeto</returns>
        Public Shared Function SerializeObjectIntoXml(ByVal Obj As Object) As String
            Try
                If Obj IsNot Nothing Then
                    Using mStr As New MemoryStream()
                        Using sWriter As New StreamWriter(mStr, System.Text.Encoding.UTF8)
                            Dim xmSerializer As New XmlSerializer(Obj.GetType)
                            ' Serialize flushes the writer, which is why mStr already holds the
                            ' bytes read on the next line. The UTF-8 preamble is written too, so
                            ' the string may begin with a byte-order mark.
                            xmSerializer.Serialize(sWriter, Obj)
                            Return System.Text.Encoding.UTF8.GetString(mStr.ToArray)
                        End Using
                    End Using
                Else : Return Nothing
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("No se pudo serializar el objeto a XML. Error: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Obtiene el objeto de un tipo documento de Word
        ''' </summary>
        Public Shared Sub DeserializeWordDocumentIntoXml(ByVal XmlString As String, ByVal Obj As Object)

        End Sub

    End Class

End Namespace

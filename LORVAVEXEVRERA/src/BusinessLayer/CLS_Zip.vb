Imports System.IO
Imports System.Text
Imports Ionic.Zip

Namespace BusinessLayer

    ''' <summary>
    ''' DotNetZip wrappers. Each Compress overload builds an archive with exactly one entry and
    ''' returns True; any failure comes out as an exception, never as False.
    ''' </summary>
    Public Class CLS_Zip


        ''' <summary>
        ''' Comprime un archivo en formato zip
        ''' </summary>
        ''' <param name="SourceFileName">Nombre del archivo a comprimir</param>
        ''' <param name="TargetZipFile">Nombre a dar al archivo zip</param>
        ''' <returns>True | False dependiendo de si el archivo fue creado o no</returns>
        ''' <remarks>Siempre y cuando el directorio de destino exista.</remarks>
        Public Shared Function CompressFile(ByVal SourceFileName As String, ByVal TargetZipFile As String) As Boolean
            Using zipper As New ZipFile
                With zipper
                    ' The entry is named with SourceFileName exactly as passed, directory part
                    ' included.
                    .AddEntry(SourceFileName, CLS_FileAccess.GetFileAsByteArray(SourceFileName))
                    .Save(TargetZipFile)
                End With
            End Using
            Return True
        End Function

        ''' <summary>
        ''' Comprime un archivo en formato zip
        ''' </summary>
        ''' <param name="SourceFileName">Nombre del archivo a comprimir</param>
        ''' <param name="Content">Cadena de bytes a comprimir</param>
        ''' <param name="TargetZipFile">Nombre a dar al archivo zip</param>
        ''' <returns>True | False dependiendo de si el archivo fue creado o no</returns>
        ''' <remarks>Siempre y cuando el directorio de destino exista.</remarks>
        Public Shared Function CompressFile(ByVal SourceFileName As String, ByVal Content As String, ByVal TargetZipFile As String) As Boolean
            Using zipper As New ZipFile
                With zipper
                    ' Content is stored as UTF-8 text under the entry name SourceFileName. No
                    ' source file is read from disk.
                    .AddEntry(SourceFileName, Content, Encoding.UTF8)
                    .Save(TargetZipFile)
                End With
            End Using
            Return True
        End Function

        ''' <summary>
        ''' Comprime un archivo en formato zip
        ''' </summary>
        ''' <param name="SourceFileName">Nombre del archivo a comprimir</param>
        ''' <param name="ContentPath">Nombre del documento a comprimir</param>
        ''' <param name="TargetZipFile">Nombre a dar al archivo zip</param>
        ''' <returns>True | False dependiendo de si el archivo fue creado o no</returns>
        ''' <remarks>Siempre y cuando el directorio de destino exista.</remarks>
        Public Shared Function CompressFileByPath(ByVal SourceFileName As String, ByVal ContentPath As String, ByVal TargetZipFile As String) As Boolean
            Using zipper As New ZipFile
                With zipper
                    ' ReadAllText detects the file's encoding, and the text is stored re-encoded
                    ' as UTF-8. SourceFileName only names the entry.
                    .AddEntry(SourceFileName, File.ReadAllText(ContentPath), Encoding.UTF8)
                    .Save(TargetZipFile)
                End With
            End Using
            Return True
        End Function


        ''' <summary>
        ''' Descomprime un archivo comprimido de formato zip
        ''' </summary>
        ''' <param name="SourceZipFile">Direccion del archivo zip a descomprimir</param>
        ''' <param name="TargetXMLFile">Direccion a donde va a ser descomprimido el archivo</param>
        ''' <returns>Devuelve la ubicacion del archivo descomprimido</returns>
        Public Shared Function DecompressFile(ByVal SourceZipFile As String, ByVal TargetXMLFile As String) As String
            Using zipper As ZipFile = ZipFile.Read(SourceZipFile)

                ' Only the first entry is extracted. An empty archive extracts nothing but still
                ' returns TargetXMLFile.
                For Each Entrada As ZipEntry In zipper
                    ' The entry's content is written to TargetXMLFile itself, replacing any
                    ' existing file.
                    Using Destino As New FileStream(TargetXMLFile, FileMode.Create, FileAccess.Write)
                        Entrada.Extract(Destino)
                    End Using
                    Exit For
                Next

            End Using
            Return TargetXMLFile
        End Function

    End Class

End Namespace

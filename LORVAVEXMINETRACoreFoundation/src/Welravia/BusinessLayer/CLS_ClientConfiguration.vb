' Keeps the client's single configuration record and its two images, background and logo, in step
' between the database and the file system, with all storage done by the CLS_CONFIG99 object held
' in dal. Reads go straight through, and Save chooses insert or update by Id. The Clear methods
' reset an image to the default name with empty bytes. The Install methods replace an image only
' while its published name still contains that default, so a custom image has to be cleared before
' another can be installed. The GetPublished methods work out the name to show and write the
' stored bytes back to disk when the file is missing.
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.DataLayer
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects

Namespace Welravia.BusinessLayer

    ''' <summary>
    ''' Reads and writes the single client configuration record, including the background and logo
    ''' images. The name "minetra_logo.jpg" marks the default, meaning no custom image is set.
    ''' </summary>
    Public Class CLS_ClientConfiguration


        ''' <summary>
        ''' All storage in this class goes through this one data object. The ConnectionString
        ''' property reads and writes the object's connection directly, so a change affects every
        ''' later call.
        ''' </summary>
        Private WithEvents dal As New DataLayer.CLS_CONFIG99

        Public Property ConnectionString() As String
            Get
                Return dal.ConnectionString
            End Get
            Set(ByVal value As String)
                dal.ConnectionString = value
            End Set
        End Property

        Public Function GetConfig() As CLS_WelraviaConfigurationInfo

            Return dal.GetConfig()
        End Function
        Public Function GetConfig(ByVal UserName As String) As CLS_WelraviaConfigurationInfo

            Return dal.GetConfig(UserName)
        End Function
        ''' <summary>
        ''' An Id of 0 marks a record not yet stored and is inserted; any other Id is updated, and
        ''' the data layer's result is returned. The Install methods only call this with a loaded
        ''' record whose Id is above 0, so they always reach Update.
        ''' </summary>
        Public Function Save(ByVal ConfigInfo As CLS_WelraviaConfigurationInfo) As Integer
            If ConfigInfo.Id = 0 Then

                Return dal.Insert(ConfigInfo)
            Else
                Return dal.Update(ConfigInfo)
            End If
        End Function

        ''' <summary>
        ''' Loads the record with an empty user name. Only when one exists with Id above 0 does it
        ''' empty the image bytes and set the default name, which lets a later
        ''' InstallBackgroundImage accept a new image. No Return is reached, so the caller always
        ''' gets 0, and a missing record is passed over without error.
        ''' </summary>
        Public Function ClearImage() As Integer
            Try
                Dim clsinfo As CLS_WelraviaConfigurationInfo = dal.GetConfig(String.Empty)
                Dim HasConfig As Boolean = Not clsinfo Is Nothing AndAlso clsinfo.Id > 0
                If HasConfig Then
                    Dim imagebytes As Byte() = New Byte() {}
                    clsinfo.Image = imagebytes
                    clsinfo.ImageName = "minetra_logo.jpg"
                    dal.Update(clsinfo)
                End If


            Catch ex As Exception
                Console.WriteLine($"OCURRIO UN ERROR AL RECUPERA LA IMAGEN PUBLICADA.{ex.Message}")
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Works out the background image to use, in this order: the default name when ImageName
        ''' equals it ignoring case; the stored path if that file exists; a file with the same name
        ''' in the current directory; or, failing those, the data layer's image bytes written to
        ''' that current-directory path. If none of these works, the default name is returned. A
        ''' Nothing record raises an exception that is logged and rethrown.
        ''' </summary>
        Public Function GetPublishedImageName(ByVal ConfigInfo As CLS_WelraviaConfigurationInfo) As String
            Dim imagename As String = "minetra_logo.jpg"
            Dim HasConfigInfo As Boolean
            Dim IsCustomImage As Boolean
            Try
                HasConfigInfo = ConfigInfo IsNot Nothing
                If HasConfigInfo Then
                    IsCustomImage = String.Compare(ConfigInfo.ImageName, "minetra_logo.jpg", True) <> 0
                    If IsCustomImage Then
                        Dim infoimagefullpath As String = ConfigInfo.ImageName
                        Dim fileExist As Boolean = IO.File.Exists(infoimagefullpath)
                        If fileExist Then
                            imagename = ConfigInfo.ImageName
                            ' Exit Try jumps past the Catch straight to the Return at the end.
                            Exit Try
                        Else
                            ' Only the part after the last backslash is kept, so a stored
                            ' "C:\Imgs\fondo.png" becomes CurrentDirectory plus "fondo.png". With
                            ' no backslash, LastIndexOf gives -1, the +1 makes it 0, and the whole
                            ' name is used.
                            Dim currentserverpath As String = System.Environment.CurrentDirectory
                            Dim currentserverimagepath As String = IO.Path.Combine(currentserverpath, infoimagefullpath.Substring(infoimagefullpath.LastIndexOf("\") + 1))
                            fileExist = IO.File.Exists(currentserverimagepath)
                            If fileExist Then
                                imagename = currentserverimagepath
                                Exit Try
                            Else
                                ' Missing or empty bytes leave imagename at the default, so the
                                ' caller cannot tell this case apart from having no custom image.
                                Dim imagebytes As Byte() = dal.GetImageData()
                                Dim ok As Boolean = Not imagebytes Is Nothing AndAlso imagebytes.Length > 0
                                If ok Then
                                    CLS_FileAccess.WriteFile(currentserverimagepath, imagebytes)
                                    imagename = currentserverimagepath
                                    Exit Try
                                End If
                            End If
                        End If
                    End If

                Else
                    Throw New Exception("No hay información básica de configuración en el sistema.")
                End If


            Catch ex As Exception
                Console.WriteLine(String.Format("OCURRIO UN ERROR AL RECUPERAR EL NOMBRE DE LA IMAGEN PUBLICADA.{0}", ex.Message))
                Throw ex
            End Try

            Return imagename

        End Function
        ''' <summary>
        ''' Replaces the background only while the published name still contains the default name.
        ''' Otherwise it returns False and changes nothing, so ClearImage must run first to swap one
        ''' custom image for another. A file that does not exist also returns False, while a missing
        ''' record raises an exception.
        ''' </summary>
        Public Function InstallBackgroundImage(ByVal ImageFullPath As String) As Boolean
            Try
                Dim fileExist As Boolean = IO.File.Exists(ImageFullPath)
                If fileExist Then
                    Dim clsinfo As CLS_WelraviaConfigurationInfo = dal.GetConfig(String.Empty)
                    Dim HasConfig As Boolean = Not clsinfo Is Nothing AndAlso clsinfo.Id > 0
                    If HasConfig Then
                        ' This call may write the stored image into the current directory before
                        ' the decision below is made.
                        Dim imagename As String = GetPublishedImageName(clsinfo)
                        ' InStr tests for containment, not equality, so a path whose file name is
                        ' the default name also passes.
                        Dim needdeleteimagename As Boolean = InStr(imagename, "minetra_logo.jpg") > 0
                        If needdeleteimagename Then
                            ' The changes are made through rapidinfo but Save receives clsinfo, so
                            ' they are stored only while both refer to the same object. Because Id
                            ' is above 0, Save updates rather than inserts.
                            Dim rapidinfo As CLS_WelraviaConfigurationInfo = clsinfo
                            rapidinfo.Image = CLS_FileAccess.GetFileAsByteArray(ImageFullPath)
                            rapidinfo.ImageName = ImageFullPath
                            Save(clsinfo)
                            Return True
                        End If
                    Else
                        Throw New Exception("Archivo no existe en la ruta especificada")
                    End If
                End If


            Catch ex As Exception
                ' The new exception carries only the message text: the Spanish prefix followed by
                ' the original message.
                Dim msg As String = String.Format("OCURRIO UN ERROR AL ACTUALIZAR LA IMAGEN DE LA BANDEJA PRINCIPAL.{0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try


        End Function

        ''' <summary>
        ''' Follows the same rules as the path overload, but the bytes and stored name come from the
        ''' caller with no file check. ImagePath may therefore name a file absent here;
        ''' GetPublishedImageName later looks for its file name in the current directory and
        ''' recreates it from the stored bytes.
        ''' </summary>
        Public Function InstallBackgroundImage(ByVal ImageBytes As Byte(), ByVal ImagePath As String) As Boolean
            Try
                Dim clsinfo As CLS_WelraviaConfigurationInfo = dal.GetConfig(String.Empty)
                Dim HasConfig As Boolean = Not clsinfo Is Nothing AndAlso clsinfo.Id > 0
                If HasConfig Then
                    Dim imagename As String = GetPublishedImageName(clsinfo)
                    Dim needdeleteimagename As Boolean = InStr(imagename, "minetra_logo.jpg") > 0
                    If needdeleteimagename Then
                        Dim rapidinfo As CLS_WelraviaConfigurationInfo = clsinfo
                        rapidinfo.Image = ImageBytes
                        rapidinfo.ImageName = ImagePath
                        Save(clsinfo)
                        Return True
                    End If
                Else
                    Throw New Exception("Archivo no existe en la ruta especificada")
                End If

            Catch ex As Exception
                Dim msg As String = String.Format("OCURRIO UN ERROR AL ACTUALIZAR LA IMAGEN DE LA BANDEJA PRINCIPAL.{0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try


        End Function
        ''' <summary>
        ''' Logo counterpart of ClearImage, with the same handling of a missing record and the same
        ''' return of 0.
        ''' </summary>
        Public Function ClearLogoImage() As Integer
            Try
                Dim clsinfo As CLS_WelraviaConfigurationInfo = dal.GetConfig(String.Empty)
                Dim HasConfig As Boolean = Not clsinfo Is Nothing AndAlso clsinfo.Id > 0
                If HasConfig Then
                    Dim imagebytes As Byte() = New Byte() {}
                    clsinfo.LogoFileData = imagebytes
                    clsinfo.LogoFileName = "minetra_logo.jpg"
                    dal.Update(clsinfo)
                End If


            Catch ex As Exception
                Console.WriteLine(String.Format("OCURRIO UN ERROR AL RECUPERA LA IMAGEN PUBLICADA.{0}", ex.Message))
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Unlike the background version, a missing logo file is recreated at its stored full path
        ''' rather than in the current directory, and that stored name is returned. There is no
        ''' current-directory lookup; empty or missing logo bytes leave the default name.
        ''' </summary>
        Public Function GetPublishedLogoImageName(ByVal ConfigInfo As CLS_WelraviaConfigurationInfo) As String

            Dim imagename As String = "minetra_logo.jpg"
            Dim HasConfigInfo As Boolean
            Dim IsCustomLogo As Boolean
            Try
                HasConfigInfo = ConfigInfo IsNot Nothing
                If HasConfigInfo Then
                    IsCustomLogo = String.Compare(ConfigInfo.LogoFileName, "minetra_logo.jpg", True) <> 0
                    If IsCustomLogo Then
                        Dim infoimagefullpath As String = ConfigInfo.LogoFileName
                        Dim fileExist As Boolean = IO.File.Exists(infoimagefullpath)
                        If fileExist Then
                            imagename = ConfigInfo.LogoFileName
                            Exit Try
                        Else
                            Dim imagelogodata As Byte() = dal.GetLogoFileData()
                            Dim ok As Boolean = Not imagelogodata Is Nothing AndAlso imagelogodata.Length > 0
                            If ok Then
                                CLS_FileAccess.WriteFile(infoimagefullpath, imagelogodata)
                                imagename = ConfigInfo.LogoFileName
                                Exit Try
                            End If
                        End If
                    End If

                Else
                    Throw New Exception("No hay información básica de configuración en el sistema.")
                End If


            Catch ex As Exception
                Console.WriteLine(String.Format("OCURRIO UN ERROR AL RECUPERAR EL NOMBRE DE LA IMAGEN PUBLICADA.{0}", ex.Message))
                Throw ex
            End Try

            Return imagename

        End Function
        Public Function GetLogoFileData() As Byte()

            Return dal.GetLogoFileData()
        End Function
        ''' <summary>
        ''' Logo counterpart of the path-based InstallBackgroundImage. It reads the file into
        ''' LogoFileData and stores the full path as LogoFileName, but only while the resolved logo
        ''' name contains the default.
        ''' </summary>
        Public Function InstallLogoImage(ByVal LogoFullPath As String) As Boolean
            Try
                Dim fileExist As Boolean = IO.File.Exists(LogoFullPath)
                If fileExist Then
                    Dim clsinfo As CLS_WelraviaConfigurationInfo = dal.GetConfig(String.Empty)
                    Dim HasConfig As Boolean = Not clsinfo Is Nothing AndAlso clsinfo.Id > 0
                    If HasConfig Then
                        Dim imagename As String = GetPublishedLogoImageName(clsinfo)
                        Dim needdeleteimagename As Boolean = InStr(imagename, "minetra_logo.jpg") > 0
                        If needdeleteimagename Then
                            Dim rapidinfo As CLS_WelraviaConfigurationInfo = clsinfo
                            rapidinfo.LogoFileData = CLS_FileAccess.GetFileAsByteArray(LogoFullPath)
                            rapidinfo.LogoFileName = LogoFullPath
                            Save(clsinfo)
                            Return True
                        End If
                    Else
                        Throw New Exception("Archivo no existe en la ruta especificada")
                    End If
                End If


            Catch ex As Exception
                Dim msg As String = String.Format("OCURRIO UN ERROR AL ACTUALIZAR LA IMAGEN DEL LOGO DE LA BANDEJA PRINCIPAL.{0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try


        End Function

        Public Function UpdateTrainingProject(ByVal LastProductionProjectId As Integer) As Boolean
            Return dal.UpdateTrainingProject(LastProductionProjectId)
        End Function
        Public Function GetOptionType() As Integer

            Return dal.GetOptionType()
        End Function
        Public Function UpdateOptionTypeId() As Integer
            Return dal.UpdateOptionTypeId()
        End Function
    End Class

End Namespace

Imports System
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Security.Cryptography
Imports System.Text
Namespace BusinessLayer
''' <summary>
''' Shared helpers that turn images into byte arrays and back, and write resized copies of images as
''' JPEG files.
''' </summary>
Public Class CLS_Image
    Public Shared Function ConvertImageToByteArray(ByVal ImageToConvert As Image, ByVal FormatOfImage As System.Drawing.Imaging.ImageFormat) As [Byte]()

        '------------------------------------------------------------------------------------
        ' Purpose:     Converts images encapsulated as image objects into bytes 
        '              stored in a byte arrray, and therefore format expected on common database 
        '              image fields. 
        ' Inputs:      ImageToConvert:  Image   
        '                      The image that will be converted to bytes in byte array.
        '              FormatOfImage: System.Drawing.Imaging.ImageFormat   
        '                      The image format by which the passed image will be converted to a byte array.
        ' Returns:     A byte array containing the image.
        '------------------------------------------------------------------------------------


        Try

            ' ToArray runs before the Finally block disposes the stream, so the returned array is
            ' already complete. The stream is released even when Save throws.
            Dim oMemoryStream As System.IO.MemoryStream = New System.IO.MemoryStream()

            Try

                ImageToConvert.Save(oMemoryStream, FormatOfImage)
                Return oMemoryStream.ToArray()

            Finally

                oMemoryStream.Dispose()

            End Try

        Catch ex As Exception

            ' Every failure, including a Nothing image, is rethrown as a plain Exception that
            ' keeps only the original message, not its type or stack trace.
            Dim sError As String = String.Format("Error converting from Image to Byte Array: image object in memory could not be converted to byte array. The error message reported was: {0}", ex.Message)
            Console.WriteLine(sError)
            Throw New Exception(sError)

        End Try

    End Function

    Public Shared Function GetImageFromByteArray(ByVal ByteArray As Byte()) As Image

        '------------------------------------------------------------------------------------
        ' Purpose:     Converts images encapsulated as byte arrays into images objects, and therefore
        '              format expected for manipulation by common components. 
        ' Inputs:      ByteArray: Byte()   
        '                      The byte array that will be converted to an image.
        ' Returns:     An image.
        '------------------------------------------------------------------------------------


        If ByteArray IsNot Nothing Then

            ' The stream is not disposed because an Image built from a stream needs that stream
            ' for as long as the Image lives. An empty or non-image array throws here.
            Return Image.FromStream(New System.IO.MemoryStream(ByteArray))

        Else

            ' Nothing in gives Nothing out, so an empty database field can be passed straight
            ' through.
            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' The other overload disposes the Bitmap opened from this path before anything is saved, which
    ''' releases its lock on the file. The target may therefore be the same path as the source.
    ''' </summary>
    Public Shared Function ShrinkImage(ByVal SourceImageFileFullPath As String, _
                                       ByVal TargetImageFileFullPath As String, _
                                       ByVal DesiredWidth As Integer, _
                                       ByVal DesiredHeight As Integer) As Boolean

        '------------------------------------------------------------------------------------
        ' Purpose:     Loads an image file into memory as a bitmap object, and through the use of
        '              methods in a special imaging utility class, passes scaling parameters and the given
        '              Image to and receives a scaled version of the Image; and lastly saves
        '              the shrunk version of the Image in memory back to file.
        ' Inputs:      SourceImageFileFullPath: String  
        '                      The full path of the image file that will serve as the source for a new, 
        '                      potentially scaled version of the Image. The path is relative to the server
        '                      on which the class is executing.
        '              TargetImageFileFullPath: String  
        '                      The full path of the target file to be used for saving the potentially 
        '                      scaled version of the image. The path is relative to the server 
        '                      on which the class is executing.
        '              DesiredWidth: Integer  
        '                      The width in pixels of the target image
        '              DesiredHeight: Integer  
        '                      The height in pixels of the target image
        ' Returns:     True if operation completes successfully; False otherwise
        '------------------------------------------------------------------------------------

        Return ShrinkImage(New Bitmap(SourceImageFileFullPath), _
                            TargetImageFileFullPath, _
                            DesiredWidth, _
                            DesiredHeight)

    End Function

    ''' <summary>
    ''' Takes ownership of SourceImage and disposes it, so the caller must not use it afterwards.
    ''' The result is always True; any failure is thrown rather than returned as False.
    ''' </summary>
    Public Shared Function ShrinkImage(ByVal SourceImage As Bitmap, _
                                       ByVal TargetImageFileFullPath As String, _
                                       ByVal DesiredWidth As Integer, _
                                       ByVal DesiredHeight As Integer) As Boolean

        '------------------------------------------------------------------------------------
        ' Purpose:     Utilizing methods in a class that manages imaging activities, passes scaling
        '              parameters and the given Image to and receives a scaled version of the Image; 
        '              and lastly saves the shrunk version of the Image in memory back to file.
        ' Inputs:      SourceImage: Bitmap  
        '                      The image that will serve as the source for a new, scaled version. 
        '              TargetImageFileFullPath: String  
        '                      The full path of the target source for opening resulting the potentially 
        '                      scaled version of the image. The path is relative to the server 
        '                      on which the class is executing.
        '              DesiredWidth: Integer  
        '                      The width in pixels of the target image
        '              DesiredHeight: Integer  
        '                      The height in pixels of the target image
        ' Returns:     True if operation completes successfully; False otherwise
        '------------------------------------------------------------------------------------

        Dim oStagingImage As Bitmap = Nothing
        Dim oGraphicsContext As Graphics = Nothing
        Dim oShrunkenImage As Bitmap = Nothing
        Dim imageGraphicsContext As Graphics = Nothing
        Dim oImageReopenedFromFileSystem As Bitmap = Nothing
        Dim oShrunkenImageDoppleganger As Bitmap = Nothing
        Dim oImageReopenedContext As Graphics = Nothing

        Try

            ' Get a bitmap.
            oStagingImage = New Bitmap(SourceImage.Width, SourceImage.Height)

            ' Drawing into a fresh bitmap gives a 32-bit ARGB copy whatever the source pixel
            ' format. Later Graphics calls then work even for indexed images, and the copy
            ' outlives the disposed source.
            oGraphicsContext = Graphics.FromImage(oStagingImage)
            oGraphicsContext.DrawImage(SourceImage, 0, 0, oStagingImage.Width, oStagingImage.Height)
            oGraphicsContext.Dispose()

            ' Dispose of the Image object in memory
            SourceImage.Dispose()

            Dim needToShrinkWidth As Boolean = False
            Dim needToShrinkHeight As Boolean = False

            ' Determine which dimension needs to be reduced
            Dim imageHeightExceedsWidth As Boolean = oStagingImage.Height > oStagingImage.Width

            ' The longer dimension sets the scale and the other follows proportionally. Tall images
            ' are scaled to DesiredHeight, even when that enlarges them: 100 x 200 with
            ' DesiredHeight 400 gives factor 2 and 200 x 400. Wide images are scaled to
            ' DesiredWidth.
            If imageHeightExceedsWidth Then

                needToShrinkWidth = False
                needToShrinkHeight = True

            Else

                needToShrinkWidth = True
                needToShrinkHeight = False

            End If

            ' An image narrower than DesiredWidth is scaled only when its height exceeds
            ' DesiredHeight.
            If oStagingImage.Width < DesiredWidth Then
                needToShrinkWidth = False
                If oStagingImage.Height > DesiredHeight Then
                    needToShrinkHeight = True
                End If
            End If

            ' Set the ImageShrinkFactor default
            Dim imageShrinkFactor As Single = 1
            If oStagingImage.Width > 0 Then
                If needToShrinkWidth Then
                    imageShrinkFactor = CType(DesiredWidth / oStagingImage.Width, Single)
                End If
            End If
            ' This runs after the width factor, so when both flags are set the height factor wins.
            ' VB's / is floating-point division, so 300 / 900 gives 0.333, not 0.
            If oStagingImage.Height > 0 Then
                If needToShrinkHeight Then
                    imageShrinkFactor = CType(DesiredHeight / oStagingImage.Height, Single)
                End If
            End If

            ' Do the actual shrinking of the image.

            ' Create a new bitmap from the source image
            oShrunkenImage = New Bitmap(CType(oStagingImage.Width * _
                                                                     imageShrinkFactor, Integer), _
                                                               CType(oStagingImage.Height * _
                                                                     imageShrinkFactor, Integer))

            ' Create a new graphics object from the previously existing Image object
            imageGraphicsContext = Graphics.FromImage(oShrunkenImage)

            ' Copy the source image into the new bitmap image containing the new
            ' image size for the modified image.
            imageGraphicsContext.DrawImage(oStagingImage, 0, 0, oShrunkenImage.Width, oShrunkenImage.Height)

            ' Set up an image quality parameter to a high value between 0 and 100
            'Use this only if the image you’re processing are .jpeg, .jpg files
            Dim imageGraphicsEncoder As EncoderParameters
            ' Quality is on a 0 to 100 scale. The L suffix passes 80 as a Long, which selects the
            ' Long constructor used for the quality setting.
            imageGraphicsEncoder = New EncoderParameters(1)

            ' Set the image quality encoding
            imageGraphicsEncoder.Param(0) = New EncoderParameter(Drawing.Imaging.Encoder.Quality, _
                                                                 80L)

            ' Save the new image with its new quality encoding into the 
            ' TargetImageFileFullPath, replacing any file that may already exist
            ' at that path.

            ' Next obtain a ImageCodecInfo object that represents 
            ' one of the standard GDI+ encoders for reading and writing images NOTE: this
            ' may be used for other image file formats as well.
            Dim jpgEncoder As ImageCodecInfo = Nothing
            Dim imageEncoder As ImageCodecInfo

            ' The first encoder with the JPEG MIME type is used, so the file is always JPEG
            ' whatever extension the target path has. If none is found, jpgEncoder stays Nothing
            ' and Save throws.
            For Each imageEncoder In ImageCodecInfo.GetImageEncoders()

                If imageEncoder.MimeType = "image/jpeg" Then

                    ' used for .jpg, .jpeg images
                    jpgEncoder = imageEncoder
                    Exit For

                End If

            Next

            ' Save the shrunken image to a file
            oShrunkenImage.Save(TargetImageFileFullPath, jpgEncoder, imageGraphicsEncoder)

            ' Create another Bitmap object for the purpose of releasing the lock on the original file
            ' opened above and modified, otherwise an error will occur when Dispose method is called on the
            ' imageContext object below.
            oImageReopenedFromFileSystem = New Bitmap(TargetImageFileFullPath)

            ' Create another Bitmap object for the purpose of releasing the lock on the original file
            ' opened above and modified, otherwise an error will occur when Dispose method is called on the
            ' imageContext object below.
            oShrunkenImageDoppleganger = New Bitmap(oImageReopenedFromFileSystem.Width, oImageReopenedFromFileSystem.Height)

            ' Create a new graphics object from the previously existing Image object
            oImageReopenedContext = Graphics.FromImage(oShrunkenImageDoppleganger)

            ' Reading the saved file back and redrawing it makes a file that cannot be decoded
            ' fail here, inside the Try.
            oImageReopenedContext.DrawImage(oImageReopenedFromFileSystem, 0, 0, oShrunkenImageDoppleganger.Width, oShrunkenImageDoppleganger.Height)

            ' Disposing the reopened Bitmap below releases the lock its constructor took on the
            ' target file.
            oImageReopenedContext.Dispose()

            ' Dispose of the second Image object in memory
            oImageReopenedFromFileSystem.Dispose()

            ' Dispose of the first Image object in memory
            imageGraphicsContext.Dispose()

            Return True

        Catch ex As Exception

            Dim sError As String = String.Format("Error shrinking from Image to Byte Array: image object in memory could not be shrunk. The error message reported was: {0}", ex.Message)
            Console.WriteLine(sError)
            Throw New Exception(sError)

        Finally

            If oImageReopenedContext IsNot Nothing Then oImageReopenedContext.Dispose()
            If imageGraphicsContext IsNot Nothing Then imageGraphicsContext.Dispose()
            If oGraphicsContext IsNot Nothing Then oGraphicsContext.Dispose()
            If oShrunkenImageDoppleganger IsNot Nothing Then oShrunkenImageDoppleganger.Dispose()
            If oImageReopenedFromFileSystem IsNot Nothing Then oImageReopenedFromFileSystem.Dispose()
            If oShrunkenImage IsNot Nothing Then oShrunkenImage.Dispose()
            If oStagingImage IsNot Nothing Then oStagingImage.Dispose()
            If SourceImage IsNot Nothing Then SourceImage.Dispose()

        End Try

    End Function

End Class
End Namespace

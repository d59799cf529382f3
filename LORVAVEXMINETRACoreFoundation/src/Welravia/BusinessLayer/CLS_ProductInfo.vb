' Saves the single product record and, after each save, reports the product version to the license
' service. Save with an entity inserts when Id is 0 and updates otherwise. The parameterless Save
' loads the stored record, stamps it with the shared ProductVersion value and routes it through
' the first Save. Failures of the license call are ignored, so they never undo or block a database
' save.
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.EVRERA.GLOBAL.CONFIG
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects

Namespace Welravia.BusinessLayer
    Public Class CLS_ProductInfo

#Region "Constantes"
        Public Const WelraviaExeFile As String = "Welravia.exe"
#End Region

#Region "Variables Privadas"

        ''' <summary>
        ''' Created with the object; ConnectionString must be set before any call that reaches the
        ''' database.
        ''' </summary>
        Private ObjDataLayer As New DataLayer.CLS_ProductInfo

#End Region

#Region "Propiedades"

        Public Property ConnectionString As String
            Get
                Return Me.ObjDataLayer.ConnectionString
            End Get
            Set(ByVal value As String)
                Me.ObjDataLayer.ConnectionString = value
            End Set
        End Property

#End Region

#Region "Métodos Públicos"

        Public Function GetEntityObject() As EntityObjects.CLS_ProductInfo
            Return Me.ObjDataLayer.GetEntityObject()
        End Function

        ''' <summary>
        ''' Returns the insert or update result; a Nothing entity or a data-layer failure is logged
        ''' to the console and rethrown with only the original message text.
        ''' </summary>
        Public Function Save(ByVal ProductInfo As EntityObjects.CLS_ProductInfo) As Integer
            Try
                Dim Response As Integer = 0
                If ProductInfo IsNot Nothing Then
                    If ProductInfo.Id = 0 Then
                        'Es una inserción
                        Response = Me.ObjDataLayer.Insert(ProductInfo)
                    Else
                        'Es una actualización
                        Response = Me.ObjDataLayer.Update(ProductInfo)
                    End If


                Else
                    Throw New Exception("No hay información de producto que ser actualizada o generada")
                End If

                ' Runs only after the database write succeeded; an empty Catch discards any
                ' license service error so Response is still returned.
                Try
                    Dim Ctrl As New CLS_LicenseServiceProxy
                    Ctrl.LicenseServiceActive()
                    Ctrl.UpdateProjectVersion(CInt(LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode), ProductInfo.WelraviaVersion)
                Catch

                End Try

                Return Response
            Catch ex As Exception
                Dim MsgError As String = String.Format("Error al guardar la información del producto ({0})", ex.Message)
                Console.WriteLine(MsgError)
                Throw New Exception(MsgError)
            End Try
        End Function

        ''' <summary>
        ''' Este método sirve para actualizar la versión del producto
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Save() As Integer
            Try
                Dim ProductVersion As String = EntityObjects.CLS_ProductInfo.ProductVersion
                Dim ProductInfoEntityObject As EntityObjects.CLS_ProductInfo = Me.ObjDataLayer.GetEntityObject()
                ' An empty version leaves the stored record untouched, but its Id is still
                ' returned.
                If Not String.IsNullOrEmpty(ProductVersion) Then
                    ProductInfoEntityObject.WelraviaVersion = ProductVersion
                    Me.Save(ProductInfoEntityObject)
                End If
                ' Any exception, including a Nothing record from the data layer, ends up in the
                ' Catch and yields -1.
                Return CInt(ProductInfoEntityObject.Id)
            Catch
                'No hay actualizar información
                Return -1
            End Try
        End Function

#End Region

    End Class
End Namespace

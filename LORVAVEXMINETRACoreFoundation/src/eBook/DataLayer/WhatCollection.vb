Namespace eBOOK.DataLayer
    ''' <summary>
    ''' Columnas de la tabla Bitacora.
    ''' </summary>
    Public Class WhatCollection
        ''' <summary>
        ''' Each column name comes from the matching CLS_Bitacora_Info constant, so it follows that
        ''' constant if it changes.
        ''' </summary>
        Public Const Id As String = eBook.EntityObjects.CLS_Bitacora_Info.Field_Id
        Public Const UserId As String = eBook.EntityObjects.CLS_Bitacora_Info.Field_UserId
        Public Const LogDate As String = eBook.EntityObjects.CLS_Bitacora_Info.Field_Date
        Public Const LogType As String = eBook.EntityObjects.CLS_Bitacora_Info.Field_Type
        Public Const Message As String = eBook.EntityObjects.CLS_Bitacora_Info.Field_Message
    End Class
End Namespace

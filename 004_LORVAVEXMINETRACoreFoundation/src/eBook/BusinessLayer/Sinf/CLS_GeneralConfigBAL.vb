Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Sinf
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.Exceptions

Namespace eBook.BusinessLayer.Sinf
	''' <summary>
	''' Reads general configuration through a single DAL. This class is not an internal book and
	''' implements no book interface.
	''' </summary>
	Public Class CLS_GeneralConfigBAL

        Private m_DAL As New CLS_GeneralConfigDAL()

#Region "Constants"
        Public Const BookName As String = "eConfigGral"
#End Region

#Region "Constructor"
        Public Sub New()
        End Sub

#End Region

#Region "Properties"

        Public Property ConnectionString() As String
            Get
                Return m_DAL.ConnectionString
            End Get
            Set(ByVal Value As String)
                m_DAL.ConnectionString = Value
            End Set
        End Property

#End Region

#Region "Methods Select's"

        Public Function GetEntityObject() As CLS_GeneralConfigInfo
            ' There is no Try here, so DAL errors reach the caller.
            Return m_DAL.GetEntityObject()
        End Function

        Public Function GetCtaBajaCoparmex() As String
            ' Any failure returns String.Empty, so callers cannot tell a failed read from an empty
            ' value.
            Try
                Return m_DAL.GetCtaBajaCoparmex()
            Catch
                Return String.Empty
            End Try
        End Function
#End Region
    End Class
End Namespace

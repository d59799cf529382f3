Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Sinf
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.Exceptions
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Namespace eBook.BusinessLayer.Sinf
	''' <summary>
	''' General configuration of the financial information system: the internal book eConfigGral
	''' (one row) with the fields its DAL reads.
	''' </summary>
	Public Class CLS_GeneralConfigBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' Each instance owns its own DAL. ConnectionString stores nothing itself and passes
        ''' straight through to this object, which the read methods also use.
        ''' </summary>
        Private m_DAL As New CLS_GeneralConfigDAL()

#Region "Constants"
        ''' <summary>
        ''' The name is the DAL's BookName constant, so the book and CLS_GeneralConfigDAL share it.
        ''' </summary>
        Public Const m_BookName As String = CLS_GeneralConfigDAL.BookName
        Public Const m_BookDescription As String = "Configuración general"
        Public Const m_FixedTableName As Boolean = True
#End Region

#Region "Constructor"
        ''' <summary>
        ''' The constructor is empty; m_DAL is created by its field initializer, which runs as part
        ''' of New.
        ''' </summary>
        Public Sub New()
        End Sub

#End Region

#Region "Properties"

        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return m_BookName
            End Get
        End Property

        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return m_BookDescription
            End Get
        End Property

        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                ' Per IInternalBook, a greater version makes the template be saved again, so raise
                ' this when GetTemplateFieldStruct changes.
                Return "1.0"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedTableName
            End Get
        End Property

        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            ' The template has exactly one field: the CtaBajaCoparmex column of
            ' CLS_GeneralConfigInfo, built as a text field by CLS_SinfCatalogBook.TextFields.
            Return CLS_SinfCatalogBook.TextFields(CLS_GeneralConfigInfo.FieldNames.CtaBajaCoparmex)
        End Function

        Public Property ConnectionString() As String
            Get
                ' Both the getter and the setter work on m_DAL, so a value set here is the one the
                ' DAL holds for later reads.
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
            ' Any failure is passed on to the caller, so a failed read is not taken for an empty
            ' value.
            Try
                Return m_DAL.GetCtaBajaCoparmex()
            Catch
                ' Throw without an operand rethrows the same exception with its stack trace
                ' unchanged.
                Throw
            End Try
        End Function
#End Region
    End Class
End Namespace

' Describes one email attachment as a data object. Id and TemplateId identify the record and its
' template, and ContentId and FileName describe the attached content. The ComponentModel
' attributes steer how a PropertyGrid or designer shows each property. FieldName keeps the column
' name strings and eAttachmentType lists the kinds of attachment.
Imports System.ComponentModel

Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_EmailAttachmentInfo

        ''' <summary>
        ''' Browsable(False) hides this property in a PropertyGrid and ReadOnly(True) blocks editing
        ''' there, but code can still set it.
        ''' </summary>
        <Category("Datos")>
        <Browsable(False)>
        <Bindable(False)>
        <[ReadOnly](True)>
        <DesignOnly(False)>
        <Description("Indicates the control's id assigned in database.")>
        Public Property Id() As Integer

        <Category("Datos")>
        <DesignOnly(False)>
        <Browsable(False)>
        <Bindable(False)>
        <[ReadOnly](True)>
        <Description("Indicates the number id of the template assigned.")>
        Public Property TemplateId() As Integer

        ''' <summary>
        ''' Browsable(True) with ReadOnly(False) lets a PropertyGrid show and edit this value,
        ''' unlike Id and TemplateId.
        ''' </summary>
        <Category("Datos")>
        <DesignOnly(False)>
        <[ReadOnly](False)>
        <Browsable(True)>
        <Bindable(False)>
        <Description("Indica el nombre de la pestaña de encabezado.")>
        Public Property ContentId() As Integer

        <Category("Datos")>
        <DesignOnly(False)>
        <[ReadOnly](False)>
        <Browsable(True)>
        <Bindable(False)>
        <Description("Indica la descripción larga de la página de encabezado.")>
        Public Property FileName() As String = String.Empty

        ''' <summary>
        ''' No explicit values are given, so None is 0, the default of an unassigned enum variable,
        ''' and Report is 1.
        ''' </summary>
        Public Enum eAttachmentType
            None
            Report
        End Enum

        Public Class FieldName

            ''' <summary>
            ''' unique id field
            ''' </summary>
            Public Const Id As String = "num_doc"

            ''' <summary>
            ''' identifica la plantilla del archivo
            ''' </summary>
            Public Const TemplateId As String = "TemplateId"

            ''' <summary>
            ''' identifica el tipo de adjunto
            ''' </summary>
            Public Const AttachmentType As String = "AttachmentType"

            ''' <summary>
            ''' identifica el archivo del adjunto dom
            ''' </summary>
            Public Const ContentId As String = "ContentId"

            ''' <summary>
            ''' indica el nombre del archivo en el adjunto
            ''' </summary>
            Public Const FileName As String = "FileName"

        End Class

    End Class
End Namespace

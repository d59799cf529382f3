' Describes one email template: sender, display name, subject and body, the program section it
' belongs to, the file paths to attach and the recipients. The ComponentModel attributes give each
' property a Spanish label and category. They mark every decorated property read-only in a
' PropertyGrid, and the class holds no behaviour of its own.
Imports System.ComponentModel

Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_EmailTemplateInfo

        ''' <summary>
        ''' Numbering starts at 1, so an unassigned MailTypes value, which is 0, matches none of the
        ''' named members.
        ''' </summary>
        Public Enum MailTypes
            Minetra = 1
            Integrador = 2
            ValidaNET = 3
            ReciboNET = 4
        End Enum

        ''' <summary>
        ''' It has no attributes, so a PropertyGrid shows it as editable under the default category.
        ''' </summary>
        Public Property Id() As Integer

        <Browsable(True)>
        <Bindable(True)>
        <Category("Datos")>
        <DesignOnly(False)>
        <Description("Nombre")>
        <DisplayName("Nombre")>
        <[ReadOnly](True)>
        Public Property Name() As String = String.Empty

        <Browsable(True)>
        <Bindable(True)>
        <Category("Datos")>
        <DesignOnly(False)>
        <[ReadOnly](True)>
        <Description("Remitente")>
        <DisplayName("Remitente")>
        Public Property EmailSender() As String = String.Empty

        <Browsable(True)>
        <Category("Datos")>
        <DesignOnly(False)>
        <[ReadOnly](True)>
        <Description("Nombre a Mostrar")>
        <Bindable(True)>
        <DisplayName("Nombre a Mostrar")>
        Public Property DisplayName() As String = String.Empty

        <Browsable(True)>
        <Category("Datos")>
        <Bindable(True)>
        <DesignOnly(False)>
        <[ReadOnly](True)>
        <DisplayName("Asunto")>
        <Description("Asunto")>
        Public Property Subject() As String = String.Empty

        ''' <summary>
        ''' Browsable(False) keeps the body out of a PropertyGrid, while Bindable(True) still marks
        ''' it as suitable for data binding.
        ''' </summary>
        <Bindable(True)>
        <Browsable(False)>
        <Category("Datos")>
        <DesignOnly(False)>
        <DisplayName("Cuerpo del correo")>
        <Description("Cuerpo")>
        <[ReadOnly](True)>
        Public Property Body() As String = String.Empty

        ''' <summary>
        ''' DesignOnly(True) marks this property and IdSec as design-time properties for designers,
        ''' but as auto-properties they can still be assigned in code at run time.
        ''' </summary>
        <Bindable(True)>
        <Browsable(False)>
        <Category("Datos")>
        <[ReadOnly](True)>
        <DisplayName("Seccion del programa")>
        <DesignOnly(True)>
        <Description("Seccion del programa")>
        Public Property ProgramSec() As String = String.Empty

        <Browsable(False)>
        <Bindable(True)>
        <Category("Datos")>
        <[ReadOnly](True)>
        <DisplayName("Id de la seccion")>
        <Description("Id de la seccion")>
        <DesignOnly(True)>
        Public Property IdSec() As Integer

        <Browsable(True)>
        <Bindable(True)>
        <Category("Datos")>
        <[ReadOnly](True)>
        <DesignOnly(False)>
        <DisplayName("Enviar x WebService")>
        <Description("Indica si el correo debe usarse mediante el webservice de minetra.")>
        Public Property SendViaMinetraWebService As Boolean

        ''' <summary>
        ''' Neither list has an initializer, so both are Nothing until assigned, and the list must
        ''' be created before Add is called.
        ''' </summary>
        Public Property FilesPath As List(Of String)

        Public Property Destinatarios As List(Of String)

    End Class
End Namespace

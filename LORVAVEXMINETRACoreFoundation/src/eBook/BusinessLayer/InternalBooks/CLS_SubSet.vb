' Serves as the business-layer entry point for subset configurations. Every lookup, save and
' delete is forwarded to one data-layer object, m_DAL, which the ConnectionString property
' configures. Save first passes the subset through ConfigurationIsValid, which throws on the first
' missing field, then may clear stored processes, and finally inserts or updates depending on Id.
' GetSourceId_BySourceTypeSourceName turns a source type and name into the numeric SourceId that
' validation demands, by asking the book, report or view classes. GetTemplateFieldStruct describes
' the form as a collection of header ('E') fields stacked in one column and detail ('D') task
' columns.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Data
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.General
Imports LORVAVEX.MINETRA.CoreFoundation.Security.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.CDialogs
Imports DXValidation = DevExpress.XtraEditors.DXErrorProvider
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.System
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Internal_Tables
Namespace eBook.BusinessLayer.InternalBooks
Public Class CLS_SubSet
    Inherits CLS_InternalBook
    Implements IInternalBook
    ''' <summary>
    ''' Being a Const, this value is shared by every instance, is always True and cannot be changed
    ''' at run time; FixedHeaderTable exposes it per instance.
    ''' </summary>
    Public Const m_FixedTableName As Boolean = True
    ''' <summary>
    ''' Each CLS_SubSet creates its own data-layer object here. The connection string set through
    ''' ConnectionString therefore applies only to this instance, and every public data method below
    ''' depends on it.
    ''' </summary>
    Dim m_DAL As New Global.LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Subset()
    ''' <summary>
    ''' Returns a fixed identity value rather than stored data. The attributes keep the property out
    ''' of designer property grids and data binding.
    ''' </summary>
    <Global.System.ComponentModel.Bindable(False), Global.System.ComponentModel.ReadOnly(False), Global.System.ComponentModel.Description("Indicates the name of the book."), Global.System.ComponentModel.Category("Configuration"), Global.System.ComponentModel.Browsable(False), Global.System.ComponentModel.DesignOnly(False)>
    Public ReadOnly Property BookName() As String
        Get
            Return "Subset"
        End Get
    End Property
    ''' <summary>
    ''' Returns a fixed key-like string, not a description read from storage.
    ''' </summary>
    Public ReadOnly Property BookDescription() As String

        Get
            Return "Subset_Description"
        End Get
    End Property
    ''' <summary>
    ''' Reads and writes go straight to m_DAL. Set it before any lookup, save or delete on this object.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return m_DAL.ConnectionString
        End Get
        Set(value As String)
            m_DAL.ConnectionString = value
        End Set
    End Property
    ''' <summary>
    ''' This overload is chosen for an Integer argument. The overload below takes a String Code, so
    ''' a numeric value passed as a string goes to the Code lookup instead.
    ''' </summary>
    Public Function GetSubSetConfiguration(ByVal Id As Integer) As CLS_SubsetInfo
        Return m_DAL.GetSubSetConfiguration(Id)
    End Function
    ''' <summary>
    ''' Returns whatever process list m_DAL builds for the subset; this class neither filters nor
    ''' caches it.
    ''' </summary>
    Public Function GetSubsetProcessList(ByVal SubsetId As Integer) As List(Of CLS_SubsetProcessInfo)
        Return m_DAL.GetSubsetProcessList(SubsetId)
    End Function
    ''' <summary>
    ''' Gives the same result type as the Id overload, so a subset can be looked up by either key.
    ''' </summary>
    Public Function GetSubSetConfiguration(ByVal Code As String) As CLS_SubsetInfo
        Return m_DAL.GetSubSetConfiguration(Code)
    End Function
    ''' <summary>
    ''' ConfigurationIsValid throws instead of returning False, so an invalid or Nothing subset ends
    ''' in an exception before any m_DAL call is made. Example: a subset with Id 7 and an empty
    ''' Processes list first has DeleteProcess(7) run, then Update.
    ''' </summary>
    Public Function Save(ByVal SubSetInfo As CLS_SubsetInfo) As Integer
        If ConfigurationIsValid(SubSetInfo) Then
            ' Runs after validation, so an empty but non-Nothing process list clears the stored
            ' processes only for a valid subset; a Nothing list leaves them untouched.
            If SubSetInfo.Processes IsNot Nothing AndAlso SubSetInfo.Processes.Count < 1 Then
                m_DAL.DeleteProcess(SubSetInfo.Id)
            End If
            ' An Id of 0 marks a subset not yet stored: it is inserted and the value from
            ' m_DAL.Insert is returned. Any other Id is updated and returned unchanged.
            If SubSetInfo.Id = 0 Then
                Return m_DAL.Insert(SubSetInfo)
            Else
                Call m_DAL.Update(SubSetInfo)
                Return SubSetInfo.Id
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Passes m_DAL.Delete's result straight through, with no validation here.
    ''' </summary>
    Public Function Delete(ByVal ConfigurationID As Integer) As Integer
        Return m_DAL.Delete(ConfigurationID)
    End Function
    ''' <summary>
    ''' The checks run in a fixed order and stop at the first failure, so only one message key is
    ''' raised per call. Example: Code "" together with SourceId 0 throws "Subset_Code_Mandatory",
    ''' and the SourceId check is never reached. When every check passes the method returns True, so
    ''' it can also be called on its own before Save.
    ''' </summary>
    Public Function ConfigurationIsValid(ByVal SubsetInfo As CLS_SubsetInfo) As Boolean
        If SubsetInfo Is Nothing Then
            ' Each exception message is the key string itself, such as "Subset_Not_Null", rather
            ' than a readable sentence.
            Throw New Exception("Subset_Not_Null")
        ElseIf String.IsNullOrEmpty(SubsetInfo.Code) Then
            Throw New Exception("Subset_Code_Mandatory")
        ElseIf SubsetInfo.SourceId <= 0 Then
            Throw New Exception("Subset_Source_Mandatory")
        ElseIf String.IsNullOrEmpty(SubsetInfo.Title) Then
            Throw New Exception("Subset_Tittle_Mandatory")
        End If

        Return True
    End Function
    ''' <summary>
    ''' The criteria object is handed to m_DAL.FindBy as is.
    ''' </summary>
    Public Function FindBy(ByVal SubSet As CLS_SubsetInfo) As List(Of CLS_SubsetInfo)
        Return m_DAL.FindBy(SubSet)
    End Function
    ''' <summary>
    ''' Returns the DataTable that m_DAL prepares for simple help lookups, unchanged.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        Return m_DAL.GetSimpleHelpTable
    End Function
    ''' <summary>
    ''' Builds a map from column names to label keys. A fresh Hashtable is created on every call, so
    ''' a caller may change its copy without affecting later calls. The three keys are distinct, so
    ''' Add cannot hit its duplicate-key exception.
    ''' </summary>
    Public Function GetParameterOptions() As Hashtable
        Try
            Dim Parameters As New Hashtable
            Parameters.Add("Codigo", "Codigo")
            Parameters.Add("Nombre_Parametro", "Parameter_Name_flag")
            Parameters.Add("Descripcion", "Description_Flag")
            Return Parameters
        Catch ex As Exception
            ' Any failure is written to the console and raised again as a new plain Exception
            ' carrying MsgError.
            Dim MsgError As String
            MsgError = String.Format("Error_No_Controlado", ex.Message)
            Console.WriteLine(MsgError)
            Throw New Exception(MsgError)
        End Try
    End Function
    ''' <summary>
    ''' Save calls m_DAL.DeleteProcess directly, not this wrapper.
    ''' </summary>
    Private Function DeleteProcess(ByVal SubSetId As Integer) As Integer
        Return m_DAL.DeleteProcess(SubSetId)
    End Function
    ''' <summary>
    ''' Resolves a source name to its Id, creating a new lookup object per call, chosen by
    ''' SourceType. The result starts at 0 and stays 0 for the SubSet type or for any enum value
    ''' without a Case. A 0 stored as SourceId would fail ConfigurationIsValid's positive-SourceId
    ''' check.
    ''' </summary>
    Public Function GetSourceId_BySourceTypeSourceName(SourceType As CLS_SubsetInfo.eSubSetSourceType, SourceName As String) As Integer
        Dim result As Integer = 0
        Select Case SourceType
            Case CLS_SubsetInfo.eSubSetSourceType.SubSet
                ' SubSet sources get no lookup at all.
                result = 0
            Case CLS_SubsetInfo.eSubSetSourceType.Book
                ' Book, report and view sources each use their own class's GetId on the same name.
                ' The value returned for an unknown name comes from that class, not from this
                ' method.
                result = (New CLS_Book()).GetId(SourceName)
            Case CLS_SubsetInfo.eSubSetSourceType.Report
                result = (New CLS_ReportBAL()).GetId(SourceName)
            Case CLS_SubsetInfo.eSubSetSourceType.View
                result = (New CLS_View()).GetId(SourceName)
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Another help table from m_DAL, passed through unchanged like GetSimpleHelpTable.
    ''' </summary>
    Public Function GetSimpleHelpTableActualizarProyectobyBiblioteca() As DataTable
        Return m_DAL.GetSimpleHelpTableActualizarProyectobyBiblioteca
    End Function

    ''' <summary>
    ''' Fixed version key; it does not change with the stored configuration.
    ''' </summary>
    Public ReadOnly Property Version As String
        Get
            Return "Subset_Version-001"
        End Get
    End Property

    ''' <summary>
    ''' Always True, because it returns the constant m_FixedTableName.
    ''' </summary>
    Public ReadOnly Property FixedHeaderTable As Boolean
        Get
            Return m_FixedTableName
        End Get
    End Property

    ''' <summary>
    ''' Builds the form description from scratch on each call. Header fields ('E') sit in one column
    ''' at Coord_X 5, each 20 units below the previous one, with TabIndex rising by 5. Example:
    ''' SubSet_Code is at Y 5 with TabIndex 0, SubSet_Title at Y 25 with TabIndex 5, and Report_Code
    ''' at Y 45 with TabIndex 10.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Try
            Dim Template_Fields As New CLS_Template_Field_Collection
            Dim Fields As New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Identificación del subconjunto"
                .FieldName = "SubSet_Code"
                .FieldType = "System.String"
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 0
            End With
            Template_Fields.Add(Fields)
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Nombre para la configuración"
                .FieldName = "SubSet_Title"
                .FieldType = "System.String"
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 5
            End With
            Template_Fields.Add(Fields)
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Identificación Report"
                .FieldName = "Report_Code"
                .FieldType = "System.Decimal"
                .isMandatory = True
                .Length = 50
                ' From here the header fields carry letters running A, B, C and onward;
                ' SubSet_Code and SubSet_Title above have an empty Letter.
                .Letter = "A"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 10
            End With
            Template_Fields.Add(Fields)
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Documento que se va a producir"
                .FieldName = "Report_Title"
                .FieldType = "System.Decimal"
                .isMandatory = True
                .Length = 50
                .Letter = "B"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 15
            End With
            Template_Fields.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "Definición del medio."
                .FieldName = "Media_id"
                .FieldType = "System.Decimal"
                .isMandatory = True
                .Length = 50
                .Letter = "C"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 20
            End With
            Template_Fields.Add(Fields)
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 105
                .Description = "Definición a la cantidad de copias."
                .FieldName = "Maximum_Copies"
                .FieldType = "System.Decimal"
                .isMandatory = True
                .Length = 50
                .Letter = "D"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 25
            End With
            Template_Fields.Add(Fields)
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 125
                .Description = "Definición de la cinta de respaldo."
                .FieldName = "Backup_Media_id"
                .FieldType = "System.Decimal"
                .isMandatory = True
                .Length = 50
                .Letter = "E"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 30
            End With
            Template_Fields.Add(Fields)
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 145
                .Description = "Definición de la cinta de master."
                .FieldName = "Master_Media_id"
                .FieldType = "System.Decimal"
                .isMandatory = True
                .Length = 50
                .Letter = "F"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 35
            End With
            Template_Fields.Add(Fields)
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 165
                .Description = "Promotor de Negocios"
                .FieldName = "Business_Promoter"
                .FieldType = "System.Decimal"
                .isMandatory = True
                .Length = 50
                .Letter = "G"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 40
            End With
            Template_Fields.Add(Fields)
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 185
                .Description = "Administrador Agrupador"
                .FieldName = "Initiator"
                .FieldType = "System.Decimal"
                .isMandatory = True
                .Length = 50
                .Letter = "H"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 45
            End With
            Template_Fields.Add(Fields)
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 205
                .Description = "Documentador"
                .FieldName = "Writer"
                .FieldType = "System.Decimal"
                .isMandatory = True
                .Length = 50
                .Letter = "I"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 50
            End With
            Template_Fields.Add(Fields)
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 225
                .Description = "Gestor de Documentación"
                .FieldName = "Documentation_Manager"
                .FieldType = "System.Decimal"
                .isMandatory = True
                .Length = 50
                .Letter = "J"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 55
            End With
            Template_Fields.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 245
                .Description = "Backup Autorización"
                .FieldName = "BackupPass"
                .FieldType = "System.Decimal"
                ' From BackupPass onward the header fields are optional and editable (isMandatory
                ' and Read_Only both False), unlike the mandatory read-only fields above.
                .isMandatory = False
                .Length = 50
                .Letter = "K"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 60
            End With
            Template_Fields.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 265
                .Description = "Descripción del subconjunto."
                .FieldName = "SubSet_Description"
                .FieldType = "System.String"
                .isMandatory = False
                .Length = 50
                .Letter = "L"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 65
            End With
            Template_Fields.Add(Fields)
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 285
                .Description = "Remitente"
                .FieldName = "Requested"
                .FieldType = "System.Decimal"
                .isMandatory = False
                .Length = 50
                .Letter = "M"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 70
            End With
            Template_Fields.Add(Fields)
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 305
                .Description = "Receptor "
                .FieldName = "Receiver"
                .FieldType = "System.Decimal"
                .isMandatory = False
                .Length = 50
                .Letter = "M"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 70
            End With
            Template_Fields.Add(Fields)

            ' From here the header fields no longer set isMandatory, and from Last_Update_Datetime
            ' on they no longer set Read_Only either. Those properties keep the initial values of
            ' CLS_Template_Fields.
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 325
                .Description = "Fecha-Hora de inicio"
                .FieldName = "Init_Datetime"
                .FieldType = "System.Decimal"
                .Length = 50
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 75
            End With
            Template_Fields.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 345
                .Description = "Fecha-Hora Última actualización"
                .FieldName = "Last_Update_Datetime"
                .FieldType = "System.Decimal"
                .Length = 50
                .Letter = String.Empty
                .SectionType = "E"c
                .TabIndex = 80
            End With
            Template_Fields.Add(Fields)
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 365
                .Description = "Fecha-Hora-Cierre"
                .FieldName = "Finish_Datetime"
                .FieldType = "System.Decimal"
                .Length = 50
                .Letter = String.Empty
                .SectionType = "E"c
                .TabIndex = 85
            End With
            Template_Fields.Add(Fields)
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 385
                .Description = "Versión de la configuración"
                ' Version and FixedTableHeaders allow a Length of 100, twice the 50 used by the
                ' other header fields.
                .FieldName = "Version"
                .FieldType = "System.String"
                .Length = 100
                .Letter = String.Empty
                .SectionType = "E"c
                .TabIndex = 90
            End With
            Template_Fields.Add(Fields)
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 405
                .Description = "Fijar los encabezados de la tabla"
                .FieldName = "FixedTableHeaders"
                .FieldType = "System.String"
                .Length = 100
                .Letter = String.Empty
                .SectionType = "E"c
                .TabIndex = 95
            End With
            Template_Fields.Add(Fields)
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                .Coord_Y = 425
                .Description = "Tipo de aplicación"
                .FieldName = "TipoAplicacion"
                .FieldType = "System.Decimal"
                .Length = 50
                .Letter = String.Empty
                .SectionType = "E"c
                .TabIndex = 100
            End With

            Template_Fields.Add(Fields)


            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 5
                ' EstadoV sits 25 units below TipoAplicacion (450 against 425) instead of the
                ' usual 20. Its TabIndex of 300 is the highest in the template. DefaultValue 1 is
                ' the only default set anywhere in this collection.
                .Coord_Y = 450
                .Description = "Estado de la fila"
                .FieldName = "EstadoV"
                .FieldType = "System.Decimal"
                .Length = 50
                .Letter = String.Empty
                .SectionType = "E"c
                .TabIndex = 300
                .DefaultValue = 1
            End With
            Template_Fields.Add(Fields)


            ' Detail fields ('D') use Coord_X and Coord_Y of 0 and restart TabIndex at 0, rising
            ' by 4 each (0, 4, 8, 12, 16).
            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "Identificación de la Tarea"
                .FieldName = "Task_id"
                .FieldType = "System.String"
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 0
            End With
            Template_Fields.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "Título de la Tarea"
                .FieldName = "Task_Title"
                .FieldType = "System.String"
                .isMandatory = True
                .Length = 150
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 4
                ' Only Task_Title and Task_Sent set Width (400 and 200); the other detail fields
                ' leave it unset.
                .Width = 400
            End With

            Template_Fields.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "Forma de envio desc"
                .FieldName = "Task_Sent"
                .FieldType = "System.String"
                .isMandatory = False
                .Length = 150
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 8
                .Width = 200
            End With
            Template_Fields.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "Estado"
                .FieldName = "Task_Status"
                .FieldType = "System.Decimal"
                .isMandatory = True
                .Length = 50
                .Letter = "J"
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 12
            End With
            Template_Fields.Add(Fields)

            Fields = New CLS_Template_Fields
            With Fields
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "Prioridad"
                .FieldName = "Task_Priority"
                .FieldType = "System.Decimal"
                .isMandatory = True
                .Length = 50
                .Letter = "K"
                .Read_Only = False
                .SectionType = "D"c
                .TabIndex = 16
            End With
            Template_Fields.Add(Fields)

            ' The collection now holds 23 header fields and 5 detail fields, in the order they
            ' were added.
            Return Template_Fields

        Catch ex As Exception
            ' Failures are logged to the console with a fixed prefix and then rethrown to the
            ' caller.
            Console.WriteLine("Problema en la estructura" & ex.Message)
            Throw ex
        End Try
    End Function


End Class
End Namespace

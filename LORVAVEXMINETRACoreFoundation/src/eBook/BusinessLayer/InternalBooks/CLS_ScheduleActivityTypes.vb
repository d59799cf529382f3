' Exposes an internal book of schedule activity types and hands all storage work to one private
' data-access object, whose connection string callers set through this class. Save validates an
' activity type, then inserts it when its Id is zero or updates it otherwise. A seeding method
' fills an empty table with five named types, looking each name up before inserting it. The class
' also reports the book's name, description and version, plus a one-field template that describes
' the Name field.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
Public Class CLS_ScheduleActivityTypes
    Inherits CLS_InternalBook
    Implements IInternalBook

#Region "Internal Book Declaration Attributes"
    Public Const m_BookName As String = "TiposAct_Sistema"
    Public Const m_BookDescription As String = "Tipos de Actividades de la Agenda"
#End Region
#Region "DataAccess Declaration"
    ''' <summary>
    ''' One data-access instance serves every method here, and ConnectionString reads and writes its
    ''' property directly, so setting it once affects all later queries, inserts and updates.
    ''' </summary>
    Private ActivityTypeDAL As New CLS_ScheduleActivityTypeDAL()
#End Region

#Region " Properties "

    Public Const m_FixedTableName As Boolean = True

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

    Public Property ConnectionString As String
        Get
            Return ActivityTypeDAL.ConnectionString
        End Get
        Set(ByVal value As String)
            ActivityTypeDAL.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Crea contenido inicial del Libro (si es que lo amerita)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetOrInstallDefaultScheduleActivities() As Integer
        Try
            Dim MyTable = ActivityTypeDAL.GetSimpleHelpTable()
            Dim MyInfo As CLS_ScheduleActivityTypeInfo
            Dim ListOfActTypes As List(Of CLS_ScheduleActivityTypeInfo)
            ' Seeding runs only when the help table is missing or has no rows. If the table has
            ' even one row, all five inserts are skipped, even when some of the names are absent.
            Dim All_Created1 As Boolean = MyTable Is Nothing OrElse MyTable.Rows.Count <= 0
            If All_Created1 Then
                Dim MyNew1 As New CLS_ScheduleActivityTypeInfo()
                MyInfo = MyNew1
                MyInfo.Name = "Usuario"
                ' The lookup uses an info object that has only Name set. Inserting only when
                ' nothing matches lets a rerun after a partial seed add just the missing names.
                ListOfActTypes = ActivityTypeDAL.FindBy(MyInfo)
                All_Created1 = (ListOfActTypes Is Nothing OrElse ListOfActTypes.Count = 0)
                If All_Created1 Then ActivityTypeDAL.Insert(MyInfo)

                ' Each name gets a new info object, so only that name is set when it is searched
                ' for and inserted.
                MyInfo = New CLS_ScheduleActivityTypeInfo()
                MyInfo.Name = "Sistema"
                ListOfActTypes = ActivityTypeDAL.FindBy(MyInfo)
                All_Created1 = (ListOfActTypes Is Nothing OrElse ListOfActTypes.Count = 0)
                If All_Created1 Then ActivityTypeDAL.Insert(MyInfo)

                MyInfo = New CLS_ScheduleActivityTypeInfo()
                MyInfo.Name = "Formato"
                ListOfActTypes = ActivityTypeDAL.FindBy(MyInfo)
                All_Created1 = (ListOfActTypes Is Nothing OrElse ListOfActTypes.Count = 0)
                If All_Created1 Then ActivityTypeDAL.Insert(MyInfo)

                MyInfo = New CLS_ScheduleActivityTypeInfo()
                MyInfo.Name = "Arquitectura"
                ListOfActTypes = ActivityTypeDAL.FindBy(MyInfo)
                All_Created1 = (ListOfActTypes Is Nothing OrElse ListOfActTypes.Count = 0)
                If All_Created1 Then ActivityTypeDAL.Insert(MyInfo)

                MyInfo = New CLS_ScheduleActivityTypeInfo()
                MyInfo.Name = "TipoActividad5"
                ListOfActTypes = ActivityTypeDAL.FindBy(MyInfo)
                All_Created1 = (ListOfActTypes Is Nothing OrElse ListOfActTypes.Count = 0)
                If All_Created1 Then ActivityTypeDAL.Insert(MyInfo)

            End If


        Catch ex As Exception
            ' Writes the message to the console, then rethrows so callers still see the failure.
            System.Console.WriteLine("Error: " & ex.Message)
            Throw ex
        End Try
    End Function


#End Region

#Region " Schedule Activity Types Simple Table and Properties "
    ''' <summary>
    ''' Passes straight through to the data layer. It is the same table the seeding method checks
    ''' for emptiness.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        Return ActivityTypeDAL.GetSimpleHelpTable()
    End Function

    Public Function GetActivityType(Id As Integer) As CLS_ScheduleActivityTypeInfo
        Return ActivityTypeDAL.GetActivityType(Id)
    End Function
#End Region

#Region " Schedule Activity Types complex Query "
    Function FindBy(ActivityTypeInfo As CLS_ScheduleActivityTypeInfo) As List(Of CLS_ScheduleActivityTypeInfo)
        Return ActivityTypeDAL.FindBy(ActivityTypeInfo)
    End Function

    Public Overloads Function Save(ActivityTypeInfo As CLS_ScheduleActivityTypeInfo) As Integer
        ' ConfigurationIsValid either returns True or throws, so a null object or a nameless one
        ' never reaches Insert or Update.
        If ConfigurationIsValid(ActivityTypeInfo) Then
            'Si es un tipo de actividad ya encontrado lo actualiza, de lo contrario lo crea.
            If ActivityTypeInfo.Id = 0 Then
                ' An Id of zero marks a record that is not yet stored. The value Insert returns is
                ' passed back as the result.
                Return ActivityTypeDAL.Insert(ActivityTypeInfo)
            Else
                ActivityTypeDAL.Update(ActivityTypeInfo)
                ' Updates keep the caller's Id, so saving a type with Id 7 returns 7.
                Return ActivityTypeInfo.Id
            End If
        End If
    End Function

    ''' <summary>
    ''' Rejects a null object first, then a null or empty Name. For example, Name "" throws the name
    ''' message. A name of spaces passes, because only String.IsNullOrEmpty is checked.
    ''' </summary>
    Public Function ConfigurationIsValid(ActivityTypeInfo As CLS_ScheduleActivityTypeInfo) As Boolean
        If ActivityTypeInfo Is Nothing Then
            Throw New Exception("Tipo de actividad es inválido")
        End If
        If String.IsNullOrEmpty(ActivityTypeInfo.Name) Then
            Throw New Exception("Nombre del tipo de actividad no es válido")
        End If
        Return True
    End Function


#End Region

#Region " Schedule Activities Type Structure "
    Public ReadOnly Property Version As String Implements IInternalBook.Version
        Get
            Return "a2.2020.06"
        End Get
    End Property

    Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Builds a collection holding a single field for the activity type's Name. It is placed at
    ''' coordinates 5,5, is mandatory and read-only, has length 1000, section 'E' and tab index 0.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
        Dim MyTemplateFieldStruct As CLS_Template_Field_Collection = Nothing
        Try
            Dim MyResult As New CLS_Template_Field_Collection
            ' Creando Campo de Nombre de Libro ---------------------------------------------------------------
            Dim xField As New CLS_Template_Fields
            With xField
                .Coord_X = 5
                .Coord_Y = 5
                ' The book name is appended with no separator, giving "...del
                ' LibroTiposAct_Sistema".
                .Description = "Campo de la Plantilla del Libro" + m_BookName
                .FieldName = CLS_ScheduleActivityTypeInfo.FieldName.Name
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 1000
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 0
            End With
            MyResult.Add(xField)
            ' The result is assigned only after the field has been added. On an exception the
            ' method rethrows instead of returning.
            MyTemplateFieldStruct = MyResult
        Catch ex As Exception
            System.Console.WriteLine("Error: " & ex.Message)
            Throw ex
        End Try
        Return MyTemplateFieldStruct
    End Function
#End Region
End Class
End Namespace

Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' Connection settings for one program section. FieldName lists the columns they map to.
    ''' </summary>
    Public Class CLS_DatabaseConnectionInfo

        ''' <summary>
        ''' Every column name carries an "e" prefix except Id, which maps to "num_doc".
        ''' </summary>
        Public Class FieldName

            ''' <summary>
            ''' id 
            ''' </summary>
            Public Const Id As String = "num_doc"

            ''' <summary>
            ''' nombre del programa
            ''' </summary>
            Public Const ProgramName As String = "eProgramName"

            ''' <summary>
            ''' nombre de la seccion en que se usa
            ''' </summary>
            Public Const ProgramSectionName As String = "eProgramSectionName"

            ''' <summary>
            ''' tipo de base de datos
            ''' </summary>
            Public Const DatabaseType As String = "eDatabaseType"

            ''' <summary>
            ''' servidor a conectar
            ''' </summary>
            Public Const Server As String = "eServer"

            ''' <summary>
            ''' base de datos a conectar
            ''' </summary>
            Public Const Database As String = "eDatabase"

            ''' <summary>
            ''' usuario para conectar
            ''' </summary>
            Public Const UserName As String = "eUserName"

            ''' <summary>
            ''' contraseña del usuario
            ''' </summary>
            Public Const Password As String = "ePassword"

        End Class

        ''' <summary>
        ''' SQL is the only member and has the value 0. A new instance therefore already has
        ''' DatabaseType set to SQL.
        ''' </summary>
        Public Enum eDatabaseType
            SQL
        End Enum

#Region " Properties "

        ''' <summary>
        ''' Indicates the unique id assigned in database.
        ''' </summary>
        ''' <value>Unique Id</value>
        ''' <returns>Unique Id</returns>
        Public Property Id() As Integer

        ''' <summary>
        ''' Indicates the name of the program using the connection.
        ''' </summary>
        ''' <value>Program name</value>
        ''' <returns>Program name or String.Empty</returns>
        Public Property ProgramName() As String = String.Empty

        ''' <summary>
        ''' Indicates the specific section of the program using this database connection.
        ''' </summary>
        ''' <value>Section name</value>
        ''' <returns>Section name or String.Empty</returns>
        Public Property ProgramSectionName() As String = String.Empty

        ''' <summary>
        ''' Indicates the type of database the connection will become.
        ''' </summary>
        ''' <value>Database type</value>
        ''' <returns>Database type</returns>
        Public Property DatabaseType() As eDatabaseType

        ''' <summary>
        ''' Indicates the server's name or string connection.
        ''' </summary>
        ''' <value>Server's name or IP</value>
        ''' <returns>Server's name or IP or String.Empty</returns>
        Public Property Server() As String = String.Empty

        ''' <summary>
        ''' Indicates the name of the database to connect.
        ''' </summary>
        Public Property Database() As String = String.Empty

        ''' <summary>
        ''' Indicates the user's name used in the database connection.
        ''' </summary>
        ''' <value>User's name</value>
        ''' <returns>User's name or String.Empty</returns>
        Public Property UserName() As String = String.Empty

        ''' <summary>
        ''' Indicates the user's password used in the database connection.
        ''' </summary>
        ''' <value>User's password</value>
        ''' <returns>User's password or String.Empty</returns>
        Public Property Password() As String = String.Empty

#End Region

    End Class
End Namespace

Namespace Classes
    ''' <summary>Columns of USUARIO (Pass database) and of the group columns joined to a user row.</summary>
    Public NotInheritable Class CLS_TABLE_USUARIO_SCHEME
        ''' <summary>
        ''' Each constant holds a column name exactly as the table spells it, so the string, not the
        ''' constant's name, must match the database. Casing differs between the two user schemes:
        ''' ID here is "ID", but in the Minetra scheme it is "Id".
        ''' </summary>
        Public Const ID As String = "ID"
        Public Const INICIALES As String = "INICIALES"
        Public Const NOMBRE As String = "NOMBRE"
        Public Const LOGIN As String = "LOGIN"
        ''' <summary>
        ''' The constant is named PASS, but the column it names is "PASSWORD".
        ''' </summary>
        Public Const PASS As String = "PASSWORD"
        Public Const EMAIL As String = "EMAIL"
        Public Const PUESTO As String = "PUESTO"
        Public Const PUESTOSID As String = "PUESTOSID"
        Public Const NIVEL As String = "NIVEL"
        Public Const DIAINI As String = "DIAINI"
        Public Const DIAFIN As String = "DIAFIN"
        Public Const DIAS As String = "DIAS"
        Public Const HORAINI As String = "HORAINI"
        Public Const HORAFIN As String = "HORAFIN"
        Public Const CODIGO As String = "CODIGO"
        Public Const UseEmail As String = "UseEmail"
        Public Const ADUserGUID As String = "ADUserGUID"
        ''' <summary>
        ''' DayOne and UseEmail carry the same strings in CLS_TABLE_MINETRA_USERS_SCHEME, so these
        ''' two columns are spelled alike in both schemes.
        ''' </summary>
        Public Const DayOne As String = "DayOne"
        Public Const DAY_OFF_LAST_GROUP As String = "DAY_OFF_LAST_GROUP"
        Public Const LastHoraIni As String = "LastHoraIni"
        Public Const LastHoraFin As String = "LastHoraFin"
        Public Const DiasLibres As String = "DiasLibres"
        Public Const LevelGroup As String = "LevelGroup"
        Public Const FirstDayGroup As String = "FirstDayGroup"
        ''' <summary>
        ''' In this class, DayEnd sits among the group columns, between FirstDayGroup and
        ''' HoraIniGroup. The Minetra scheme has LastDayGroup in that place and keeps DayEnd as a
        ''' separate column.
        ''' </summary>
        Public Const DayEnd As String = "DayEnd"
        Public Const HoraIniGroup As String = "HoraIniGroup"
        Public Const HoraFinGroup As String = "HoraFinGroup"
        Public Const LastDiasLibres As String = "LastDiasLibres"
        Public Const LUNES As String = "LUNES"
        Public Const MARTES As String = "MARTES"
        Public Const MIERCOLES As String = "MIERCOLES"
        Public Const JUEVES As String = "JUEVES"
        Public Const VIERNES As String = "VIERNES"
        Public Const SABADO As String = "SABADO"
        Public Const DOMINGO As String = "DOMINGO"
    End Class

    ''' <summary>Columns of USERS (DbMinetra database) and of the group columns joined to a user row.</summary>
    Public NotInheritable Class CLS_TABLE_MINETRA_USERS_SCHEME
        ''' <summary>
        ''' Most columns here use mixed case and English names, while CLS_TABLE_USUARIO_SCHEME uses
        ''' upper-case ones. A value cannot be moved from one class to the other without checking
        ''' its string.
        ''' </summary>
        Public Const ID As String = "Id"
        Public Const Iniciales As String = "Iniciales"
        Public Const Name As String = "Name"
        Public Const Login As String = "Login"
        Public Const Password As String = "Password"
        Public Const Email As String = "Email"
        Public Const Position As String = "Position"
        Public Const Level As String = "Level"
        Public Const EmployeeNum As String = "EmployeeNum"
        Public Const Telephone As String = "Telephone"
        Public Const IsAdmin As String = "IsAdmin"
        Public Const UseEmail As String = "UseEmail"
        Public Const TimeIni As String = "TimeIni"
        Public Const TimeEnd As String = "TimeEnd"
        Public Const DayOne As String = "DayOne"
        Public Const DayEnd As String = "DayEnd"
        Public Const DayFree As String = "DayFree"
        Public Const Days As String = "Days"
        ''' <summary>
        ''' Nine of these ten group columns match CLS_TABLE_USUARIO_SCHEME string for string. The
        ''' one that differs is LastDayGroup, where that class has DayEnd.
        ''' </summary>
        Public Const DAY_OFF_LAST_GROUP As String = "DAY_OFF_LAST_GROUP"
        Public Const LastHoraIni As String = "LastHoraIni"
        Public Const LastHoraFin As String = "LastHoraFin"
        Public Const DiasLibres As String = "DiasLibres"
        Public Const LevelGroup As String = "LevelGroup"
        Public Const FirstDayGroup As String = "FirstDayGroup"
        Public Const LastDayGroup As String = "LastDayGroup"
        Public Const HoraIniGroup As String = "HoraIniGroup"
        Public Const HoraFinGroup As String = "HoraFinGroup"
        Public Const LastDiasLibres As String = "LastDiasLibres"
    End Class

    ''' <summary>Column of the group code.</summary>
    Public NotInheritable Class CLS_TABLE_GROUP_SCHEME
        Public Const Code As String = "Code"
    End Class

    ''' <summary>Column of the group id in the user-group relation.</summary>
    Public NotInheritable Class CLS_TABLE_GROUP_DETAIL_SCHEME
        ''' <summary>
        ''' The constant is named GROUP_ID, but the column it names is "ID_GRUPO".
        ''' </summary>
        Public Const GROUP_ID As String = "ID_GRUPO"
    End Class

    ''' <summary>Columns shared by several tables.</summary>
    Public NotInheritable Class CLS_COMMON_SCHEMA
        ''' <summary>
        ''' The value differs from the constant's name. A Public Const is compiled into every
        ''' caller, so changing it requires rebuilding all assemblies that use it.
        ''' </summary>
        Public Const ID_SISTEMA As String = "IDSISTEMA_PARAM_NR"
    End Class
End Namespace

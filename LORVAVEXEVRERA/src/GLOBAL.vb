Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.Classes

''' <summary>
''' State shared by the whole application: the connection configuration, the corporate
''' configuration and the user who signed in. The host program sets them before any other part
''' runs. Also the constants the parts read through this module.
''' </summary>
Public Module [GLOBAL]
    Public CONFIG As CLS_Config99
    Public CONFIG_CORP As CLS_ConfigCorp
    Public gUsuario As CLS_USUARIO

    ' Symbols and messages of the validation rule of a numeric template field: "<n" lower limit,
    ' ">n" upper limit, "a-b" range and "a,b,c" list of allowed values.
    Public Const SIMBOL_LESS_THAN As String = "<"
    Public Const SIMBOL_EQUAL_OR_GREATER_THAN As String = ">"
    Public Const SIMBOL_EQUAL_OR_LESS_THAN As String = "="
    Public Const SIMBOL_MIN As String = "-"
    Public Const SIMBOL_IF As String = ","
    Public Const MIN_DESCRIPTION As String = "El valor debe ser mayor a "
    Public Const MAX_DESCRIPTION As String = "El valor debe ser menor a "

    ' Format of the hours kept as text in USUARIO (HORAINI, HORAFIN) and grupos (HoraInicial, HoraFinal).
    Public Const LOCAL_TIME_FORMAT As String = "HH:mm"
    Public Const ConfigHour As String = "HH:mm"

    ' The external agenda program started from the tool bar, and the separator of its arguments.
    Public Const MENSAJES_NOMBRE As String = "Agenda"
    Public Const MENSAJES_NOMBRE_PROG As String = "Agenda.exe"
    Public Const arg_del As String = " "
End Module

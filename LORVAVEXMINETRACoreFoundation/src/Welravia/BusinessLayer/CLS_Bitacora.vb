Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects
Imports System.Windows.Forms

Namespace Welravia.BusinessLayer
    ''' <summary>
    ''' Componente que agrega registros a la bitácora de actividad de una aplicación
    ''' </summary>
    Public Class CLS_Bitacora

        ''' <summary>
        ''' Each instance creates its own data-layer object when it is constructed, and every method
        ''' below delegates to it.
        ''' </summary>
        Private m_bitacora As New DataLayer.CLS_Bitacora

        Public Property ConnectionString() As String
            Get
                Return m_bitacora.ConnectionString
            End Get
            Set(ByVal value As String)
                ' Set this before calling any method, since every call below reaches the database
                ' through this object.
                Me.m_bitacora.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Función para agregar información a la bitácora
        ''' </summary>
        ''' <param name="UserId">ID del usuario que provocó el error</param>
        ''' <param name="LogType">Tipo de bitácora del error</param>
        ''' <param name="LogMessage">Mensaje que genera el error</param>
        ''' <returns>1 Si se pudo almacenar la información en la base de datos, 0 si fallo</returns>
        Public Function PushBitacora(ByVal UserId As Integer _
                                        , ByVal LogType As CLS_BitacoraInfo.eType _
                                        , ByVal LogMessage As String _
                                        , ByVal StationName As String) As Integer
            ' The data layer's return value is passed back unchanged; the summary documents 1 for
            ' stored and 0 for failed.
            Return Me.m_bitacora.PushBitacora(UserId, LogType, LogMessage, StationName)
        End Function

        ''' <summary>
        ''' Función para agregar información a la bitácora (utiliza el nombre de la estación de trabajo del usuario actual)
        ''' </summary>
        ''' <param name="UserId">ID del usuario que provocó el error</param>
        ''' <param name="LogType">Tipo de bitácora del error</param>
        ''' <param name="LogMessage">Mensaje que genera el error</param>
        ''' <returns>1 Si se pudo almacenar la información en la base de datos, 0 si fallo</returns>
        Public Function PushBitacora(ByVal UserId As Integer _
                                        , ByVal LogType As CLS_BitacoraInfo.eType _
                                        , ByVal LogMessage As String) As Integer
            ' SystemInformation.ComputerName is the name of the machine running this code. When it
            ' runs on a server, the entry records the server's name, not the end user's
            ' workstation.
            Return Me.m_bitacora.PushBitacora(UserId, LogType, LogMessage, SystemInformation.ComputerName)
        End Function

        ''' <summary>
        ''' Procedimiento que obtiene todos los movimientos de bitácora en un rango de fechas
        ''' </summary>
        ''' <param name="InitialDate">Fecha inicial</param>
        ''' <param name="FinalDate">Fecha de término</param>
        ''' <returns>DataTable con los resultados</returns>
        Public Function GetSimpleReport(ByVal InitialDate As Date, ByVal FinalDate As Date) As DataTable
            Return Me.m_bitacora.GetSimpleReport(InitialDate, FinalDate)
        End Function

        ''' <summary>
        ''' Procedimiento que obtiene un reporte simple de la bitácora
        ''' </summary>
        ''' <param name="InitialDate">Fecha inicial</param>
        ''' <param name="FinalDate">Fecha de término</param>
        ''' <param name="UserId">ID del usuario</param>
        ''' <returns>DataTable con los resultados</returns>
        Public Function GetSimpleReport(ByVal InitialDate As Date, ByVal FinalDate As Date, ByVal UserId As String) As DataTable
            ' Here the user id is passed as text, unlike the Integer taken when writing entries,
            ' so callers must convert it.
            Return Me.m_bitacora.GetSimpleReport(InitialDate, FinalDate, UserId)
        End Function

        ''' <summary>
        ''' Función que investiga si un evento se registró en la bitácora
        ''' </summary>
        ''' <param name="InitialDate">Fecha inicial del periodo a investigar</param>
        ''' <param name="FinalDate">Fecha final del periodo a investigar</param>
        ''' <param name="TipoBitacora">Tipo de evento a localizar</param>
        ''' <returns>True si se localizó el evento, False en caso contrario</returns>
        Public Function ExisteEnBitacora(ByVal InitialDate As Date, ByVal FinalDate As Date, ByVal TipoBitacora As CLS_BitacoraInfo.eType) As Boolean
            ' Checks only whether a matching event exists; use GetBitacora to retrieve the entries
            ' themselves.
            Return Me.m_bitacora.ExisteEnBitacora(InitialDate, FinalDate, TipoBitacora)
        End Function

        ''' <summary>
        ''' Función que obtiene una lista de eventos de un determinado tipo dentro un periodo de fechas
        ''' </summary>
        ''' <param name="InitialDate">Fecha inicial del periodo a investigar</param>
        ''' <param name="FinalDate">Fecha final del periodo a investigar</param>
        ''' <param name="TipoBitacora">Tipo de evento a localizar</param>
        ''' <param name="Mensaje">Mensaje a localizar</param>
        ''' <returns>List(Of CLS_BitacoraInfo) si hubo resultados, vacío en caso contrario</returns>
        Public Function GetBitacora(ByVal InitialDate As Date _
                                    , ByVal FinalDate As Date _
                                    , ByVal TipoBitacora As CLS_BitacoraInfo.eType _
                                    , ByVal Mensaje As String) As List(Of CLS_BitacoraInfo)
            ' The summary says an empty list comes back when there are no matches, so callers
            ' should test Count rather than Nothing.
            Return Me.m_bitacora.GetBitacora(InitialDate, FinalDate, TipoBitacora, Mensaje)
        End Function

    End Class
End Namespace

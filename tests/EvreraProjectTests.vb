Imports System.Windows.Forms
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess

''' <summary>
''' EVRERA's jobs on project databases made by the project's own setup: the login (Funciones.login_ with xLogin) with
''' the schedule of the user and of his group, saved by CLS_GROUP and CLS_USUARIO; llenaTabla; SqlHelper's views.
''' </summary>
Public Class EvreraProjectTests
    ''' <summary>
    ''' Runs Accion while a timer closes every message box it shows (Mono's MessageBoxForm) and, when none is open, hands
    ''' the other open forms to Paso; returns how many message boxes it closed.
    ''' </summary>
    Friend Shared Function CerrandoAvisos(Accion As Action, Optional Paso As Action(Of List(Of Form)) = Nothing) As Integer
        Dim Avisos As Integer = 0
        Dim Reloj As New Timer With {.Interval = 200}
        AddHandler Reloj.Tick,
            Sub()
                Dim Abiertas = Application.OpenForms.Cast(Of Form)().ToList()
                Dim Aviso As Form = Abiertas.FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                If Aviso IsNot Nothing Then
                    Avisos += 1
                    Aviso.Close()
                ElseIf Paso IsNot Nothing Then
                    Paso(Abiertas)
                End If
            End Sub
        Reloj.Start()
        Try
            Accion()
        Finally
            Reloj.Stop()
        End Try
        Return Avisos
    End Function

    ' A group and a user of it, both with the given days (all or none) and hours.
    Private Shared Sub Alta(Login As String, Dias As Boolean, HoraIni As Integer, HoraFin As Integer, MinutoFin As Integer)
        Dim Grupo As New CLS_GROUP With {.Clave = Login, .Descripcion = Login}
        Dim Usuario As New CLS_USUARIO With {.Iniciales = Login, .Nombre = Login, .Login = Login, .Password = "Clave#2"}
        For Each Elemento As CLS_ELEMENTO In {Grupo, Usuario}
            With Elemento
                .Lunes = Dias : .Martes = Dias : .Miercoles = Dias : .Jueves = Dias : .Viernes = Dias : .Sabado = Dias : .Domingo = Dias
                .DiaInicio = 1 : .DiaFin = 31 : .HoraInicial = HoraIni : .HoraFinal = HoraFin : .MinutoFinal = MinutoFin
            End With
        Next
        Usuario.GroupId = Grupo.Insert()
        Usuario.InsertUser()
    End Sub

    ' Signs in through the login dialog; a refusal's message is closed and the dialog cancelled (or closed by its
    ' title bar); True where the program's start lets the user in (Program.Iniciar).
    Private Shared Function Entrar(Login As String, ByRef Avisos As Integer, Optional Cerrar As Boolean = False) As Boolean
        Dim Pulsado As Boolean = False, Entro As Boolean
        Dim Usuario As New CLS_USUARIO
        Avisos += CerrandoAvisos(
            Sub() Entro = Funciones.login_(Usuario),
            Sub(Abiertas)
                Dim Dialogo As Form = Abiertas.FirstOrDefault(Function(f) TypeOf f Is Forms.xLogin)
                If Dialogo Is Nothing Then Return
                If Not Pulsado Then
                    Pulsado = True
                    Dialogo.Controls.Find("txtLogin", True)(0).Text = Login
                    Dialogo.Controls.Find("txtPasswd", True)(0).Text = "Clave#2"
                    ' Clicked after this tick, so that the next ticks can close a refusal's message.
                    Dialogo.BeginInvoke(New Action(AddressOf CType(Dialogo.Controls.Find("bbtnOk", True)(0), Button).PerformClick))
                ElseIf Cerrar Then
                    Dialogo.Close()
                Else
                    CType(Dialogo.Controls.Find("bbtnCancelar", True)(0), Button).PerformClick()
                End If
            End Sub)
        Assert.True(Usuario.Nombre = Login, Login & " was not found")
        Return Entro AndAlso Usuario.Existe
    End Function

    ' Job: the login refuses a user outside his hours and a user whose group allows no day, and lets a user inside his
    ' hours sign in; loading and saving a user keeps his last hour.
    <Fact>
    Public Sub LoginChecksTheScheduleOfTheUserAndHisGroup()
        ProjectDatabases.Prepare("horario")
        [GLOBAL].gUsuario = New CLS_USUARIO()
        Dim Fuera As Integer = If(Now.Hour < 12, 18, 5)
        Alta("fuera", True, Fuera, Fuera, 30)
        Alta("sindias", False, 0, 23, 59)
        Alta("dentro", True, 0, 23, 59)

        Dim Avisos As Integer = 0
        Assert.False(Entrar("fuera", Avisos))
        Assert.False(Entrar("sindias", Avisos))
        Assert.False(Entrar("fuera", Avisos, Cerrar:=True))
        Assert.Equal(3, Avisos)
        Assert.True(Entrar("dentro", Avisos))
        Assert.Equal(3, Avisos)

        CLS_USUARIO.GetUsuaurioByLogin_("fuera").UpdateUser()
        Assert.Equal(Format(Fuera, "00") & ":30", SqlHelper.ExecuteScalar("SELECT HORAFIN FROM USUARIO WHERE LOGIN = 'fuera'", [GLOBAL].CONFIG.CONN_STRING_PASS))
    End Sub

    ' Job: deleting a user removes his row and his group links along with his boss links and permissions.
    <Fact>
    Public Sub DeletingAUserRemovesHisRowAndHisGroups()
        ProjectDatabases.Prepare("baja")
        [GLOBAL].gUsuario = New CLS_USUARIO()
        Alta("baja", True, 0, 23, 59)
        Dim Usuario As CLS_USUARIO = CLS_USUARIO.GetUsuaurioByLogin_("baja")
        Usuario.DeleteUser()
        Assert.Equal(0, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM USUARIO WHERE LOGIN = 'baja'", [GLOBAL].CONFIG.CONN_STRING_PASS)))
        Assert.Equal(0, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM GRUPO_USER WHERE ID_USUARIO = " & Usuario.ID, [GLOBAL].CONFIG.CONN_STRING_PASS)))
    End Sub

    ' Job: updating a position or a group rewrites the permissions of that position or group; the others keep theirs.
    <Fact>
    Public Sub UpdatingAPositionOrAGroupRewritesItsOwnPermissions()
        ProjectDatabases.Prepare("permisos")
        Dim Caja As New CLS_PUESTO With {.Clave = "CAJ", .Descripcion = "Caja"}
        Dim Ventas As New CLS_PUESTO With {.Clave = "VEN", .Descripcion = "Ventas"}
        Dim Cajeros As New CLS_GROUP With {.Clave = "CAJ", .Descripcion = "Cajeros"}
        Dim Vendedores As New CLS_GROUP With {.Clave = "VEN", .Descripcion = "Vendedores"}
        For Each Elemento As CLS_ELEMENTO In {Caja, Ventas, Cajeros, Vendedores}
            Elemento.Permisos.Sistema = "1"
            Elemento(If(Elemento Is Caja OrElse Elemento Is Cajeros, 3, 5)) = True
        Next
        Caja.Insert() : Ventas.Insert() : Cajeros.Insert() : Vendedores.Insert()

        Ventas = CLS_PUESTO.GetPuestoByClave_("VEN")
        Vendedores = CLS_GROUP.GetGroupByCode_("VEN")
        For Each Elemento As CLS_ELEMENTO In {Ventas, Vendedores}
            Elemento.Permisos.Sistema = "1"
            Elemento(6) = True
        Next
        Assert.Equal(1, Ventas.Update())
        Assert.Equal(1, Vendedores.Update())

        Dim DeCaja = CLS_PERMISOS.GetPermisosByPuestoAndSystem_(1, CLS_PUESTO.GetPuestoByClave_("CAJ").ID)
        Dim DeVentas = CLS_PERMISOS.GetPermisosByPuestoAndSystem_(1, Ventas.ID)
        Assert.Equal({True, False, False}, {DeCaja(3), DeCaja(5), DeCaja(6)})
        Assert.Equal({False, False, True}, {DeVentas(3), DeVentas(5), DeVentas(6)})
        Dim DeCajeros = CLS_PERMISOS.GetPermByGroupAndSystem_(1, CLS_GROUP.GetGroupByCode_("CAJ").ID)
        Dim DeVendedores = CLS_PERMISOS.GetPermByGroupAndSystem_(1, Vendedores.ID)
        Assert.Equal({True, False, False}, {DeCajeros(3), DeCajeros(5), DeCajeros(6)})
        Assert.Equal({False, False, True}, {DeVendedores(3), DeVendedores(5), DeVendedores(6)})
    End Sub

    ' Job: an alert saved on a machine with Spanish regional settings keeps its afternoon start and end.
    <Fact>
    Public Sub AlertIsSavedWithItsTimesUnderSpanishSettings()
        ProjectDatabases.Prepare("alertas")
        Dim Cultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-MX")
        Try
            Dim Alerta As New Controls.CLS_MENSAJE With {.Destino = 1, .Linea1 = "Junta", .FechaInicio = New Date(2024, 5, 1, 14, 5, 0), .FechaFin = New Date(2024, 5, 1, 15, 30, 0)}
            Assert.Equal(0, CerrandoAvisos(AddressOf Alerta.Save))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Cultura
        End Try
        Dim Fila As DataRow = Controls.CLS_MENSAJE.GetAllMessageByUser_(1).Rows(0)
        Assert.Equal(New Date(2024, 5, 1, 14, 5, 0), CDate(Fila("FechaInicio")))
        Assert.Equal(New Date(2024, 5, 1, 15, 30, 0), CDate(Fila("FechaFin")))
    End Sub

    ' Job: llenaTabla loads a query's rows behind its progress bar.
    <Fact>
    Public Sub LlenaTablaLoadsTheRowsOfTheQuery()
        ProjectDatabases.Prepare("llena")
        Dim Tabla As DataTable = Nothing, Activado As Form = Nothing
        ' Xvfb has no window manager to activate the shown dialog, so the test raises its activation, once a dialog and
        ' after the timer's tick.
        Dim Activar As Action(Of List(Of Form)) =
            Sub(Abiertas)
                Dim Dialogo As Form = Abiertas.FirstOrDefault(Function(f) TypeOf f Is Forms.frmLlenaTabla)
                If Dialogo Is Nothing OrElse Dialogo Is Activado Then Return
                Activado = Dialogo
                Dim OnActivated = GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Dialogo.BeginInvoke(New Action(Sub() OnActivated.Invoke(Dialogo, {EventArgs.Empty})))
            End Sub
        ' A failing query gives its connection back: with a pool of one, the next load still gets it.
        Dim Uno As String = [GLOBAL].CONFIG.SystemConnectionString & ";Max Pool Size=1;Connect Timeout=5"
        Assert.Equal(1, CerrandoAvisos(Sub() Funciones.llenaTabla_("SELECT Nombre FROM NoExiste", Uno), Activar))
        Assert.Equal(0, CerrandoAvisos(Sub() Tabla = Funciones.llenaTabla_("SELECT Tipo_Plant, Nombre FROM dtic_sec_tpl WHERE Tipo_Plant < 3", Uno), Activar))
        Assert.Equal({"classic", "InternalBook"}, Tabla.Rows.Cast(Of DataRow)().Select(Function(r) r("Nombre").ToString()).OrderBy(Function(n) n).ToArray())
    End Sub

    ' Job: SqlHelper creates a view, alters it when it exists, selects its rows and drops it.
    <Fact>
    Public Sub ViewIsCreatedAlteredSelectedAndDropped()
        ProjectDatabases.Prepare("vistas")
        Assert.True(SqlHelper.CreateView("uvw_Plantillas", "SELECT Nombre FROM dtic_sec_tpl"))
        Assert.Equal(5, SqlHelper.SelectView("uvw_Plantillas").Rows.Count)
        Assert.True(SqlHelper.CreateView("uvw_Plantillas", "SELECT Nombre FROM dtic_sec_tpl WHERE Tipo_Plant = 1"))
        Assert.Equal("classic", SqlHelper.SelectView("uvw_Plantillas").Rows(0)("Nombre"))
        Assert.True(SqlHelper.DropView("uvw_Plantillas"))
        Assert.Null(SqlHelper.SelectView("uvw_Plantillas"))
    End Sub
End Class

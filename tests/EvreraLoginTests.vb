Imports System.Windows.Forms
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess

''' <summary>
''' The login (Funciones.login_ with xLogin) on project databases made by the project's own setup: the schedule of
''' the user and of his group, saved by CLS_GROUP and CLS_USUARIO.
''' </summary>
Public Class EvreraLoginTests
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

    ' Signs in through the login dialog; a refusal's message is closed and the dialog cancelled.
    Private Shared Function Entrar(Login As String, ByRef Avisos As Integer) As Boolean
        Dim Pulsado As Boolean = False, Vistos As Integer = 0
        Dim Llenar As New Timer With {.Interval = 200}
        AddHandler Llenar.Tick,
            Sub()
                Dim Abiertas = Application.OpenForms.Cast(Of Form)().ToList()
                Dim Aviso As Form = Abiertas.FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                Dim Dialogo As Form = Abiertas.FirstOrDefault(Function(f) TypeOf f Is Forms.xLogin)
                If Aviso IsNot Nothing Then
                    Vistos += 1
                    Aviso.Close()
                ElseIf Dialogo IsNot Nothing AndAlso Not Pulsado Then
                    Pulsado = True
                    Dialogo.Controls.Find("txtLogin", True)(0).Text = Login
                    Dialogo.Controls.Find("txtPasswd", True)(0).Text = "Clave#2"
                    ' Clicked after this tick, so that the next ticks can close a refusal's message.
                    Dialogo.BeginInvoke(New Action(AddressOf CType(Dialogo.Controls.Find("bbtnOk", True)(0), Button).PerformClick))
                ElseIf Dialogo IsNot Nothing Then
                    Llenar.Stop()
                    CType(Dialogo.Controls.Find("bbtnCancelar", True)(0), Button).PerformClick()
                End If
            End Sub
        Llenar.Start()
        Dim Usuario As New CLS_USUARIO
        Dim Entro As Boolean = Funciones.login_(Usuario)
        Llenar.Stop()
        Avisos += Vistos
        Assert.True(Usuario.Existe, Login & " was not found")
        Return Entro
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
        Assert.Equal(2, Avisos)
        Assert.True(Entrar("dentro", Avisos))
        Assert.Equal(2, Avisos)

        CLS_USUARIO.GetUsuaurioByLogin_("fuera").UpdateUser()
        Assert.Equal(Format(Fuera, "00") & ":30", SqlHelper.ExecuteScalar("SELECT HORAFIN FROM USUARIO WHERE LOGIN = 'fuera'", [GLOBAL].CONFIG.CONN_STRING_PASS))
    End Sub
End Class

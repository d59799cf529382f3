Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.Controls
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.BusinessLayer

''' <summary>
''' The main window: the tool bar control and the menu the user may open.
''' </summary>
Public Class FRM_Principal
    Inherits Form

    Public ReadOnly Herramientas As CTRL_TOOLHERRAMIENTAS
    Public ReadOnly MenuPrincipal As New MenuStrip()

    Public Sub New(ByVal Usuario As CLS_USUARIO)
        Me.Text = String.Format("LORVAVEX MINETRA - {0} ({1})", Usuario.Nombre, [GLOBAL].CONFIG.Ambiente)
        Me.WindowState = FormWindowState.Maximized
        Me.IsMdiContainer = True

        Herramientas = New CTRL_TOOLHERRAMIENTAS(Usuario, Me)
        Herramientas.Dock = DockStyle.Top

        Dim Opciones As New ToolStripMenuItem("Menú")
        ' Each row of the user's menu becomes one item, captioned with its trimmed "mendes" text
        ' and tagged with its "id" value; with no rows, "Menú" opens an empty drop-down.
        For Each Fila As DataRow In New CLS_MENU([GLOBAL].CONFIG.WelraviaConnectionString).GetMenuForUser(Usuario).Rows
            Opciones.DropDownItems.Add(New ToolStripMenuItem(Fila("mendes").ToString().Trim()) With {.Tag = Fila("id")})
        Next
        MenuPrincipal.Items.Add(Opciones)
        ' MainMenuStrip names the strip that the menus of MDI child windows merge into.
        Me.MainMenuStrip = MenuPrincipal

        ' The menu strip is added after the tool bar, so with both docked Top it takes the top
        ' edge first and sits above the tool bar.
        Me.Controls.Add(Herramientas)
        Me.Controls.Add(MenuPrincipal)
    End Sub
End Class

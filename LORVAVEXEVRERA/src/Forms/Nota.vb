' Shows a popup next to a target control on another form, and lets the user view and edit a text
' note stored in SYS_NOTES under the host form's name and the control's name plus an optional
' index. On load the popup places itself beside the control, fills a DataSet with every note for
' that host form, sets a two-column primary key and looks up the existing note. Saving adds or
' edits the row in memory and then disposes the form. The Disposed handler then writes the table
' back through the data adapter. The shared ExisteNota_ checks for a note by querying the database
' directly.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Classes
Imports System.Windows.Forms

Namespace Forms
Partial Public Class Nota

    ''' <summary>
    ''' Target control: its position places the popup, and its form and name form the note key.
    ''' </summary>
    Private Foco As Control
    Private xUsuario As CLS_USUARIO
    ''' <summary>
    ''' Appended to the control name so one control can hold several notes; for example,
    ''' "Txt_Cliente" with index "3" gives the key "Txt_Cliente3".
    ''' </summary>
    Private Str_Index As String = String.Empty
    Dim XIdForm As String
    Dim XIdControl As String
    Private Obj_DAT As CLS_SQL_DATA
    Private Obj_Ds As DataSet
    ''' <summary>
    ''' Set by Obtener_Texto when a row is found; Button2_Click uses it to choose between adding a
    ''' row and editing one.
    ''' </summary>
    Private Existe As Boolean = False
    ''' <summary>
    ''' Shown at load before the lookup, so a stored note replaces it.
    ''' </summary>
    Private Str_Msg As String = String.Empty

#Region "CONSTRUCTOR"
    Public Sub New(ByVal ctrl As Control)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Foco = ctrl
        Me.ShowInTaskbar = False
        'Add any initialization after the InitializeComponent() call.
    End Sub
    Public Sub New(ByVal ctrl As Control, ByVal xusr As CLS_USUARIO)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Foco = ctrl
        xUsuario = xusr
        Me.ShowInTaskbar = False
        'Add any initialization after the InitializeComponent() call.
    End Sub
    Public Sub New(ByVal ctrl As Control, ByVal xusr As CLS_USUARIO, ByVal idx As String)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Foco = ctrl
        Str_Index = idx
        xUsuario = xusr
        Me.ShowInTaskbar = False
        'Add any initialization after the InitializeComponent() call.
    End Sub
    Public Sub New(ByVal ctrl As Control, ByVal msg As String)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Foco = ctrl
        Txt_Nota.Text = msg
        Str_Msg = msg
        Me.ShowInTaskbar = False
        'Add any initialization after the InitializeComponent() call.
    End Sub
#End Region

#Region "EVENTOS FORMULARIO"


    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Closes without touching the table, but Actualizar_Datos still runs on Disposed.
        Me.Dispose(True)
    End Sub

    Private Sub Nota_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim C(1) As DataColumn
        Dim PReq As New Point
        Dim PX As Integer
        Dim PY As Integer

        Dim Frm As Windows.Forms.Form

        Frm = Foco.FindForm

        PX = Frm.Location.X
        PY = Frm.Location.Y


        ' Gives the control's offset inside its form; adding the form's screen location turns it
        ' into screen coordinates.
        PReq = find_Location_global_(Foco)


        PReq.X = PReq.X + PX
        ' Lifts the popup by half its height, less 5. With the form at (100,200), the control at
        ' (30,40) and a height of 100, the result is X=130 and Y=40+(200-50+5)=195.
        PReq.Y = PReq.Y + (PY - Me.Height / 2 + 5)

        ' Manual placement is needed for the Location set below to take effect.
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = PReq


        Obj_DAT = New CLS_SQL_DATA([GLOBAL].CONFIG.CONN_STRING_PASS)
        Obj_Ds = New DataSet("NOTES")
        ' Loads all notes of the host form, with single quotes doubled for the SQL literal.
        Obj_DAT.SetDataAdapter_("SELECT * FROM SYS_NOTES WHERE FORMNAME='" & Frm.Name.Replace("'", "''") & "'")
        Obj_DAT.DataAdapter.Fill(Obj_Ds, "SYS_NOTES")
        With Obj_Ds
            If Obj_Ds.Tables.Count > 0 Then
                C(0) = Obj_Ds.Tables("SYS_NOTES").Columns("FORMNAME")
                C(1) = Obj_Ds.Tables("SYS_NOTES").Columns("ID_CONTROL")

                ' The composite key lets Rows.Find look up a row by form name and control id.
                Obj_Ds.Tables("SYS_NOTES").PrimaryKey = C
            End If
            Txt_Nota.Text = Str_Msg
            XIdForm = Foco.FindForm.Name
            ' These keys are kept for the save path.
            XIdControl = Foco.Name + Str_Index

            Call Obtener_Texto()

            If xUsuario IsNot Nothing Then
                Dim Nivel As Integer = xUsuario.Nivel
            End If

        End With

    End Sub

#End Region

#Region "OBTENER_Y_GRABAR_DATOS_USUARIO"

    ''' <summary>
    ''' Recursively sums each ancestor's Location until the parent is the form itself, giving the
    ''' position relative to the form. On an exception it shows a message and returns an empty
    ''' Point.
    ''' </summary>
    Private Function find_Location_global_(ByVal ctrl As System.Windows.Forms.Control) As Point
        Dim Cloc As New Point
        Try

            If ctrl.Parent.Name = ctrl.FindForm.Name Then
                Return ctrl.Location
            End If
            Cloc = find_Location_global_(ctrl.Parent)
            Cloc.X = Cloc.X + ctrl.Location.X
            Cloc.Y = Cloc.Y + ctrl.Location.Y

            Return Cloc
        Catch ex As Exception
            MessageBox.Show("ERROR @05022007 [ " & ex.Message)
        End Try
    End Function


    Private Sub Obtener_Texto()
        Try
            Dim PrKey(1) As String
            Dim DR As DataRow

            PrKey(0) = Foco.FindForm.Name.Trim
            PrKey(1) = Foco.Name.Trim + Str_Index

            ' Returns Nothing when no note exists; the text box then keeps the initial message.
            DR = Obj_Ds.Tables("SYS_NOTES").Rows.Find(PrKey)

            If DR IsNot Nothing Then
                Txt_Nota.Text = DR.Item("NOTE").ToString()
                Existe = True
            End If

        Catch ex As Exception
            MessageBox.Show("ERROR @01012007 [ " & ex.Message)
        End Try

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            Dim DR As DataRow
            Dim PrKey(1) As String


            ' A new row is added only when the load found none, so the key is not duplicated.
            If Not Existe Then
                DR = Obj_Ds.Tables("SYS_NOTES").NewRow
                DR("FORMNAME") = XIdForm
                DR("ID_CONTROL") = XIdControl
                DR("NOTE") = Txt_Nota.Text.Trim()
                Obj_Ds.Tables("SYS_NOTES").Rows.Add(DR)

            Else
                PrKey(0) = XIdForm
                PrKey(1) = XIdControl

                DR = Obj_Ds.Tables("SYS_NOTES").Rows.Find(PrKey)
                DR.Item("NOTE") = Txt_Nota.Text.Trim()

            End If
            Txt_Nota.Focus()
            ' Disposing raises Disposed, which is what saves the change to the database.
            Me.Dispose(True)

        Catch ex As Exception
            MessageBox.Show("Error en [01012007] " + ex.Message)
        End Try

    End Sub

    Private Sub Actualizar_Datos(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try

            ' Sends the pending insert or update. AcceptChanges then marks the rows unchanged. On
            ' failure only a message is shown.
            Obj_DAT.DataAdapter.Update(Obj_Ds.Tables("SYS_NOTES"))
            Obj_Ds.Tables("SYS_NOTES").AcceptChanges()
        Catch ex As Exception
            MessageBox.Show("Error al actualizar nota [06042007] " + ex.Message)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Answers without opening the form: it returns True only when a matching row has a non-empty
    ''' NOTE. Any exception yields False.
    ''' </summary>
    Public Shared Function ExisteNota_(ByVal xControl As Control, ByVal xIndex As String) As Boolean
        Try
            Dim PrKey(1) As String
            PrKey(0) = xControl.FindForm.Name.Trim()
            PrKey(1) = xControl.Name.Trim() + xIndex
            Dim OBJDT As New CLS_SQL_DATA
            OBJDT.SetConnection_([GLOBAL].CONFIG.CONN_STRING_PASS)
            OBJDT.SetDataAdapter_("SELECT * FROM SYS_NOTES WHERE FORMNAME='" & PrKey(0).Replace("'", "''") & "' AND ID_CONTROL='" & PrKey(1).Replace("'", "''") & "'")
            Dim Ds As New DataSet()
            OBJDT.DataAdapter.Fill(Ds)
            If Ds IsNot Nothing Then
                If Ds.Tables(0).Rows.Count > 0 Then
                    If Ds.Tables(0).Rows(0).Item("NOTE") <> String.Empty Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

#End Region

End Class
End Namespace

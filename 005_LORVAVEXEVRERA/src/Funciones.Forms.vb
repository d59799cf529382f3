Partial Public NotInheritable Class Funciones

    '''<summary>
    ''' Abre el formulario con el archivo de ayuda del control 
    ''' </summary>
    ''' <param name="xcontrol"></param>
    ''' <remarks></remarks>
    Public Shared Sub ayudaF1_(ByVal xcontrol As Control)
        Dim Form As New Forms.AyudaF1([GLOBAL].CONFIG.PATH_STRING, xcontrol)
        Form.ShowDialog()
        Form.Dispose()
    End Sub
    '''<summary>
    ''' Abre el formulario con el archivo de ayuda del control 
    ''' </summary>
    ''' <param name="xcontrol">Control en el cual está la ayuda</param>
    ''' <param name="xuser">Usuario logeado</param>
    ''' <remarks></remarks>
    Public Shared Sub ayudaF1_(ByVal xcontrol As Control, ByVal xuser As Classes.CLS_USUARIO)
        ayudaF1_(xcontrol, xuser, String.Empty)
    End Sub


    '''<summary>
    ''' Abre el formulario con el archivo de ayuda del control 
    ''' </summary>
    ''' <param name="xcontrol">Control en el cual está la ayuda</param>
    ''' <param name="xuser">Usuario logeado</param>
    ''' <param name="xindex">Campo índice de la ayuda</param>
    ''' <remarks></remarks>
    Public Shared Sub ayudaF1_(ByVal xcontrol As Control, ByVal xuser As Classes.CLS_USUARIO, ByVal xindex As String)
        Dim Form As New Forms.AyudaF1([GLOBAL].CONFIG.PATH_STRING, xcontrol, xindex, xuser)
        Form.ShowDialog()
        Form.Dispose()
    End Sub

    Public Shared Sub ayudaF1_(ByVal xcontrol As Control, ByVal cmsg As String)
        Dim Form As New Forms.AyudaF1(xcontrol, cmsg)
        Form.ShowDialog()
        Form.Dispose()
    End Sub


    Public Shared Sub Nota_(ByVal xcontrol As Control)
        Dim Form As New Forms.Nota(xcontrol)
        Form.ShowDialog()
        Form.Dispose()
    End Sub

    Public Shared Sub Nota_(ByVal xcontrol As Control, ByVal xuser As Classes.CLS_USUARIO)
        Nota_(xcontrol, xuser, String.Empty)
    End Sub

    Public Shared Sub Nota_(ByVal xcontrol As Control, ByVal xuser As Classes.CLS_USUARIO, ByVal xindex As String)
        Dim Form As New Forms.Nota(xcontrol, xuser, xindex)
        Form.ShowDialog()
        Form.Dispose()
    End Sub


    Public Shared Sub Nota_(ByVal xcontrol As Control, ByVal cmsg As String)
        Dim Form As New Forms.Nota(xcontrol, cmsg)
        Form.ShowDialog()
        Form.Dispose()
    End Sub

    ''' <summary>
    ''' Abre el formulario con la tabla de ayuda para los textbox 
    ''' </summary>
    ''' <param name="dt">DataTable con la información que se va a mostrar</param>
    ''' <param name="Filtro">Valor a buscar en el formulario</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ayudaF4_(ByVal dt As DataTable, ByVal Filtro As String, ByVal Titulo As String, _
                                         ByVal Campo1 As String, ByVal Titulo1 As String, _
                                         Optional ByVal Campo2 As String = "", Optional ByVal Titulo2 As String = "", _
                                         Optional ByVal Campo3 As String = "", Optional ByVal Titulo3 As String = "") As DataRow
        Dim form_ As Forms.ayuda

        Try
            Dim xrows As DataRow = Nothing

            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    form_ = New Forms.ayuda
                    form_.DataSource = dt
                    form_.Filtro = Filtro
                    form_.Caption = Titulo
                    form_.Campo1 = Campo1
                    form_.Campo2 = Campo2
                    form_.Campo3 = Campo3
                    form_.Titulo1 = Titulo1
                    form_.Titulo2 = Titulo2
                    form_.Titulo3 = Titulo3
                    form_.ShowDialog()

                    xrows = form_.SelectedRow
                Else
                    MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            Return xrows
        Catch ex As Exception
            MessageBox.Show("Error: " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Abre el formulario con la tabla de ayuda para los textbox 
    ''' </summary>
    ''' <param name="Descripcion">Descripcion de la forma de ayuda</param>
    ''' <param name="TablaAyuda">DataTable con la información que se va a mostrar</param>
    ''' <param name="PalabraFiltro">Valor a buscar en el formulario</param>
    ''' <param name="Columna1">Campo que se va a mostrar en la columna 1 del grid de la ayuda</param>
    ''' <param name="TituloColumna1">Descripcion de la ColumnaId1 del grid de la ayuda</param>
    ''' <param name="Columna2">Campo que se va a mostrar en la columna 2 del grid de la ayuda</param>
    ''' <param name="TituloColumna2">Descripcion de la ColumnaId2 del grid de la ayuda</param>
    ''' <param name="Columna3">Campo que se va a mostrar en la columna 3 del grid de la ayuda</param>
    ''' <param name="TituloColumna3">Descripcion de la ColumnaId3 del grid de la ayuda</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ayuda_F4(ByVal Descripcion As String, ByVal TablaAyuda As DataTable, ByVal PalabraFiltro As String, ByVal Columna1 As String, ByVal TituloColumna1 As String, Optional ByVal Columna2 As String = "", Optional ByVal TituloColumna2 As String = "", Optional ByVal Columna3 As String = "", Optional ByVal TituloColumna3 As String = "") As DataRow
        Dim AyudaF4 As Forms.AyudaF4
        Try

            Dim xrows As DataRow = Nothing

            If Not TablaAyuda Is Nothing Then
                If TablaAyuda.Rows.Count > 0 Then
                    AyudaF4 = New Forms.AyudaF4(TablaAyuda, PalabraFiltro, Columna1, TituloColumna1, Columna2, TituloColumna2, Columna3, TituloColumna3)
                    AyudaF4.Text = Descripcion
                    AyudaF4.ShowDialog()

                    xrows = AyudaF4.RowSelected
                Else
                    MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            Return xrows
        Catch ex As Exception
            MessageBox.Show("Error: " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Abre el formulario con la tabla de ayuda para los textbox 
    ''' </summary>
    ''' <param name="dt">DataTable con la información que se va a mostrar</param>
    ''' <param name="Filtro">Valor a buscar en el formulario</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ayudaF4x_(ByVal dt As DataTable, ByVal Filtro As String, ByVal Titulo As String, _
                                         ByVal Campo1 As String, ByVal Titulo1 As String, _
                                         Optional ByVal Campo2 As String = "", Optional ByVal Titulo2 As String = "", _
                                         Optional ByVal Campo3 As String = "", Optional ByVal Titulo3 As String = "", _
                                         Optional ByVal Campo4 As String = "", Optional ByVal Titulo4 As String = "") As DataRow

        Dim xdt As DataTable
        Dim xrow As DataRow
        Dim xrows As DataRow = Nothing
        Dim form_ As Forms.ayudaF4x
        xrow = Nothing

        Try

            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    xdt = dt.Clone
                    For Each cl As DataColumn In xdt.Columns
                        If Not cl.DataType.Equals(Type.GetType("System.String")) Then
                            cl.DataType = Type.GetType("System.String")
                        End If
                    Next
                    For Each row2 As DataRow In dt.Rows
                        xrow = row2
                        xdt.ImportRow(row2)
                    Next

                    form_ = New Forms.ayudaF4x

                    form_.DataSource = xdt
                    form_.Filtro = Filtro
                    form_.Caption = Titulo
                    form_.Campo1 = Campo1
                    form_.Campo2 = Campo2
                    form_.Campo3 = Campo3
                    form_.Campo4 = Campo4
                    form_.Titulo1 = Titulo1
                    form_.Titulo2 = Titulo2
                    form_.Titulo3 = Titulo3
                    form_.Titulo4 = Titulo4
                    form_.ShowDialog()


                    xrow = form_.SelectedRow
                Else
                    MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If


            xrows = xrow
        Catch ex As Exception
            MessageBox.Show("Error: " + ex.Message)
        End Try
        Return xrows

    End Function

    ''' <summary>
    ''' Abre el formulario con la tabla ayudaF4x para la lista de selección  
    ''' </summary>
    ''' <param name="dt">DataTable con la información que se va a mostrar</param>
    ''' <param name="Filtro">Valor a buscar en el formulario</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ayudaF4x__CxC(ByVal dt As DataTable, ByVal Filtro As String, ByVal Titulo As String, _
                                     ByVal btnFactura As Boolean, _
                                     ByVal Campo1 As String, ByVal Titulo1 As String, _
                                     Optional ByVal Campo2 As String = "", Optional ByVal Titulo2 As String = "", _
                                     Optional ByVal Campo3 As String = "", Optional ByVal Titulo3 As String = "", _
                                     Optional ByVal Campo4 As String = "", Optional ByVal Titulo4 As String = "", _
                                     Optional ByVal Campo5 As String = "", Optional ByVal Titulo5 As String = "", _
                                     Optional ByVal Campo6 As String = "", Optional ByVal Titulo6 As String = "") As DataRow

        Dim xdt As DataTable
        Dim xrow As DataRow
        Dim xrows As DataRow = Nothing
        Dim form_ As Forms.ayudaF4x__CxC
        xrow = Nothing

        Try

            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    xdt = dt.Clone
                    For Each cl As DataColumn In xdt.Columns
                        If Not cl.DataType.Equals(Type.GetType("System.String")) Then
                            cl.DataType = Type.GetType("System.String")
                        End If
                    Next
                    For Each row2 As DataRow In dt.Rows
                        xrow = row2
                        xdt.ImportRow(row2)
                    Next

                    form_ = New Forms.ayudaF4x__CxC

                    form_.DataSource = xdt
                    form_.Filtro = Filtro
                    form_.Caption = Titulo
                    form_.Campo1 = Campo1
                    form_.Campo2 = Campo2
                    form_.Campo3 = Campo3
                    form_.Campo4 = Campo4
                    form_.Campo5 = Campo5
                    form_.Campo6 = Campo6
                    form_.Titulo1 = Titulo1
                    form_.Titulo2 = Titulo2
                    form_.Titulo3 = Titulo3
                    form_.Titulo4 = Titulo4
                    form_.Titulo5 = Titulo5
                    form_.Titulo6 = Titulo6
                    form_.btnFactura = btnFactura
                    form_.ShowDialog()


                    xrow = form_.SelectedRow
                Else
                    MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If


            xrows = xrow
        Catch ex As Exception
            MessageBox.Show("Error: " + ex.Message)
        End Try
        Return xrows

    End Function


    ''' <summary>
    ''' Abre el formulario con la tabla de ayuda para la relacion de facturas, pagos, y moneda
    ''' de una cuenta contable  en un rango de fechas específico 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function frmPagosAfacturas(ByVal CveCtaContable As String, Referencia As String, ByVal Saldo As String, FhaCorte As Date, ByVal lEsconderVentanaVacia As Boolean) As Boolean
        Try
            Dim form_ As New Forms.frmPagosAfactura

            form_.CveCtaContable = CveCtaContable
            form_.Referencia = Referencia
            form_.Saldo = Saldo
            form_.FhaCorte = FhaCorte
            form_.lEsconderVentanaVacia = True

            form_.ShowDialog()
            frmPagosAfacturas = True
        Catch ex As Exception
            MessageBox.Show("Error: " + ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Abre la tabla de ayuda múltiple de valores y devuelve un arreglo con los valores seleccionados
    ''' </summary>
    ''' <param name="dt">Datatable que será mostrado en la pantalla</param>
    ''' <param name="Display">Columna que se mostrará en el texto del botón después de la selección</param>
    ''' <param name="Value">Columna que se guardará en el arreglo de datos</param>
    ''' <returns>Devuelve un arreglo de datos</returns>
    ''' <remarks></remarks>
    Public Shared Function ayudaMultiple_(ByVal dt As DataTable, ByVal Display As String, ByVal Value As String) As Array
        Try
            Dim ayudaM As New Forms.ayudaMultiple

            ayudaM.DataSource = dt
            ayudaM.Display = Display
            ayudaM.Valor = Value
            ayudaM.ShowDialog()

            ayudaMultiple_ = ayudaM.Valores
        Catch ex As Exception
            MessageBox.Show("Error: " + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Abre la tabla de ayuda múltiple y devuelve un arreglo con los valores seleccionados 
    ''' </summary>
    ''' <param name="dt">DataTable con la información que se va a mostrar</param>
    ''' <param name="Filtro">Valor a buscar en el formulario</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ayudaMultiplex_(ByVal dt As DataTable, ByVal Filtro As String, ByVal Titulo As String, _
                                         ByVal Campo1 As String, ByVal Titulo1 As String, _
                                         Optional ByVal Campo2 As String = "", Optional ByVal Titulo2 As String = "", _
                                         Optional ByVal Campo3 As String = "", Optional ByVal Titulo3 As String = "", _
                                         Optional ByVal Campo4 As String = "", Optional ByVal Titulo4 As String = "") As String
        Dim ayudaM As Forms.ayudaMultiplex = Nothing
        ayudaMultiplex_ = String.Empty

        Try
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    ayudaM = New Forms.ayudaMultiplex
                    ayudaM.DataSource = dt
                    ayudaM.Seleccion = Filtro
                    ayudaM.Caption = Titulo
                    ayudaM.Campo1 = Campo1
                    ayudaM.Campo2 = Campo2
                    ayudaM.Campo3 = Campo3
                    ayudaM.Campo4 = Campo4
                    ayudaM.Titulo1 = Titulo1
                    ayudaM.Titulo2 = Titulo2
                    ayudaM.Titulo3 = Titulo3
                    ayudaM.Titulo4 = Titulo4
                    ayudaM.TopMost = True
                    ayudaM.ShowDialog()
                Else
                    MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No se encontraron datos.", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            If ayudaM IsNot Nothing Then
                ayudaMultiplex_ = ayudaM.Seleccion.Trim
            End If
        Catch ex As Exception
            MessageBox.Show("Error: " + ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Crea un datatable a partir de un query 
    ''' </summary>
    ''' <param name="Query">Texto SQL</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function llenaTabla_(ByVal Query As String, ByVal ConnString As String) As DataTable
        Dim frm As Forms.frmLlenaTabla
        Try
            frm = New Forms.frmLlenaTabla(Query, ConnString)
            frm.ShowDialog()
            llenaTabla_ = frm.Tabla
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.TargetSite.Name & vbTab & ex.Message, "Noooooo!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    Public Shared Sub Shortcuts_(ByVal keys() As String, ByVal desc() As String)
        Dim frm As Forms.Teclas = Nothing
        Try
            frm = New Forms.Teclas(keys, desc)
            frm.ShowDialog()
        Catch ex As Exception
        Finally
            frm.Dispose()
        End Try
    End Sub

    Public Shared Sub Mensajes_(ByVal USUARIO As Classes.CLS_USUARIO)
        Dim frm As Forms.Mensajes = Nothing
        Try
            frm = New Forms.Mensajes(USUARIO)
            frm.ShowDialog()
        Catch ex As Exception
        Finally
            frm.Dispose()
        End Try
    End Sub

    Public Shared Function CheckNewMessage_(ByVal nUsrId As String) As Integer
        Dim sQry As String = String.Format("SELECT COUNT([nUsrId]) AS TotalMessages FROM [TBL_MENSAJE_SISTEMA] WHERE [nUsrId]={0}", nUsrId)
        CheckNewMessage_ = DataAccess.SqlHelper.ExecuteScalar(sQry, [GLOBAL].CONFIG.PassConnectionString)
    End Function

    Public Shared Function CheckNewBanderas_(ByVal nUsrId As String) As DataTable
        Dim sQry As String = "{0}:{1}:{2}"
        Dim sTime As String = String.Format(sQry, Format(Date.Now.TimeOfDay.Hours, "00"), Format(Date.Now.TimeOfDay.Minutes, "00"), Format(Date.Now.TimeOfDay.Seconds, "00"))
        Dim sQryA As String = String.Format("SELECT [nUsrId],[Fecha],[Hora],[Mensaje],[tipo],[Equipo],[Usr_SO] FROM [TBL_MENSAJE_SISTEMA] WHERE [nUsrId]={0} AND [Fecha]='{1}' AND [Hora]<='{2}'", nUsrId, Format(Date.Now, "dd/MM/yyyy"), sTime)

        Dim dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(sQryA, [GLOBAL].CONFIG.PassConnectionString)
        CheckNewBanderas_ = dt
    End Function

    Public Shared Function Calculadora_(ByVal sender As Object) As Integer
        Dim f As Forms.Calculadora = Nothing
        Try
            f = New Forms.Calculadora
            f.Calcula_(sender)

            Calculadora_ = 0
        Catch ex As Exception
            Calculadora_ = -1
        Finally
            f.Dispose()
        End Try
    End Function

    Public Shared Sub Calculadora_()
        Dim frm As Forms.Calculadora = Nothing
        Try
            frm = New Forms.Calculadora
            frm.ShowDialog()
        Catch ex As Exception
        Finally
            frm.Dispose()
        End Try
    End Sub

    Public Shared Function Calendario_(ByVal sender As Object) As Integer
        Dim f As Forms.Calendario = Nothing
        Try
            f = New Forms.Calendario
            f.Fecha_(sender)

            Calendario_ = 0
        Catch ex As Exception
            Calendario_ = -1
        Finally
            f.Dispose()
        End Try
    End Function

    Public Shared Sub Calendario_()
        Dim frm As Forms.Calendario = Nothing
        Try
            frm = New Forms.Calendario
            frm.ShowDialog()
        Catch ex As Exception
        Finally
            frm.Dispose()
        End Try
    End Sub

    Public Shared Sub Agenda_()
        Dim frm As Forms.Agenda = Nothing
        Try
            frm = New Forms.Agenda
            frm.ShowDialog()
        Catch ex As Exception
        Finally
            frm.Dispose()
        End Try
    End Sub

    Public Shared Function ChPass_(ByRef xUsr As Classes.CLS_USUARIO) As Boolean
        Dim frm As New Forms.ChPass(xUsr)
        Try
            frm.ShowDialog()
        Catch ex As Exception
        Finally
            frm.Dispose()
        End Try
    End Function

    Public Shared Function ChPass_(ByRef xUsr As Classes.CLS_USUARIO, ByVal formPermisivos As Object) As Boolean
        Dim frm As New Forms.ChPass(xUsr, formPermisivos)
        Try
            frm.ShowDialog()
        Catch ex As Exception
        Finally
            frm.Dispose()
        End Try
    End Function

    Public Shared Sub Teclas_(ByVal Sender As Object, ByVal e As KeyEventArgs, Optional ByVal USUARIO As Classes.CLS_USUARIO = Nothing)
        Try
            '// calculadora 
            If e.KeyCode = Keys.S And e.Alt Then
                Calculadora_(Sender)
            ElseIf e.KeyCode = Keys.D And e.Alt Then
                '// agenda 
                Agenda_()
            ElseIf e.KeyCode = Keys.C And e.Alt Then
                '// calendario 
                Calendario_(Sender)
            ElseIf e.KeyCode = Keys.M And e.Alt Then
                '// mensajeria interna 
                If Not USUARIO Is Nothing Then
                    Mensajes_(USUARIO)
                End If
            ElseIf e.KeyCode = Keys.L And e.Alt Then
                '// cambiar contraseña 
                If Not USUARIO Is Nothing Then
                    ChPass_(USUARIO)
                End If
            ElseIf e.KeyCode = Keys.P And e.Alt Then
                '// popups 
                Dim p As New Forms.Preguntas
                p.userInitials = USUARIO.Iniciales
                p.userName = USUARIO.Nombre
                p.userLevel = USUARIO.Nivel
                p.ShowDialog()
            End If


        Catch
        End Try
    End Sub

    Public Shared Function Teclas1_(ByVal Sender As Object, ByVal e As KeyEventArgs, Optional ByVal USUARIO As Classes.CLS_USUARIO = Nothing) As Integer
        Dim mns As Integer = 0
        Try
            '// calculadora 
            If e.KeyCode = Keys.S And e.Alt Then
                Calculadora_(Sender)
            ElseIf e.KeyCode = Keys.D And e.Alt Then
                '// agenda 
                Agenda_()
            ElseIf e.KeyCode = Keys.C And e.Alt Then
                '// calendario 
                Calendario_(Sender)
            ElseIf e.KeyCode = Keys.M And e.Alt Then
                '// mensajeria interna 
                If Not USUARIO Is Nothing Then
                    Mensajes_(USUARIO)
                    mns = 1
                End If
            ElseIf e.KeyCode = Keys.L And e.Alt Then
                '// cambiar contraseña 
                If Not USUARIO Is Nothing Then
                    ChPass_(USUARIO)
                End If
            ElseIf e.KeyCode = Keys.P And e.Alt Then
                '// popups 
                Dim p As New Forms.Preguntas
                p.userInitials = USUARIO.Iniciales
                p.userName = USUARIO.Nombre
                p.userLevel = USUARIO.Nivel
                p.ShowDialog()
            End If

        Catch
        End Try

        Teclas1_ = mns
    End Function

End Class

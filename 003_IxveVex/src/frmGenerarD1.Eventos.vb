' Handlers of frmGenerarD1 that no file held: the date boxes and pickers, the route and
' transformer-centre look-ups, the customer loader, the timer that shows "Cargando Datos", the
' check of billed periods and the grid's colours by it.
Partial Public Class frmGenerarD1
    Inherits System.Windows.Forms.Form

    Private Sub TxtDesde_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtDesde.KeyPress
        Try
            ' Enter moves on to the end date; only digits, "/" and backspace reach the box.
            If Asc(e.KeyChar) = 13 Then
                TxtHasta.Focus()
                TxtHasta.SelectionStart = 0
                TxtHasta.SelectionLength = TxtHasta.Text.Length
                e.Handled = True
            ElseIf e.KeyChar = "/" Then
                Exit Sub
            ElseIf compruebaNumero(Asc(e.KeyChar)) = 0 Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub TxtHasta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtHasta.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                ToolBar.Focus()
                Visualizar.Select()
                e.Handled = True
            ElseIf e.KeyChar = "/" Then
                Exit Sub
            ElseIf compruebaNumero(Asc(e.KeyChar)) = 0 Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' The start-date twin of TxtHasta_Leave: normalises the text, copies it to DTPDesde and
    ''' fecha1, then filters the grid.
    ''' </summary>
    Private Sub TxtDesde_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtDesde.Leave
        If ini = False Then Exit Sub
        Try
            If TxtDesde.Text <> "" Then
                If IsDate(TxtDesde.Text) Then
                    TxtDesde.Text = Format(CDate(TxtDesde.Text), "dd/MM/yyyy")
                    DTPDesde.Text = TxtDesde.Text
                    If Format(CType(TxtDesde.Text, Date), "dd/MM/yyyy") <> Format(fecha1, "dd/MM/yyyy") Then fecha1 = TxtDesde.Text
                Else
                    MsgBox("La Fecha no es correcta", MsgBoxStyle.OkOnly, Nothing)
                    TxtDesde.Focus()
                    TxtDesde.SelectionStart = 0
                    TxtDesde.SelectionLength = TxtDesde.Text.Length
                End If
            ElseIf fecha1 <> Date.Parse("01/01/0001") Then
                fecha1 = Date.Parse("01/01/0001")
            End If
            FiltrarGrid()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub DTPDesde_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DTPDesde.CloseUp, DTPHasta.CloseUp
        Try
            If sender Is DTPDesde Then
                TxtDesde.Text = Format(DTPDesde.Value, "dd/MM/yyyy")
                TxtDesde_Leave(TxtDesde, Nothing)
            Else
                TxtHasta.Text = Format(DTPHasta.Value, "dd/MM/yyyy")
                TxtHasta_Leave(TxtHasta, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the list of reading routes (index 0) or transformer centres (index 1) under its
    ''' box, as gridBusquedas_DoubleClick expects; the same button pressed again closes it.
    ''' </summary>
    Private Sub btnCT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCT.Click, btnRLec.Click
        Try
            If limpieza = True Then Exit Sub
            Dim nuevo As Integer = If(sender Is btnCT, 1, 0)
            GridClientes.Visible = False
            If gridBusquedas.Visible AndAlso index = nuevo Then
                gridBusquedas.DataSource = Nothing
                gridBusquedas.Visible = False
                Exit Sub
            End If
            index = nuevo
            If index = 1 Then
                gridBusquedas.Location = New Point(156, 172)
                gridBusquedas.SetDataBinding(dtCT, "", True)
            Else
                gridBusquedas.Location = New Point(156, 143)
                gridBusquedas.SetDataBinding(dtRutaLec, "", True)
            End If
            gridBusquedas.Visible = True
            gridBusquedas.BringToFront()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Loads the route and centre lists and the customers that dvClientes shows (the columns
    ''' FiltrarClientes filters on). The lists are read once, so the look-ups work on them.
    ''' </summary>
    Private Sub bgCargaClientes_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgCargaClientes.DoWork
        CargandoClientes = True
        CargarRutasLectura()
        CargarCTs()
        Try
            Dim cmClientes As New SqlClient.SqlCommand("SELECT A.CodAbonado, A.NombreAbonado, A.CUPS, O.NumLibreta AS Ruta, A.CentroTransformacion, A.PCKW_AB AS Potencia " &
                                                       "FROM Abonados A LEFT JOIN [orden libretas] O ON A.empresa=O.empresa AND A.codabonado=O.codabonado " &
                                                       "WHERE A.Empresa=@Empresa AND A.CondAbo LIKE 'alta' ORDER BY A.CodAbonado", db)
            cmClientes.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim dtClientes As New DataTable
            Dim daClientes As New SqlClient.SqlDataAdapter(cmClientes)
            daClientes.Fill(dtClientes)
            dtCli = dtClientes
            dvClientes = New DataView(dtCli)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub bgCargaClientes_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgCargaClientes.RunWorkerCompleted
        CargandoClientes = False
        FiltrarClientes()
    End Sub

    ''' <summary>
    ''' Shows "Cargando Datos" while the customers load or a CNMC file is being generated.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        panelCargando.Visible = CargandoClientes Or GenerandoFichero
    End Sub

    ''' <summary>
    ''' "Comprobar Periodos Facturados" shows the check panel centred on the form, or hides it;
    ''' its cancel button hides it.
    ''' </summary>
    Private Sub Comprobar_Click(sender As Object, e As EventArgs) Handles Comprobar.Click, btnCancel.Click
        Try
            If PanelComprobacionExt.Visible OrElse sender Is btnCancel Then
                PanelComprobacionExt.Visible = False
            Else
                PanelComprobacionExt.Location = New Point(Me.Width / 2 - PanelComprobacionExt.Width / 2, Me.Height / 2 - PanelComprobacionExt.Height / 2)
                PanelComprobacionExt.Visible = True
                PanelComprobacionExt.BringToFront()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Marks each row of dtDatos billed ("1") or not ("0") for the two-monthly period typed:
    ''' monthly customers always pass, the others need a ReciboGrafico row with AM='A' for that
    ''' year and period. The labels keep the checked year and period for GenerarD1_Click.
    ''' </summary>
    Private Sub btnOkComprobar_Click(sender As Object, e As EventArgs) Handles btnOkComprobar.Click
        Try
            Dim año As Integer, periodo As Integer
            If txtAñoComprobar.Text.Length <> 4 OrElse Not Integer.TryParse(txtAñoComprobar.Text, año) OrElse
               Not Integer.TryParse(txtMesComprobar.Text, periodo) OrElse periodo < 1 OrElse periodo > 6 Then
                MessageBox.Show("Indique el año (4 cifras) y el periodo (1 a 6) a comprobar", "Welnerio")
                Exit Sub
            End If
            ' The billed customers are read only when some row is not monthly.
            Dim dtFacturados As New DataTable
            If dtDatos.Rows.Cast(Of DataRow).Any(Function(r) r("Meses").ToString <> "1") Then
                Dim cmdFacturados As New SqlClient.SqlCommand("SELECT DISTINCT CodAbonado FROM ReciboGrafico WHERE Empresa=@Empresa AND AM='A' AND AñoLectura=@Año AND BimLectura=@Periodo", db)
                cmdFacturados.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmdFacturados.Parameters.Add("@Año", SqlDbType.Int).Value = año
                cmdFacturados.Parameters.Add("@Periodo", SqlDbType.Int).Value = periodo
                cmdFacturados.CommandTimeout = 0
                Dim daFacturados As New SqlClient.SqlDataAdapter(cmdFacturados)
                daFacturados.Fill(dtFacturados)
            End If
            pbrComprobar.Value = 0
            pbrComprobar.Maximum = dtDatos.Rows.Count
            For Each row As DataRow In dtDatos.Rows
                If row("Meses").ToString = "1" OrElse dtFacturados.Select("CodAbonado=" & row("Contrato")).Length > 0 Then
                    row("Facturado") = "1"
                Else
                    row("Facturado") = "0"
                End If
                pbrComprobar.Value += 1
            Next
            ' GenerarD1_Click reads the year from the 7th character and the period from the 10th.
            lblAñoComprobado.Text = " Año: " & año
            lblPeriodoComprobado.Text = "Periodo: " & periodo
            PanelComprobacionExt.Visible = False
            FiltrarGrid()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' After a check, billed rows are painted pale green and unbilled ones light red; rows not
    ''' yet checked keep the grid's colours.
    ''' </summary>
    Private Sub gridDatos_FetchRowStyle(sender As Object, e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles gridDatos.FetchRowStyle
        Try
            Dim facturado As String = gridDatos(e.Row)("Facturado").ToString
            If facturado = "1" Then
                e.CellStyle.BackColor = Color.PaleGreen
            ElseIf facturado = "0" Then
                e.CellStyle.BackColor = Color.FromArgb(255, 221, 221)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class

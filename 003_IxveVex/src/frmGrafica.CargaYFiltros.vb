' Search and charting form for supply accounts, with loading and filtering in this part. Load
' starts a background worker that fills the account list. mostrarDatos reads the accounts into the
' form-level table dt and wraps it in the view dvDatos. The search boxes then narrow that view
' through Filtrar. When exactly one account remains, filtrarYCargar copies its fields back into
' the boxes. The MostrarGrafica methods reset a chart, start a new worker for its data, and apply
' a fixed style. FormClosing refuses to close while any of those four workers is busy.
Imports System.ComponentModel
Imports C1.Win.C1Chart
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms

Partial Public Class frmGrafica
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stays True until Load has started the account loader worker, then set to False.
    ''' </summary>
    Dim iniciando As Boolean = True
    Dim bruto As Boolean = False
    Dim val As Boolean = False
    Dim fact As Boolean = False
    Dim dt As New DataTable
    ''' <summary>
    ''' Untyped company code used as the first condition of every view filter; it is separate from
    ''' CodigoEmpresa, which the SQL queries use.
    ''' </summary>
    Dim empresa = 1
    Dim dtBusquedas As New DataTable

    ''' <summary>
    ''' Running statistics for active energy: maximum, minimum, mean, total and a count. The
    ''' reactive and comparison groups below keep the same five values.
    ''' </summary>
    Dim ActivaMax As Double = 0.0
    Dim ActivaMin As Double = 0.0
    Dim ActivaMed As Double = 0.0
    Dim ActivaTot As Double = 0.0
    Dim NActiva As Integer = 0

    Dim ReacMax As Double = 0.0
    Dim ReacMin As Double = 0.0
    Dim ReacMed As Double = 0.0
    Dim ReacTot As Double = 0.0
    Dim NReac As Integer = 0

    Dim ActivaMaxCom As Double = 0.0
    Dim ActivaMinCom As Double = 0.0
    Dim ActivaMedCom As Double = 0.0
    Dim ActivaTotCom As Double = 0.0
    Dim NActivaCom As Integer = 0

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Each of the four workers is checked on its own, so if two are busy the warning appears
    ''' twice. Any single busy worker is enough to cancel the close.
    ''' </summary>
    Private Sub frmGrafica_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The Nothing test matters because a worker is only created when its process first
            ' runs. Before that, the field may be empty.
            If BGCargaAbonados IsNot Nothing Then
                If BGCargaAbonados.IsBusy Then
                    MessageBox.Show("Procesos ejecutandose")
                    e.Cancel = True
                End If
            End If
            If BGActivaReactiva IsNot Nothing Then
                If BGActivaReactiva.IsBusy Then
                    MessageBox.Show("Procesos ejecutandose")
                    e.Cancel = True
                End If
            End If
            If BGComparador IsNot Nothing Then
                If BGComparador.IsBusy Then
                    MessageBox.Show("Procesos ejecutandose")
                    e.Cancel = True
                End If
            End If
            If BGSeparadas IsNot Nothing Then
                If BGSeparadas.IsBusy Then
                    MessageBox.Show("Procesos ejecutandose")
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The chart is cleared and the connections prepared before the date range is set. The account
    ''' loader starts last, so the form's controls are ready when it runs.
    ''' </summary>
    Private Sub frmGrafica_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try

            graficoAct.Reset()
            conectar()

            ' The If with an empty Then branch opens the connection only when it is not already
            ' open. The same pattern is used for every connection below.
            If dbTM.State = ConnectionState.Open Then Else dbTM.Open()

            ' Default range runs from the 1st of the current month to yesterday. On the 1st of a
            ' month, Hasta becomes the last day of the previous month and the labels read "0 días
            ' mostrados".
            txtDesde.Text = "01/" + Now.Month.ToString + "/" + Now.Year.ToString
            txtHasta.Text = Now.AddDays(-1).ToShortDateString


            ' The day-first string is turned into a Date by VB's implicit conversion, which parses
            ' it with the current culture.
            dtpDesde.Value = "01/" + Now.Month.ToString + "/" + Now.Year.ToString
            dtpHasta.Value = Now.AddDays(-1).ToShortDateString

            lblDias.Text = (Now.Day - 1).ToString + " días mostrados"
            lblDias2.Text = (Now.Day - 1).ToString + " días mostrados"
            lblDias3.Text = (Now.Day - 1).ToString + " días mostrados"

            tabControl.SelectedTab = tabGeneral
            BGCargaAbonados = New System.ComponentModel.BackgroundWorker
            BGCargaAbonados.RunWorkerAsync()
            iniciando = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the tariff combo with the distinct tariff texts of company CodigoEmpresa.
    ''' </summary>
    Private Sub cargarTarifas()
        Try
            Dim sel As String
            Dim cmd As SqlCommand
            Dim da As SqlDataAdapter

            If db.State = ConnectionState.Open Then Else db.Open()
            sel = "select distinct Texto from tarifaspeajes where empresa = @empresa "
            cmd = New SqlCommand(sel, db)
            cmd.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            da = New SqlDataAdapter(cmd)
            ' A CommandTimeout of 0 means ADO.NET waits without limit. It is set before Fill, so
            ' it still applies to this query.
            cmd.CommandTimeout = 0
            dtTarifas = New DataTable
            da.Fill(dtTarifas)
            ' A blank row is inserted at index 0 so the combo can show no tariff. Filtrar adds no
            ' tariff condition when the combo text is empty.
            Dim rw As DataRow = dtTarifas.NewRow
            dtTarifas.Rows.InsertAt(rw, 0)
            cmbTarifa.DataSource = dtTarifas
            cmbTarifa.DisplayMember = "Texto"
            cmbTarifa.ValueMember = "Texto"
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the account list that the search boxes filter. With On Error, any failing statement
    ''' shows its message and execution resumes at the next line.
    ''' </summary>
    Private Sub mostrarDatos()
        On Error GoTo err_

        Dim sel As String
        Dim cmd As SqlCommand
        Dim da As SqlDataAdapter

        sel = ""
        If db.State = ConnectionState.Open Then Else db.Open()
        cmd = New SqlCommand(sel, db)
        da = New SqlDataAdapter(cmd)
        cmd.CommandTimeout = 0
        If db.State = ConnectionState.Open Then Else db.Open()
        sel = "select distinct Texto from tarifaspeajes where empresa = @empresa "
        cmd = New SqlCommand(sel, db)
        cmd.Parameters.AddWithValue("@empresa", CodigoEmpresa)
        da = New SqlDataAdapter(cmd)
        cmd.CommandTimeout = 0
        dtTarifas = New DataTable
        da.Fill(dtTarifas)
        Dim rw As DataRow = dtTarifas.NewRow
        dtTarifas.Rows.InsertAt(rw, 0)
        If db.State = ConnectionState.Open Then Else db.Open()
        If dbTM.State = ConnectionState.Open Then Else dbTM.Open()


        ' The right join to CCH_FACT in the database named by nombreBDTM ties each account to that
        ' table. The WHERE conditions on Contadores and SituacionTG then keep only rows with a
        ' meter of TipoAparato 1 and ClaseAparato 1. codabonado is returned three times: Cliente
        ' is what Filtrar matches on, and client is what the loaders read back.
        sel = "select distinct abonados.empresa, abonados.codabonado, abonados.codabonado as cliente, abonados.codabonado as client, " & _
           "abonados.cups, NombreAbonado, ciudades.[texto-ciudad] as Poblacion, " & _
           " isnull(Contadores.NUMERO,'') as Contador, Abonados.condabo, tarifas.texto as Tarifa, " & _
           "Abonados.PCKW_AB as Potencia from abonados " & _
           " right join [" + nombreBDTM + "].[dbo].CCH_FACT as facturable on Abonados.CodAbonado = facturable.CLIENTE " & _
           " left join TarifasPeajes tarifas on Abonados.empresa = tarifas.Empresa and Abonados.TarifaPeaje = tarifas.Codigo " & _
           " left join CiudadesSuministros ciudades on Abonados.empresa = ciudades.empresa and Abonados.Ciudad = ciudades.codigo " & _
           " left join contadores on Abonados.empresa = Contadores.EMPRESA and Abonados.CodAbonado = Contadores.ABONADO " & _
           " where Contadores.TipoAparato = 1 and Contadores.ClaseAparato = 1 and SituacionTG = 1" & _
           " and Abonados.empresa = @empresa order by abonados.codabonado"
        cmd = New SqlCommand(sel, db)
        cmd.Parameters.AddWithValue("@empresa", CodigoEmpresa)
        da = New SqlDataAdapter(cmd)
        cmd.CommandTimeout = 0
        da.SelectCommand = cmd
        ' Fill appends to the form-level dt without clearing it first.
        da.Fill(dt)

        ' Filtrar narrows this view, and its row filter is the only state the search boxes change.
        dvDatos = New DataView(dt)

        Exit Sub
err_:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Builds a DataView RowFilter expression from every non-empty box. For example, account 123
    ''' and name O'Neil give "Empresa=1 and Cliente =123 and NombreAbonado like '%O''Neil%'". Single
    ''' quotes are doubled so they stay inside the string literal.
    ''' </summary>
    Private Sub Filtrar()
        Try
            ' Before mostrarDatos has run there is no view, so nothing is filtered.
            If dvDatos Is Nothing Then Exit Sub
            Dim filtro As String = "Empresa=" & empresa & " "
            If Not txtAbonado.Text = "" Then : filtro = filtro & "and Cliente =" & txtAbonado.Text & " " : End If
            If Not txtNombre.Text = "" Then : filtro = filtro & "and NombreAbonado like '%" & txtNombre.Text.Replace("'", "''") & "%' " : End If
            If Not txtCups.Text = "" Then : filtro = filtro & "and CUPS like '%" & txtCups.Text.Replace("'", "''") & "%' " : End If
            If Not txtContador.Text = "" Then : filtro = filtro & "and Contador like '%" & txtContador.Text.Replace("'", "''") & "%' " : End If
            If Not txtPoblacion.Text = "" Then : filtro = filtro & "and Poblacion like '%" & txtPoblacion.Text.Replace("'", "''") & "%' " : End If
            If rbTipo.Checked = True Then
                ' Power bands match the Select Case in the loaders, with each upper bound
                ' inclusive. For example, 15 falls in band 0 and 15.1 in band 1. Any other index,
                ' such as 5 set by txtAbonado_KeyPress, adds no power condition.
                Select Case cmbTipoPot.SelectedIndex
                    Case 0
                        filtro = filtro & " AND CONVERT(Potencia, System.Double) <=15 "
                    Case 1
                        filtro = filtro & " AND CONVERT(Potencia, System.Double) > 15 AND CONVERT(Potencia, System.Double) <= 50 "
                    Case 2
                        filtro = filtro & " AND CONVERT(Potencia, System.Double) > 50 AND CONVERT(Potencia, System.Double) <= 450 "
                    Case 3
                        filtro = filtro & " AND CONVERT(Potencia, System.Double) > 450 AND CONVERT(Potencia, System.Double) <= 10000 "
                    Case 4
                        filtro = filtro & " AND CONVERT(Potencia, System.Double) > 10000 "
                End Select
            Else
                ' A comma is replaced by a point because DataView expression numbers use a point
                ' as the decimal separator. For example, "12,5" becomes ">=12.5".
                If Not txtPotDesde.Text = "" Then : filtro = filtro & " and CONVERT(Potencia, System.Double) >=" & txtPotDesde.Text.Replace(",", ".") & " " : End If
                If Not txtPotHasta.Text = "" Then : filtro = filtro & " and CONVERT(Potencia, System.Double) <=" & txtPotHasta.Text.Replace(",", ".") & " " : End If
            End If
            If Not cmbTarifa.Text = "" Then : filtro = filtro & " and Tarifa = '" & cmbTarifa.Text.Replace("'", "''") & "' " : End If
            ' Unless chkBajas is ticked, accounts whose condabo is 'Baja' are hidden.
            If Not chkBajas.Checked Then : filtro = filtro & " and condabo <> 'Baja' " : End If
            dvDatos.RowFilter = filtro
            ' The label counts the rows left after filtering, taken from a copy of the filtered
            ' view.
            lblTotalRegistros.Text = dvDatos.ToTable.Rows.Count & " Registros"
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try


    End Sub

    ''' <summary>
    ''' Filters, and when exactly one row survives, copies that row's fields into the search boxes.
    ''' If zero or several rows remain, the boxes are left as typed.
    ''' </summary>
    Private Sub filtrarYCargar()
        Try
            Filtrar()
            If dvDatos Is Nothing Then Exit Sub
            If dvDatos.ToTable.Rows.Count = 1 Then
                txtAbonado.Text = dvDatos.ToTable.Rows(0).Item("client").ToString
                txtNombre.Text = dvDatos.ToTable.Rows(0).Item("NombreAbonado").ToString
                txtPoblacion.Text = dvDatos.ToTable.Rows(0).Item("Poblacion").ToString
                txtCups.Text = dvDatos.ToTable.Rows(0).Item("cups").ToString
                txtContador.Text = dvDatos.ToTable.Rows(0).Item("Contador").ToString
                rbTipo.Checked = True
                If Not dvDatos.ToTable.Rows(0).Item("Potencia").ToString = "" Then
                    ' The Select Case picks the first band whose bound the power does not exceed.
                    ' For example, 30 fails "<= 15" and matches "<= 50", so index 1 is chosen.
                    Select Case dvDatos.ToTable.Rows(0).Item("Potencia")
                        Case Is <= 15
                            cmbTipoPot.SelectedIndex = 0
                        Case Is <= 50
                            cmbTipoPot.SelectedIndex = 1
                        Case Is <= 450
                            cmbTipoPot.SelectedIndex = 2
                        Case Is <= 10000
                            cmbTipoPot.SelectedIndex = 3
                        Case Else
                            cmbTipoPot.SelectedIndex = 4
                    End Select
                End If
                cmbTarifa.Text = dvDatos.ToTable.Rows(0).Item("Tarifa").ToString
                btnVer.Focus()
                setIndexAbonado()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Same copy as in filtrarYCargar, but reads row regActual of the unfiltered dt. That table is
    ''' ordered by codabonado, so the index ignores any filter in dvDatos.
    ''' </summary>
    Private Sub cargarAbonado()
        Try
            txtAbonado.Text = dt.Rows(regActual).Item("client").ToString
            txtNombre.Text = dt.Rows(regActual).Item("NombreAbonado").ToString
            txtPoblacion.Text = dt.Rows(regActual).Item("Poblacion").ToString
            txtCups.Text = dt.Rows(regActual).Item("cups").ToString
            txtContador.Text = dt.Rows(regActual).Item("Contador").ToString
            rbTipo.Checked = True
            If Not dt.Rows(regActual).Item("Potencia").ToString = "" Then
                Select Case dt.Rows(regActual).Item("Potencia")
                    Case Is <= 15
                        cmbTipoPot.SelectedIndex = 0
                    Case Is <= 50
                        cmbTipoPot.SelectedIndex = 1
                    Case Is <= 450
                        cmbTipoPot.SelectedIndex = 2
                    Case Is <= 10000
                        cmbTipoPot.SelectedIndex = 3
                    Case Else
                        cmbTipoPot.SelectedIndex = 4
                End Select
            End If
            cmbTarifa.Text = dt.Rows(regActual).Item("Tarifa").ToString
            btnVer.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Only digits and backspace reach the box. Every key press, even a rejected one, clears the
    ''' other filters and hides the search panel, so the account number is searched on its own.
    ''' </summary>
    Private Sub txtAbonado_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtAbonado.KeyPress
        Try
            If Not Char.IsNumber(e.KeyChar) And e.KeyChar <> vbBack Then : e.Handled = True : End If
            txtContador.Text = ""
            txtCups.Text = ""
            txtNombre.Text = ""
            txtPoblacion.Text = ""
            txtPotDesde.Text = ""
            txtPotHasta.Text = ""
            ' Index 5 is outside the five bands Filtrar handles, so no power filter is applied.
            cmbTipoPot.SelectedIndex = 5
            ' Index 0 is the blank tariff row inserted by cargarTarifas.
            cmbTarifa.SelectedIndex = 0
            chkBajas.Checked = False
            pnlBuscar.Visible = False

            ' Enter (code 13) runs the search. It is skipped while the loading panel is visible,
            ' because the list may not be complete yet.
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                If pnlCargandoAbonados.Visible Then Exit Sub
                filtrarYCargar()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    Private Sub txtNombre_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNombre.KeyPress
        Try
            ' Digits are rejected in the name box. Enter moves focus on to the CUPS box and then
            ' searches.
            If Char.IsNumber(e.KeyChar) And e.KeyChar <> vbBack Then : e.Handled = True : End If
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtCups.Focus()
                filtrarYCargar()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Entering any search box hides the results panel.
    ''' </summary>
    Private Sub filtros_GotFocus(sender As Object, e As EventArgs) Handles txtAbonado.GotFocus, txtContador.GotFocus, txtCups.GotFocus, txtNombre.GotFocus, txtPoblacion.GotFocus
        pnlBuscar.Visible = False
    End Sub

    ''' <summary>
    ''' Enter in each of the boxes below moves focus to the next field and searches with the current
    ''' filters.
    ''' </summary>
    Private Sub txtCups_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCups.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            txtContador.Focus()
            filtrarYCargar()
        End If
    End Sub

    Private Sub txtContador_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtContador.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            txtDesde.Focus()
            filtrarYCargar()
        End If
    End Sub

    Private Sub txtPoblacion_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPoblacion.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            txtCups.Focus()
            filtrarYCargar()
        End If
    End Sub

    ''' <summary>
    ''' Shared by both grids, so the sender is cast to find the grid that was clicked.
    ''' </summary>
    Private Sub GridBuscar_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridBuscar.DoubleClick, gridBusquedas.DoubleClick
        Try
            ' Column 0 of the current row of the grid clicked is taken as the account number.
            txtAbonado.Text = CType(sender, C1.Win.C1TrueDBGrid.C1TrueDBGrid).Columns(0).Text.Trim
            pnlBuscar.Visible = False
            filtrarYCargar()
            ' The button is clicked from code so the chosen account's chart opens without another
            ' click.
            btnVer.PerformClick()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' The label shows which curve the radio buttons selected, validated or billable.
    ''' </summary>
    Public Sub MostrarGraficaAct()
        On Error GoTo error_act
        If rbVal.Checked = True Then
            lblAct.Text = "Curva Validada"
        Else
            lblAct.Text = "Curva Facturable"
        End If
        ' Reset clears the chart before the worker starts. The worker hands its work to the UI
        ' thread, so it runs after the styling below.
        graficoAct.Reset()
        ' A fresh worker is created on each call. The field therefore refers to the latest one,
        ' which is the one FormClosing checks.
        BGActivaReactiva = New System.ComponentModel.BackgroundWorker
        BGActivaReactiva.RunWorkerAsync()

        graficoAct.ChartArea.PlotArea.Visible = True
        graficoAct.BorderStyle = BorderStyle.FixedSingle
        graficoAct.BackColor = Color.White
        graficoAct.ChartArea.Style.BackColor = Color.WhiteSmoke
        graficoAct.ChartArea.Style.Border.BorderStyle = BorderStyleEnum.Raised
        graficoAct.ChartArea.Style.Border.Rounding.All = 10
        Exit Sub
error_act:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    ''' <summary>
    ''' Same sequence as MostrarGraficaAct for the comparison chart, and it also turns on the major
    ''' grid lines on both axes.
    ''' </summary>
    Public Sub MostrarGraficaComp()
        On Error GoTo error_comp
        graficoComp.Reset()

        BGComparador = New System.ComponentModel.BackgroundWorker
        BGComparador.RunWorkerAsync()

        graficoComp.ChartArea.AxisX.GridMajor.Visible = True
        graficoComp.ChartArea.AxisY.GridMajor.Visible = True
        graficoComp.ChartArea.PlotArea.Visible = True
        graficoComp.BorderStyle = BorderStyle.FixedSingle
        graficoComp.BackColor = Color.White
        graficoComp.ChartArea.Style.BackColor = Color.WhiteSmoke
        graficoComp.ChartArea.Style.Border.BorderStyle = BorderStyleEnum.Raised
        graficoComp.ChartArea.Style.Border.Rounding.All = 10
        Exit Sub
error_comp:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    ''' <summary>
    ''' Resets both separate charts, validated and billable. One worker serves both, and each chart
    ''' gets the same style and grid lines.
    ''' </summary>
    Public Sub MostrarGraficaSeparada()
        On Error GoTo error_separada
        grafVal.Reset()
        grafFact.Reset()

        BGSeparadas = New System.ComponentModel.BackgroundWorker
        BGSeparadas.RunWorkerAsync()

        grafVal.ChartArea.AxisX.GridMajor.Visible = True
        grafVal.ChartArea.AxisY.GridMajor.Visible = True
        grafVal.ChartArea.PlotArea.Visible = True
        grafVal.BorderStyle = BorderStyle.FixedSingle
        grafVal.BackColor = Color.White
        grafVal.ChartArea.Style.BackColor = Color.WhiteSmoke
        grafVal.ChartArea.Style.Border.BorderStyle = BorderStyleEnum.Raised
        grafVal.ChartArea.Style.Border.Rounding.All = 10

        grafFact.ChartArea.AxisX.GridMajor.Visible = True
        grafFact.ChartArea.AxisY.GridMajor.Visible = True
        grafFact.ChartArea.PlotArea.Visible = True
        grafFact.BorderStyle = BorderStyle.FixedSingle
        grafFact.BackColor = Color.White
        grafFact.ChartArea.Style.BackColor = Color.WhiteSmoke
        grafFact.ChartArea.Style.Border.BorderStyle = BorderStyleEnum.Raised
        grafFact.ChartArea.Style.Border.Rounding.All = 10
        Exit Sub
error_separada:
        MessageBox.Show(Err.Description, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Resume Next
    End Sub
End Class

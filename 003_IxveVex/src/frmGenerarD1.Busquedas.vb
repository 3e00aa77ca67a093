' Backs the customer-range search on the form that generates D1. It handles the "to" date box and
' loads the reading routes, transformation centres and telemanagement states for the current
' company. Clicking a search button filters and sorts the shared view dvClientes through
' FiltrarClientes and opens GridClientes beside the "from" or "to" fields. The shared field index
' records which field the grid serves, so a double-click on a grid row knows which text boxes to
' fill. The flags ini, limpieza and falloFiltrarClientes keep events from firing too early and
' stop work after a failed filter.
Imports C1.Win.C1TrueDBGrid
Imports System.Data.SqlClient

Partial Public Class frmGenerarD1
    Inherits System.Windows.Forms.Form

    Private WithEvents bgCargaClientes As System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' ini stays False until frmGenerarD1_Load finishes, so leaving the box during start-up changes
    ''' nothing.
    ''' </summary>
    Private Sub TxtHasta_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtHasta.Leave
        If ini = False Then Exit Sub
        Try
            If TxtHasta.Text <> "" Then
                If IsDate(TxtHasta.Text) Then
                    ' The text is rewritten as dd/MM/yyyy and copied to the picker, so the box and
                    ' DTPHasta always show the same day.
                    TxtHasta.Text = Format(CDate(TxtHasta.Text), "dd/MM/yyyy")
                    DTPHasta.Text = TxtHasta.Text
                    ' fecha2 is reassigned only when the day differs, compared as formatted text
                    ' so that any time part is ignored.
                    If Format(CType(TxtHasta.Text, Date), "dd/MM/yyyy") <> Format(fecha2, "dd/MM/yyyy") Then fecha2 = TxtHasta.Text
                Else
                    MsgBox("La Fecha no es correcta", MsgBoxStyle.OkOnly, Nothing)
                    TxtHasta.Focus()
                    TxtHasta.SelectionStart = 0
                    TxtHasta.SelectionLength = TxtHasta.Text.Length
                End If
            ElseIf fecha2 <> Date.Parse("01/01/0001") Then
                fecha2 = Date.Parse("01/01/0001")
            End If
            ' The grid is filtered again after every outcome, including an invalid date, once the
            ' user has been sent back to the box.
            FiltrarGrid()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    'Evento compartido botones buscar clientes
    Private Sub btnBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCliDesde.Click, btnCliHasta.Click, btnCodCliDesde.Click, btnCodCliHasta.Click, btnCUPSHasta.Click, btnCUPSDesde.Click
        ' All six search buttons share this handler. The button name sets index (2 for any "from"
        ' button, 3 for any "to" button), alfab (sort by name or by code) and porCUPS (sort by
        ' CUPS).
        Try
            ' While a double-click is writing its choice into the text boxes, limpieza is True and
            ' the handler returns at once.
            If limpieza = True Then Exit Sub
            porCUPS = False
            If CType(sender, Button).Name = "btnCliDesde" Then 'Nombre Abonado Desde
                index = 2
                alfab = True
            ElseIf CType(sender, Button).Name = "btnCliHasta" Then 'Nombre Abonado Hasta
                index = 3
                alfab = True
            ElseIf CType(sender, Button).Name = "btnCodCliDesde" Then 'Cod Abonado Desde
                index = 2
                alfab = False
            ElseIf CType(sender, Button).Name = "btnCodCliHasta" Then 'Cod Abonado Hasta
                index = 3
                alfab = False
            ElseIf CType(sender, Button).Name = "btnCUPSDesde" Then 'CUPS Desde
                index = 2
                porCUPS = True
            ElseIf CType(sender, Button).Name = "btnCUPSHasta" Then 'CUPS Hasta
                index = 3
                porCUPS = True
            End If


            Me.falloFiltrarClientes = False
            Me.FiltrarClientes()

            ' A bad filter expression has already shown its message, so the grid is not opened on
            ' an unfiltered view.
            If Me.falloFiltrarClientes = True Then Exit Sub

            ' The grid's position shows which side last opened it. Position 156,243 belongs to the
            ' "from" fields and 156,272 to the "to" fields. Pressing any button of the side that
            ' is already open closes the grid instead of reopening it.
            Dim pulsadoDosVeces As Boolean = False
            Select Case index
                Case 2
                    If GridClientes.Visible = True AndAlso GridClientes.Location = New Point(156, 243) Then pulsadoDosVeces = True
                    gridBusquedas.Visible = False
                Case 3
                    If GridClientes.Visible = True AndAlso GridClientes.Location = New Point(156, 272) Then pulsadoDosVeces = True
                    gridBusquedas.Visible = False
            End Select

            If pulsadoDosVeces = True Then
                GridClientes.DataSource = Nothing
                GridClientes.Visible = False
                gridBusquedas.DataSource = Nothing
                gridBusquedas.Visible = False
                Exit Sub
            End If

            Select Case index
                Case 2
                    GridClientes.Location = New Point(156, 243)
                    ' The grid binds to dvClientes itself, so it shows the rows in the order and
                    ' filter that FiltrarClientes has just set.
                    GridClientes.SetDataBinding(dvClientes, "", True)
                    GridClientes.Visible = True
                    GridClientes.BringToFront()
                Case 3
                    GridClientes.Location = New Point(156, 272)
                    GridClientes.SetDataBinding(dvClientes, "", True)
                    GridClientes.Visible = True
                    GridClientes.BringToFront()
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    ''' <summary>
    ''' Loads the company's reading routes. The copy dtRutaLec2 is what the double-click reads when
    ''' index is 0. Fill adds to any rows already in dtRutaLec.
    ''' </summary>
    Private Sub CargarRutasLectura()

        Try
            cmdBuscar = New SqlClient.SqlCommand
            cmdBuscar.Connection = db

            cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa

            sSql = "SELECT Codigo, Nombre FROM Libretas WHERE Empresa = @Empresa"
            cmdBuscar.CommandText = sSql
            daBuscar = New SqlClient.SqlDataAdapter(cmdBuscar)
            daBuscar.Fill(dtRutaLec)

            dtRutaLec2 = dtRutaLec.Copy
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    Private Sub CargarCTs()

        Try
            cmdBuscar = New SqlClient.SqlCommand
            cmdBuscar.Connection = db

            cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa

            ' The aliases give centres the same Codigo and Nombre columns as routes, so the
            ' double-click reads both tables the same way.
            sSql = "SELECT CodCentro as Codigo, NomCentro as Nombre FROM Centros WHERE Empresa = @Empresa"
            cmdBuscar.CommandText = sSql
            daBuscar = New SqlClient.SqlDataAdapter(cmdBuscar)
            daBuscar.Fill(dtCT)

            dtCT2 = dtCT.Copy
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Fills cbEstado only with the states whose official code is 00, 01, 02 or 03. It shows "code
    ''' - text" and returns Codigo as the selected value.
    ''' </summary>
    Private Sub CargarEstados()

        Try
            'cojo los estados
            Dim cmbBuscaEstados As SqlCommand
            cmbBuscaEstados = New SqlClient.SqlCommand("SELECT CODIGO, CODIGOOFICIAL, TEXTO, CODIGOOFICIAL + ' - ' + TEXTO AS NOMBREMOSTRAR " &
                                                     "  FROM SITUACIONESTELEGESTION WHERE EMPRESA=@EMPRESA and (CodigoOficial in ('00','01','02','03'))", db)
            cmbBuscaEstados.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            Dim daBuscaEstados As New SqlClient.SqlDataAdapter(cmbBuscaEstados)
            Dim dtBuscaEstados As New DataTable
            daBuscaEstados.Fill(dtBuscaEstados)
            cbEstado.DataSource = dtBuscaEstados
            cbEstado.DisplayMember = "NOMBREMOSTRAR"
            cbEstado.ValueMember = "Codigo"
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Sets the combo defaults and starts loading customers on a background worker. It shows
    ''' dtPFechaCambio only when Datos.NuevosFormatosXML returns a value other than zero. Last of
    ''' all it sets ini, which enables TxtHasta_Leave.
    ''' </summary>
    Private Sub frmGenerarD1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Me.cmbFechaAlta.SelectedIndex = 0
            Me.cmbTipoPeriodo.SelectedIndex = 0


            bgCargaClientes = New System.ComponentModel.BackgroundWorker
            bgCargaClientes.RunWorkerAsync()

            dtpFechaGen.Value = Now

            If Datos.NuevosFormatosXML() = 0L Then
                Me.dtPFechaCambio.Visible = False
            Else
                Me.dtPFechaCambio.Visible = True
            End If

            ini = True

            selCliDesde = False
            selCliHasta = False

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Serves both grids. index chooses the source table: route (0), centre (1), or customer "from"
    ''' (2) and "to" (3).
    ''' </summary>
    Private Sub gridBusquedas_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles gridBusquedas.DoubleClick, GridClientes.DoubleClick
        Try
            Dim FilaSel As Integer
            If sender.Name = "GridClientes" Then
                FilaSel = GridClientes.Row
            Else
                FilaSel = gridBusquedas.Row
            End If
            ' For customers, the grid row number refers to the filtered, sorted view, so the row
            ' is read from dvClientes.ToTable, whose rows follow that same order.
            Dim dtAux As DataTable = dvClientes.ToTable

            ' limpieza is held True while the text boxes change and is cleared before the final
            ' refilter.
            limpieza = True

            Select Case index
                Case 0
                    txtCodRL.Text = dtRutaLec2.Rows(FilaSel).Item("Codigo")
                    If Not dtRutaLec2.Rows(FilaSel).Item("Nombre") Is DBNull.Value Then
                        txtNomRL.Text = dtRutaLec2.Rows(FilaSel).Item("Nombre")
                    Else
                        txtNomRL.Text = ""
                    End If
                    filaRL = FilaSel
                    Me.FiltrarClientes()
                Case 1
                    txtCodCT.Text = dtCT2.Rows(FilaSel).Item("Codigo")
                    If Not dtCT2.Rows(FilaSel).Item("Nombre") Is DBNull.Value Then
                        txtNomCT.Text = dtCT2.Rows(FilaSel).Item("Nombre")
                    Else
                        txtNomCT.Text = ""
                    End If
                    filaCT = FilaSel
                    Me.FiltrarClientes()
                Case 2 'Cliente Desde
                    txtCodCli1.Text = dtAux.Rows(FilaSel).Item("CodAbonado")
                    If Not dtAux.Rows(FilaSel).Item("NombreAbonado") Is DBNull.Value Then
                        txtNomCli1.Text = dtAux.Rows(FilaSel).Item("NombreAbonado")
                    Else
                        txtNomCli1.Text = ""
                    End If
                    If Not dtAux.Rows(FilaSel).Item("CUPS") Is DBNull.Value Then
                        txtCUPSDesde.Text = dtAux.Rows(FilaSel).Item("CUPS")
                    Else
                        txtCUPSDesde.Text = ""
                    End If

                    ' Finds the chosen customer's position in the full table dtCli by its
                    ' CodAbonado. For example, if the view row holds CodAbonado 120 and dtCli has
                    ' 120 at row 7, filaDesde becomes 7. If no row matches, filaDesde keeps its
                    ' old value.
                    For i As Integer = 0 To dtCli.Rows.Count - 1
                        If dtAux.Rows(FilaSel).Item("CodAbonado") = dtCli(i).Item("CodAbonado") Then
                            filaDesde = i
                            Exit For
                        End If
                    Next

                Case 3 'Cliente Hasta
                    txtCodCli2.Text = dtAux.Rows(FilaSel).Item("CodAbonado")
                    If Not dtAux.Rows(FilaSel).Item("NombreAbonado") Is DBNull.Value Then
                        txtNomCli2.Text = dtAux.Rows(FilaSel).Item("NombreAbonado")
                    Else
                        txtNomCli2.Text = ""
                    End If
                    If Not dtAux.Rows(FilaSel).Item("CUPS") Is DBNull.Value Then
                        txtCUPSHasta.Text = dtAux.Rows(FilaSel).Item("CUPS")
                    Else
                        txtCUPSHasta.Text = ""
                    End If

                    For i As Integer = 0 To dtCli.Rows.Count - 1
                        If dtAux.Rows(FilaSel).Item("CodAbonado") = dtCli(i).Item("CodAbonado") Then
                            filaHasta = i
                            Exit For
                        End If
                    Next
            End Select


            ' Both grids are hidden so that the next search-button press opens a grid again rather
            ' than closing it.
            gridBusquedas.Visible = False
            GridClientes.Visible = False

            limpieza = False

            Me.FiltrarClientes()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    Private Sub Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salir.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub ActualizarDatos()
        Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Builds a DataView RowFilter from the text boxes. It starts with the always-true
    ''' CODABONADO=CODABONADO so that each condition can begin with AND. For example, "from" 100 and
    ''' route 5 give "CODABONADO=CODABONADO AND CODABONADO &gt;= 100 AND RUTA = 5 ".
    ''' </summary>
    Private Sub FiltrarClientes()
        Try
            Dim expresionFiltro As String = "CODABONADO=CODABONADO "
            If txtCodCli1.Text <> "" Then
                ' Codes are pasted in as bare numbers. Text that is not numeric makes RowFilter
                ' throw, and the catch then sets falloFiltrarClientes.
                expresionFiltro = expresionFiltro & "AND CODABONADO >= " & txtCodCli1.Text & " "
            End If

            If txtCodCli2.Text <> "" Then
                expresionFiltro = expresionFiltro & "AND CODABONADO <= " & txtCodCli2.Text & " "
            End If

            If txtCodRL.Text <> "" Then
                expresionFiltro = expresionFiltro & "AND RUTA = " & txtCodRL.Text & " "
            End If

            If txtCodCT.Text <> "" Then
                expresionFiltro = expresionFiltro & "AND CENTROTRANSFORMACION = " & txtCodCT.Text & " "
            End If

            If txtPotDesde.Text <> "" AndAlso cbTipoPot.Visible = False Then
                ' A decimal comma is turned into a point because filter expressions read numbers
                ' with a point, so "10,5" becomes POTENCIA >= 10.5.
                expresionFiltro = expresionFiltro & "AND POTENCIA >= " & txtPotDesde.Text.Replace(",", ".") & " "
            End If

            If txtPotHasta.Text <> "" AndAlso cbTipoPot.Visible = False Then
                expresionFiltro = expresionFiltro & "AND POTENCIA <= " & txtPotHasta.Text.Replace(",", ".") & " "
            End If

            ' When cbTipoPot is visible, the power band comes from the combo index: 0 is up to 15,
            ' 1 is over 15 up to 50, 2 is over 50 up to 450, 3 is over 450 up to 10000 and 4 is
            ' over 10000. An index outside 0 to 4 adds no power condition.
            If cbTipoPot.Visible = True Then
                Select Case cbTipoPot.SelectedIndex
                    Case 0
                        expresionFiltro = expresionFiltro & "AND POTENCIA <=15 "
                    Case 1
                        expresionFiltro = expresionFiltro & "AND POTENCIA > 15 and potencia <= 50"
                    Case 2
                        expresionFiltro = expresionFiltro & "AND POTENCIA > 50 and potencia <= 450"
                    Case 3
                        expresionFiltro = expresionFiltro & "AND POTENCIA > 450 and potencia <= 10000"
                    Case 4
                        expresionFiltro = expresionFiltro & "AND POTENCIA > 10000 "
                End Select
            Else
                'selección por rango de potencia concreto
                If txtPotDesde.Text <> "" Then
                    expresionFiltro = expresionFiltro & "AND POTENCIA >= " & txtPotDesde.Text.Replace(",", ".") & " "
                End If
                If txtPotHasta.Text <> "" Then
                    expresionFiltro = expresionFiltro & "AND POTENCIA <= " & txtPotHasta.Text.Replace(",", ".") & " "
                End If
            End If

            ' Before the background load has created dvClientes, the filter is built but not
            ' applied.
            If dvClientes Is Nothing = False Then
                dvClientes.RowFilter = expresionFiltro
                If alfab = True Then
                    dvClientes.Sort = "NOMBREABONADO"
                Else
                    dvClientes.Sort = "CODABONADO"
                End If

                ' Sorting by CUPS overrides the name or code choice made by alfab.
                If porCUPS = True Then
                    dvClientes.Sort = "CUPS"
                End If
            End If
        Catch ex As Exception
            ' btnBuscar_Click resets this flag before each call and checks it afterwards.
            Me.falloFiltrarClientes = True
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub


End Class

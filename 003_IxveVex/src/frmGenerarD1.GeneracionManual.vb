' Manual D1 generation for the form: a list of imported CUPS in dtImport is cut down to those of
' known clients, matched against active subscribers and their reading routes, tagged with their
' telemanagement states and bound to gridDatos for the user to pick from. The rest of the file
' handles form input: keystroke filters for the power, year and month boxes, opening the Excel
' workbook named in txtRutaExcel to list its sheets, switching between power range and power type
' filters, and showing the monthly period group for some states. ComprobarFacturacionCUPS decides
' per row whether a contract's latest reading lines up with its open period, reading the form-wide
' tables dtLecturas and dtPeriodosCUPS.
Imports C1.Win.C1TrueDBGrid
Imports SybeVio
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports WinSCP
Imports System.Runtime.InteropServices.Marshal
Imports ClosedXML.Excel
Imports System.Data.DataTableExtensions
Imports IxveVex.frmTasasDesde

Partial Public Class frmGenerarD1
    Inherits System.Windows.Forms.Form

    Private Sub generacionManual()
        Try
            limpieza = True
            txtCodRL.Text = ""
            txtNomRL.Text = ""
            txtCodCT.Text = ""
            txtNomCT.Text = ""
            txtCodCli1.Text = ""
            txtCodCli2.Text = ""
            txtNomCli1.Text = ""
            txtNomCli2.Text = ""
            txtCUPSDesde.Text = ""
            txtCUPSHasta.Text = ""
            limpieza = False
            ' As left here, navegarPor 0 sends the Select Case below to Case Else and the emptied
            ' client boxes fail IsNumeric, so filtro stays empty unless FiltrarClientes changes
            ' those values.
            navegarPor = 0
            FiltrarClientes()
            'QUITAMOS DE dtImport los CUPS que no sean de clientes dados de alta
            For i As Integer = dtImport.Rows.Count - 1 To 0 Step -1
                Dim drMatch() As Data.DataRow = dtCli.Select("CUPS = '" & dtImport(i)(0) & "'")
                If drMatch.Length = 0 Then
                    dtImport.Rows.RemoveAt(i)
                End If
            Next
            ' With no imported CUPS left, the method returns quietly, leaving the grid, the import
            ' panel and dtDatos untouched.
            If dtImport.Rows.Count = 0 Then
                Exit Sub
            End If
            Dim dtEstadoCUPS As DataTable = New DataTable
            sSql = "Select * FROM EstadoTelegestionCUPS WHERE Empresa=@Empresa"
            ' Every query in this method reuses cmdBuscar and only swaps its CommandText, so all
            ' of them share the same @Empresa parameter value.
            cmdBuscar.CommandText = sSql
            daBuscar = New SqlClient.SqlDataAdapter(cmdBuscar)
            Dim cbEstComm As SqlClient.SqlCommandBuilder
            cbEstComm = New SqlClient.SqlCommandBuilder(daBuscar)
            cbEstComm.GetInsertCommand()
            daBuscar.Fill(dtEstadoCUPS)
            'rellenamos el DataTable para el grid con DataTable ruta libreta
            Dim dtLibreta As DataTable = New DataTable
            Dim filtro As String
            Select Case navegarPor
                Case 1
                    ' Integer.Parse throws on non-numeric text, which lands in the outer Catch and
                    ' is shown as a message instead of loading data.
                    filtro = " AND O.NumLibreta=" & Integer.Parse(txtCodRL.Text)
                Case 2
                    filtro = " AND A.CentroTransformacion=" & Integer.Parse(txtCodCT.Text.Trim)
                Case Else
                    filtro = ""
            End Select
            If IsNumeric(txtCodCli1.Text) Then
                If Integer.Parse(txtCodCli1.Text) <> 0 Then
                    filtro = filtro & " AND A.CodAbonado >=" & Integer.Parse(txtCodCli1.Text)
                End If
            End If
            If IsNumeric(txtCodCli2.Text) Then
                If Integer.Parse(txtCodCli2.Text) <> 0 Then
                    filtro = filtro & " AND A.CodAbonado <=" & Integer.Parse(txtCodCli2.Text)
                End If
            End If
            ' Only subscribers whose CondAbo is 'alta' and that have a route order row joined to a
            ' route are returned; a subscriber with several route order rows appears once per row.
            ' Contrato and CodAbonado carry the same value under two names.
            sSql = "SELECT A.Empresa, A.CodAbonado AS Contrato, A.CUPS, A.NombreAbonado as Descripcion, " &
                "L.Nombre AS RutaLectura,A.EmpPeaje,A.CodAbonado" &
                " FROM Abonados A " &
                "INNER JOIN [orden libretas] O ON A.empresa=O.empresa AND A.codabonado=O.codabonado  " &
                "INNER JOIN Libretas L ON O.Empresa=L.Empresa AND O.NumLibreta=L.Codigo " &
                "WHERE A.empresa=@Empresa AND A.CondAbo LIKE 'alta'" & filtro &
                " ORDER BY A.CodAbonado"

            cmdBuscar.CommandText = sSql
            daBuscar = New SqlClient.SqlDataAdapter(cmdBuscar)
            daBuscar.Fill(dtDatos)
            ' Second backwards pass: keeps only subscriber rows whose CUPS is in dtImport's CUPS
            ' column, so the grid ends up as the intersection of the import and the active
            ' subscribers.
            For i As Integer = dtDatos.Rows.Count - 1 To 0 Step -1
                Dim drMatch() As Data.DataRow = dtImport.Select("CUPS='" & dtDatos.Rows(i)("CUPS") & "'")
                If drMatch.Length = 0 Then
                    dtDatos.Rows.RemoveAt(i)
                End If
            Next
            ' One state code and date column pair for each telemanagement state 0 to 3, plus
            ' Facturado, which this method leaves empty.
            dtDatos.Columns.Add("Estado0", GetType(String))
            dtDatos.Columns.Add("Fecha0", GetType(Date))
            dtDatos.Columns.Add("Estado2", GetType(String))
            dtDatos.Columns.Add("Fecha2", GetType(Date))
            dtDatos.Columns.Add("Estado3", GetType(String))
            dtDatos.Columns.Add("Fecha3", GetType(Date))
            dtDatos.Columns.Add("Estado1", GetType(String))
            dtDatos.Columns.Add("Fecha1", GetType(Date))
            dtDatos.Columns.Add("Facturado", GetType(String))
            Dim dtEstados As DataTable = New DataTable
            sSql = "Select * FROM EstadoTelegestionCUPS WHERE Empresa=@Empresa"
            cmdBuscar.CommandText = sSql
            daBuscar = New SqlClient.SqlDataAdapter(cmdBuscar)
            daBuscar.Fill(dtEstados)

            Dim dtEstadosFilt As System.Data.DataTable = New DataTable
            ' If the company has no state rows at all, every new state and date column stays
            ' DBNull.
            If dtEstados.Rows.Count <> 0 Then
                For Each DRD In dtDatos.Rows
                    Dim drMatch() As Data.DataRow = dtEstados.Select("CUPS='" & DRD("CUPS") & "'")
                    If drMatch.Length = 0 Then

                    Else
                        ' For each subscriber, its state rows are copied out and each Estado value
                        ' 0 to 3 fills its own code and FechaCreacion pair. For example, rows with
                        ' Estado 0 and 2 give Estado0 "00" and Estado2 "02", with Estado1 and
                        ' Estado3 left null. Any other Estado value is ignored, and a repeated
                        ' Estado overwrites the earlier one in table order.
                        dtEstadosFilt = drMatch.CopyToDataTable()
                        For Each dre In dtEstadosFilt.Rows
                            Select Case dre("Estado")
                                Case 0
                                    DRD("Estado0") = "00"
                                    DRD("Fecha0") = dre("FechaCreacion")
                                Case 1
                                    DRD("Estado1") = "01"
                                    DRD("Fecha1") = dre("FechaCreacion")
                                Case 2
                                    DRD("Estado2") = "02"
                                    DRD("Fecha2") = dre("FechaCreacion")
                                Case 3
                                    DRD("Estado3") = "03"
                                    DRD("Fecha3") = dre("FechaCreacion")
                            End Select
                        Next
                    End If
                Next
            End If
            ' The grid is bound before FiltrarGrid runs, then the import panel is hidden and the
            ' user is told to choose rows.
            gridDatos.SetDataBinding(dtDatos, "", True)
            FiltrarGrid()
            pnlImportarExcel.Visible = False
            MessageBox.Show("Se han importado los CUPS de la tabla. Seleccione los que desee generar y pulse el botón Generar D1")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub txtRutaExcel_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRutaExcel.KeyPress
        Try
            ' Enter is swallowed and focus moves forward to the next tab stop, wrapping around the
            ' form; any error is ignored.
            If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) Then
                e.Handled = True
                Me.SelectNextControl(sender, True, True, True, True)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtRutaExcel_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRutaExcel.Leave
        Try
            objExcel.Workbooks.Open(txtRutaExcel.Text)
            ' The workbook just opened is the active one, so Sheets lists its sheets. cbHoja is
            ' cleared and refilled each time the box is left.
            cbHoja.Items.Clear()
            For Each hoja In objExcel.Sheets
                cbHoja.Items.Add(hoja.Name)
            Next
            nombreExcel = txtRutaExcel.Text
        Catch ex As Exception
            ' If Open throws, the Clear above is skipped, so cbHoja keeps the previous sheet names
            ' while nombreExcel becomes empty.
            nombreExcel = ""
        End Try
    End Sub
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbPot.CheckedChanged, rbTipo.CheckedChanged
        Try
            ' Nothing happens until ini is True, so the handlers do not run their filtering before
            ' it is set.
            If Not ini Then
                Exit Sub
            End If
            If rbTipo.Checked Then
                txtPotDesde.Visible = False
                txtPotHasta.Visible = False
                lbPotDesde.Visible = False
                lbPotHasta.Visible = False
                lbTipo.Visible = True
                cbTipoPot.Visible = True
            Else
                txtPotDesde.Visible = True
                txtPotHasta.Visible = True
                lbPotDesde.Visible = True
                lbPotHasta.Visible = True
                lbTipo.Visible = False
                cbTipoPot.Visible = False
            End If
            FiltrarClientes()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Digits and Backspace pass; only one decimal separator, '.' or ',', is allowed in total, so
    ''' after "12.5" a ',' is blocked. Enter is swallowed, sets index to 3 and re-runs
    ''' FiltrarClientes; any other key is blocked.
    ''' </summary>
    Private Sub txtPot_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPotHasta.KeyPress, _
        txtPotDesde.KeyPress
        Try
            If IsNumeric(e.KeyChar) Then
                e.Handled = False
            ElseIf e.KeyChar = "." Or e.KeyChar = "," Then
                If sender.Text.ToString.Contains(".") Or sender.Text.ToString.Contains(",") Then
                    e.Handled = True
                Else
                    e.Handled = False
                End If
            Else
                If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Back) Then 'el keychar lo dejo pasar, es el retroceso
                    e.Handled = False
                Else
                    If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) Then
                        e.Handled = True
                        index = 3
                        FiltrarClientes()
                    Else
                        e.Handled = True
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Takes the latest reading and the latest open period for the row's contract, can raise
    ''' warnings about existing readings, and returns whether the two line up. If an exception is
    ''' caught, the function ends with no Return, so it gives False.
    ''' </summary>
    Private Function ComprobarFacturacionCUPS(ByVal drow As DataRow) As Boolean
        Try
            Dim dtLecturasCUPS As DataTable
            If dtLecturas.Select("CodAbonado=" & drow("Contrato")).Length > 0 Then
                dtLecturasCUPS = dtLecturas.Select("CodAbonado=" & drow("Contrato")).CopyToDataTable()

                ' Narrows to the highest year first, then to the highest bimester within that
                ' year. For example, rows (Y,11), (Y+1,2) and (Y+1,4) leave only (Y+1,4).
                dtLecturasCUPS = dtLecturasCUPS.Select("AñoLectura= " & dtLecturasCUPS.Compute("Max(AñoLectura)", "")).CopyToDataTable()
                dtLecturasCUPS = dtLecturasCUPS.Select("BimLectura= " & dtLecturasCUPS.Compute("Max(BimLectura)", "")).CopyToDataTable()
            Else
                ' An empty clone with the same columns lets the later Rows.Count checks and column
                ' lookups run without a null table.
                dtLecturasCUPS = dtLecturas.Clone
            End If
            Dim dtPeriodosAbierto As DataTable
            If dtPeriodosCUPS.Select("CodAbonado= " & drow("Contrato")).Length > 0 Then
                dtPeriodosAbierto = dtPeriodosCUPS.Select("CodAbonado= " & drow("Contrato")).CopyToDataTable()
                dtPeriodosAbierto = dtPeriodosAbierto.Select("AñoLectura= " & dtPeriodosAbierto.Compute("Max(AñoLectura)", "")).CopyToDataTable()
                dtPeriodosAbierto = dtPeriodosAbierto.Select("BimLectura= " & dtPeriodosAbierto.Compute("Max(BimLectura)", "")).CopyToDataTable()
            Else
                dtPeriodosAbierto = dtPeriodosCUPS.Clone
            End If
            If dtLecturasCUPS.Rows.Count > 0 Then
                ' Warnings are raised only when overwriting is not selected and Meses is 2, and
                ' they never change the return value. With txtAño Y and txtMes 5, a reading at
                ' (Y,4) gives code 2, while (Y,5) or any later year gives code 1. A reading at
                ' bimester 12 of the year before, with month 1, gives code 2.
                If Not sobreescribirLecturaExiste Then 'Si no se ha marcado la opcion de sobreescribir facturaciones existentes
                    If drow("Meses") = 2 Then
                        If dtLecturasCUPS(0)("AñoLectura") > Integer.Parse(txtAño.Text) Then
                            AvisoErrorLecturas(drow, 1)
                        ElseIf dtLecturasCUPS(0)("AñoLectura") = Integer.Parse(txtAño.Text) Then
                            If dtLecturasCUPS(0)("BimLectura") > Integer.Parse(txtMes.Text) - 1 Then
                                AvisoErrorLecturas(drow, 1)
                            ElseIf dtLecturasCUPS(0)("BimLectura") = Integer.Parse(txtMes.Text) - 1 Then
                                AvisoErrorLecturas(drow, 2)
                            End If
                        ElseIf dtLecturasCUPS(0)("AñoLectura") = Integer.Parse(txtAño.Text) - 1 _
                        AndAlso dtLecturasCUPS(0)("BimLectura") = 12 AndAlso Integer.Parse(txtMes.Text) = 1 Then
                            AvisoErrorLecturas(drow, 2)
                        End If
                    End If
                End If
            End If
            ' True when the contract has neither a reading nor an open period, and always True
            ' when Meses is 1.
            If dtLecturasCUPS.Rows.Count = 0 AndAlso dtPeriodosAbierto.Rows.Count = 0 Then
                Return True
            End If
            If drow("Meses") = 1 Then
                Return True
            End If
            If dtPeriodosCUPS.Rows.Count = 0 AndAlso dtLecturasCUPS.Rows.Count = 0 Then
                Return True
            End If
            ' These checks look at the whole dtPeriodosCUPS table, not at this contract's rows, so
            ' False here means that table is empty while a reading exists, or the contract has no
            ' reading while the table has rows.
            If dtPeriodosCUPS.Rows.Count = 0 OrElse dtLecturasCUPS.Rows.Count = 0 Then
                Return False
            End If
            ' Otherwise True only when the open period and the latest reading have the same year
            ' and bimester.
            If dtPeriodosAbierto.Rows.Count > 0 Then
                If dtLecturasCUPS.Rows.Count > 0 Then
                    If dtPeriodosAbierto(0)("AñoLectura") = dtLecturasCUPS(0)("AñoLectura") Then
                        If dtPeriodosAbierto(0)("BimLectura") = dtLecturasCUPS(0)("BimLectura") Then
                            Return True
                        End If
                    End If
                End If
            End If
            Return False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Function
    Private Sub txtAño_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAño.KeyPress
        Try
            ' Allows up to four digits; the length check counts the current text, so with four
            ' characters typed even replacing a selection is blocked. Backspace is always let
            ' through by the check below.
            If Not IsNumeric(e.KeyChar) Then
                e.Handled = True
            Else
                If txtAño.Text.Length < 4 Then
                Else
                    e.Handled = True
                End If
            End If
            If e.KeyChar = Chr(Keys.Back) Then
                e.Handled = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub txtMes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMes.KeyPress
        Try
            ' Allows at most two digits; the value is not checked against a month range here.
            If Not IsNumeric(e.KeyChar) Then
                e.Handled = True
            Else
                If txtMes.Text.Length < 2 Then
                Else
                    e.Handled = True
                End If
            End If
            If e.KeyChar = Chr(Keys.Back) Then
                e.Handled = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub cbEstado_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbEstado.SelectedIndexChanged
        Try
            ' Only the first two characters of the combo text decide: "01" or "03" shows the
            ' monthly period group on top, anything else, or text of two characters or fewer,
            ' hides it.
            If cbEstado.Text.Length > 2 Then
                Select Case cbEstado.Text.Substring(0, 2)
                    Case "01", "03"
                        gbPerMensual.Visible = True
                        gbPerMensual.BringToFront()
                    Case Else
                        gbPerMensual.Visible = False
                End Select
            Else
                gbPerMensual.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class

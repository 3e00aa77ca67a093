' Transfers consumption data to abonados and repairs the consumption table that results, and adds
' placeholder-text behaviour to the filter controls. The batch button selects active abonados with
' no rows in ABONADOSCONSUMOS and calls TraspasarConsumosAltas for each one, then exports the
' per-row log in dtLog to Excel. The single-abonado path can first delete an abonado's existing
' rows and then makes the same call. The review button runs RepasarAbonadosConsumos for each
' abonado, which rewrites FechaInicial, Año and Periodo in memory and saves them in one update.
' The routines share form-level state: the dbSIGE connection, CodigoEmpresa, dtLog, iLogTraspaso,
' traspasadoEste and the traspasados counter, which each batch resets before it loops.
Imports System.Data.SqlClient
Imports System.Math

Partial Public Class SIPS
    Inherits System.Windows.Forms.Form

#Region "Funciones form"
    ''' <summary>
    ''' Each filter combo shows a grey hint such as "Tarifa..." while it is empty. GotFocus clears
    ''' the hint only if it is still the exact hint text, so text the user typed is kept.
    ''' </summary>
    Private Sub cmbFiltroTarifa_GotFocus(sender As Object, e As EventArgs) Handles cmbFiltroTarifa.GotFocus
        If cmbFiltroTarifa.Text = "Tarifa..." Then
            cmbFiltroTarifa.Text = ""
            cmbFiltroTarifa.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' On leaving the combo, empty text or text that is still the hint turns back into the grey
    ''' hint. Any other value is forced to black, so a selected value never stays grey.
    ''' </summary>
    Private Sub cmbFiltroTarifa_LostFocus(sender As Object, e As EventArgs) Handles cmbFiltroTarifa.LostFocus
        If cmbFiltroTarifa.Text = "" Or cmbFiltroTarifa.Text = "Tarifa..." Then
            cmbFiltroTarifa.Text = "Tarifa..."
            cmbFiltroTarifa.ForeColor = Color.Gray
        Else
            cmbFiltroTarifa.ForeColor = Color.Black
        End If
    End Sub

    Private Sub cmbFiltroTarifaV1_GotFocus(sender As Object, e As EventArgs) Handles cmbFiltroTarifaV1.GotFocus
        If cmbFiltroTarifaV1.Text = "Tarifa..." Then
            cmbFiltroTarifaV1.Text = ""
            cmbFiltroTarifaV1.ForeColor = Color.Black
        End If
    End Sub

    Private Sub cmbFiltroTarifaV1_LostFocus(sender As Object, e As EventArgs) Handles cmbFiltroTarifaV1.LostFocus
        If cmbFiltroTarifaV1.Text = "" Or cmbFiltroTarifaV1.Text = "Tarifa..." Then
            cmbFiltroTarifaV1.Text = "Tarifa..."
            cmbFiltroTarifaV1.ForeColor = Color.Gray
        Else
            cmbFiltroTarifaV1.ForeColor = Color.Black
        End If
    End Sub

    Private Sub cmbFiltrocodigoEmpresaDistribuidora_GotFocus(sender As Object, e As EventArgs) Handles cmbFiltroDistribuidora.GotFocus
        If cmbFiltroDistribuidora.Text = "Distribuidora..." Then
            cmbFiltroDistribuidora.Text = ""
            cmbFiltroDistribuidora.ForeColor = Color.Black
        End If
    End Sub

    Private Sub cmbFiltrocodigoEmpresaDistribuidora_LostFocus(sender As Object, e As EventArgs) Handles cmbFiltroDistribuidora.LostFocus
        If cmbFiltroDistribuidora.Text = "" Or cmbFiltroDistribuidora.Text = "Distribuidora..." Then
            cmbFiltroDistribuidora.Text = "Distribuidora..."
            cmbFiltroDistribuidora.ForeColor = Color.Gray
        Else
            cmbFiltroDistribuidora.ForeColor = Color.Black
        End If
    End Sub

    Private Sub cmbFiltrocodigoEmpresaDistribuidoraV1_GotFocus(sender As Object, e As EventArgs) Handles cmbFiltroDistribuidoraV1.GotFocus
        If cmbFiltroDistribuidoraV1.Text = "Distribuidora..." Then
            cmbFiltroDistribuidoraV1.Text = ""
            cmbFiltroDistribuidoraV1.ForeColor = Color.Black
        End If
    End Sub

    Private Sub cmbFiltrocodigoEmpresaDistribuidoraV1_LostFocus(sender As Object, e As EventArgs) Handles cmbFiltroDistribuidoraV1.LostFocus
        If cmbFiltroDistribuidoraV1.Text = "" Or cmbFiltroDistribuidoraV1.Text = "Distribuidora..." Then
            cmbFiltroDistribuidoraV1.Text = "Distribuidora..."
            cmbFiltroDistribuidoraV1.ForeColor = Color.Gray
        Else
            cmbFiltroDistribuidoraV1.ForeColor = Color.Black
        End If
    End Sub

    Private Sub cmbFiltroProvincia_GotFocus(sender As Object, e As EventArgs) Handles cmbFiltroProvincia.GotFocus
        If cmbFiltroProvincia.Text = "Provincia..." Then
            cmbFiltroProvincia.Text = ""
            cmbFiltroProvincia.ForeColor = Color.Black
        End If
    End Sub

    Private Sub cmbFiltroProvincia_LostFocus(sender As Object, e As EventArgs) Handles cmbFiltroProvincia.LostFocus
        If cmbFiltroProvincia.Text = "" Or cmbFiltroProvincia.Text = "Provincia..." Then
            cmbFiltroProvincia.Text = "Provincia..."
            cmbFiltroProvincia.ForeColor = Color.Gray
        Else
            cmbFiltroProvincia.ForeColor = Color.Black
        End If
    End Sub

    Private Sub cmbFiltroProvinciaV1_GotFocus(sender As Object, e As EventArgs) Handles cmbFiltroProvinciaV1.GotFocus
        If cmbFiltroProvinciaV1.Text = "Provincia..." Then
            cmbFiltroProvinciaV1.Text = ""
            cmbFiltroProvinciaV1.ForeColor = Color.Black
        End If
    End Sub

    Private Sub cmbFiltroProvinciaV1_LostFocus(sender As Object, e As EventArgs) Handles cmbFiltroProvinciaV1.LostFocus
        If cmbFiltroProvinciaV1.Text = "" Or cmbFiltroProvinciaV1.Text = "Provincia..." Then
            cmbFiltroProvinciaV1.Text = "Provincia..."
            cmbFiltroProvinciaV1.ForeColor = Color.Gray
        Else
            cmbFiltroProvinciaV1.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Unlike the combos, this only restores the hint when the box is empty. It does not need to
    ''' set black for other text, because GotFocus already did when the hint was cleared.
    ''' </summary>
    Private Sub txtFiltroNombreV1_LostFocus(sender As Object, e As EventArgs) Handles txtFiltroNombreV1.LostFocus
        If txtFiltroNombreV1.Text = "" Then
            txtFiltroNombreV1.Text = "Nombre..."
            txtFiltroNombreV1.ForeColor = Color.Gray
        End If
    End Sub

    Private Sub txtFiltroNombreV1_GotFocus(sender As Object, e As EventArgs) Handles txtFiltroNombreV1.GotFocus
        If txtFiltroNombreV1.Text = "Nombre..." Then
            txtFiltroNombreV1.Text = ""
            txtFiltroNombreV1.ForeColor = Color.Black
        End If
    End Sub
    Private Sub btnLimpiarFiltros_Click(sender As Object, e As EventArgs)
        limpiarFiltros()
    End Sub

    Private Sub btnLimpiarFiltrosV1_Click(sender As Object, e As EventArgs)
        limpiarFiltrosV1()
    End Sub

    Private Sub btnActualizar_Click(sender As Object, e As EventArgs)
        recargarGrid()
    End Sub

    Private Sub btnActualizarV1_Click(sender As Object, e As EventArgs)
        recargarGrid()
    End Sub
#End Region

    ''' <summary>
    ''' Returns True for any non-empty code that is not in the list below, and False for an empty
    ''' code or a listed one. For example, "21" gives False and "31" gives True. The result is
    ''' passed as the last argument of TraspasarConsumosAltas.
    ''' </summary>
    Private Function esCNMC(distri As String) As Boolean
        Try
            If distri = "" Then Return False
            Dim distribuidorasCNMC As New List(Of String) From {"21", "22", "23", "24", "26", "27", "29", "32", "33",
                "288", "363"}
            ' Matching is exact string equality, so a code with padding or leading zeros will not
            ' match a list entry and returns True.
            Return (Not distribuidorasCNMC.Contains(distri))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End Try
    End Function

    Private Sub cmbDist_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cmbRevDis.KeyPress

        ' Only Enter (character code 13) reaches the combo. Every other key is swallowed, so the
        ' value can only change by picking from the list.
        If Asc(e.KeyChar) <> 13 Then e.Handled = True ' Desactivamos el evento de escritura

    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click

        Try
            Me.Close()
        Catch exc As Exception
            MessageBox.Show(exc.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' With On Error GoTo, any failure inside the loop or the export jumps straight to the handler.
    ''' The rows after the failing one are not processed, and no log is exported.
    ''' </summary>
    Private Sub btnTraspasoALTAS_Click(sender As Object, e As EventArgs) Handles btnTraspasoALTAS.Click

        '--------------------------------------------------------------------------------------------
        ' TRASPASO DE CONSUMOS DEL SIPS A ABONADOS EN ALTA SIN CONSUMOS
        '--------------------------------------------------------------------------------------------

        'Cuidado con peajes fijos
        On Error GoTo ErrorTraspasoAltas

        If MessageBox.Show("¿Está seguro que desea traspasar los consumos del SIPS a los Abonados en alta SIN consumos?" + vbCrLf + "¡El proceso puede tardar unos minutos!", "Welnerio", MessageBoxButtons.YesNo) = DialogResult.Yes Then

            ' traspasados is form-level and is also used by the review pass, so it must be zeroed
            ' before each batch count.
            traspasados = 0

            Cursor.Current = Cursors.WaitCursor

            ' Selects abonados of the current company in state ALTA that have no row at all in
            ' ABONADOSCONSUMOS. The join to TARIFASPEAJES gives the tariff text, and CUPS is cut
            ' to its first 20 characters.
            Dim comandoSQL As New SqlCommand("SELECT left(a.CUPS,20) as CUPS, a.CODABONADO, t.texto as TARIFA, a.emppeaje FROM ABONADOS A, TARIFASPEAJES t WHERE a.tarifapeaje = t.Codigo and NOT CODABONADO IN (SELECT DISTINCT CLIENTE FROM ABONADOSCONSUMOS) AND CONDABO='ALTA' and A.EMPRESA = @EMPRESA", dbSIGE)
            comandoSQL.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            Dim dataAdaptadorV1 As New SqlDataAdapter(comandoSQL)
            dtLog = New DataTable
            dataAdaptadorV1.Fill(dtLog)

            ' The log column is added after Fill, so it starts as DBNull for every row. It is
            ' written as "Resultado" later, which still resolves because DataTable column lookup
            ' ignores case when there is only one match.
            dtLog.Columns.Add("RESULTADO")

            pbr.Value = 0
            ' On an empty result the loop does not run, the export produces only a header row, and
            ' the message reports 0.
            pbr.Maximum = dtLog.Rows.Count
            For i = 0 To dtLog.Rows.Count - 1
                ' iLogTraspaso points at the current log row, so that the result for this abonado
                ' can be stored in that row of dtLog.
                iLogTraspaso = i
                pbr.Value = i + 1
                pbr.Refresh()
                ' Reset for every row, so the counter rises only when this row's call leaves
                ' traspasadoEste True. A success on an earlier row cannot carry over.
                traspasadoEste = False
                If dtLog.Rows(i)("TARIFA").ToString.Trim() = "" Then
                    dtLog.Rows(iLogTraspaso)("Resultado") = "CUP sin tarifa"
                Else
                    ' The tariff text loses every "." and every "A" before it is passed on; for
                    ' example "2.0A" becomes "20". The distributor code from emppeaje goes through
                    ' esCNMC to give a Boolean.
                    TraspasarConsumosAltas(dtLog.Rows(i)("CUPS"), CInt(dtLog.Rows(i)("CODABONADO")), dtLog.Rows(i)("TARIFA").ToString().Replace(".", "").Replace("A", ""), esCNMC(dtLog.Rows(i)("emppeaje").ToString))
                    If traspasadoEste Then
                        traspasados = traspasados + 1
                    End If
                End If
            Next

            'Exportar excel
            ExportarAExcel(dtLog)

            Cursor.Current = Cursors.Default
            MessageBox.Show("Proceso Completado, se importaron " & traspasados & " registros.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            pbr.Value = 0
        End If

        Exit Sub
' Shows the error text only. The progress bar keeps its partial value, and traspasados keeps the
' count reached so far.
ErrorTraspasoAltas:

        MessageBox.Show(Err.Description, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Sub

    ''' <summary>
    ''' Writes a DataTable into a new, visible Excel workbook. Row 1 holds the bold, coloured,
    ''' bordered column names and the data starts in row 2. Each cell address is built from
    ''' nombreColumna(Columna), with a 1-based counter, plus the row number.
    ''' </summary>
    Private Sub ExportarAExcel(ByVal dtExportar As DataTable)

        On Error GoTo ErrorLectura
        Dim Libro As Microsoft.Office.Interop.Excel.Workbook
        Dim Hoja As Microsoft.Office.Interop.Excel.Worksheet
        Dim Columna As Integer
        Dim celda As Microsoft.Office.Interop.Excel.Range
        Dim Fila As Integer
        Dim rango As Microsoft.Office.Interop.Excel.Range

        ' Abre una nueva instancia en Excel.
        Cursor.Current = Cursors.WaitCursor
        ' The Excel instance is stored in the form field m_Excel and left open for the user. The
        ' workbook is never saved or closed here.
        m_Excel = New Microsoft.Office.Interop.Excel.Application

        Dim culturaSistema As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        ' The thread culture is switched to es-ES before any cell is written; culturaSistema holds the
        ' previous one.
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-ES")

        ' Crea un nuevo libro.
        Libro = m_Excel.Workbooks.Add

        Hoja = Libro.Worksheets(1)

        ' Agrega los datos.
        Columna = 1

        ' Columna2 indexes the DataTable from 0, while Columna is the 1-based sheet column; both
        ' advance together.
        For Columna2 = 0 To dtExportar.Columns.Count - 1
            'NOMBRE COLUMNA
            Hoja.Range(nombreColumna(Columna) & "1").Font.Bold = True
            Hoja.Range(nombreColumna(Columna) & "1").Cells.Interior.ColorIndex = 35
            Hoja.Range(nombreColumna(Columna) & "1").Cells.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalDown).LineStyle =
                Microsoft.Office.Interop.Excel.XlLineStyle.xlLineStyleNone
            Hoja.Range(nombreColumna(Columna) & "1").Cells.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalUp).LineStyle =
                Microsoft.Office.Interop.Excel.XlLineStyle.xlLineStyleNone
            Hoja.Range(nombreColumna(Columna) & "1").Cells.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).LineStyle =
                Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            Hoja.Range(nombreColumna(Columna) & "1").Cells.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).LineStyle =
                Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            Hoja.Range(nombreColumna(Columna) & "1").Cells.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).LineStyle =
                Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            Hoja.Range(nombreColumna(Columna) & "1").Cells.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle =
                Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            Hoja.Range(nombreColumna(Columna) & "1").Value = dtExportar.Columns(Columna2).ColumnName
            Columna = Columna + 1
        Next

        ' Columns B and C are set to text format before values are written, so Excel keeps them as
        ' typed text. For a table with 10 rows the range is B1:C11. In the log from
        ' btnTraspasoALTAS_Click these are CODABONADO and TARIFA.
        With Hoja.Range("B1:C" & dtExportar.Rows.Count + 1)
            .NumberFormat = "@"
        End With

        For Fila = 0 To dtExportar.Rows.Count - 1
            ' Agrega los datos a partir de la fila 2.
            Columna = 1
            For Columna2 = 0 To dtExportar.Columns.Count - 1
                ' Cells are written one at a time through COM, so export time grows with rows ×
                ' columns.
                Hoja.Range(nombreColumna(Columna) & (Fila + 2)).Value = dtExportar.Rows(Fila).Item(Columna2)
                Columna = Columna + 1
            Next Columna2
        Next Fila


        ' Selecciona el rango de datos.
        rango = Hoja.Range("A1:" & nombreColumna(dtExportar.Columns.Count) & dtExportar.Rows.Count + 1)

        ' Lo selecciona.
        rango.Select()

        With rango
            .Columns.AutoFit()
        End With

        m_Excel.DisplayAlerts = False
        Cursor.Current = Cursors.Arrow

        ' Hace visible la instancia.
        m_Excel.Visible = True

        Hoja.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVisible
        Hoja.Activate()

        ' The previous culture is restored only after all cells are written. The error handler's
        ' Resume Next also ends up here, once the sheet exists.
        System.Threading.Thread.CurrentThread.CurrentCulture = culturaSistema

        Exit Sub

ErrorLectura:

        MessageBox.Show(Err.Description, "Welnerio")
        ' If the error came before a worksheet was obtained, for example when Excel cannot be
        ' started, the export stops and the culture is put back. Otherwise the failing statement
        ' is skipped and writing goes on, with one message box for each failure.
        If Hoja Is Nothing Then
            Cursor.Current = Cursors.Default
            If culturaSistema IsNot Nothing Then System.Threading.Thread.CurrentThread.CurrentCulture = culturaSistema
            Exit Sub
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' Transfers consumptions for one abonado. If rows already exist for this company and client,
    ''' the user must confirm, and the old rows are then deleted before the transfer.
    ''' </summary>
    Private Sub TraspasarCupsEnAltaUnico(CUP As String, CodAbonado As Integer, tarifa As String, distri As String)

        Try

            Dim cmd As New SqlCommand("select count(*) from AbonadosConsumos where empresa = @EMPRESA and cliente = @CLIENTE", dbSIGE)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = CodAbonado
            Dim result = cmd.ExecuteScalar
            ' ExecuteScalar returns an Object, and it is compared with 0 through late binding.
            ' Choosing No leaves the existing rows untouched and skips the transfer.
            If result > 0 Then
                If MessageBox.Show("El abonado seleccionado ya tiene consumos. ¿Desea sustituirlos?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                    Exit Sub
                Else
                    ' The delete runs as its own command and is committed before
                    ' TraspasarConsumosAltas starts.
                    Dim cmdBorrarConsumos As New SqlCommand("Delete from AbonadosConsumos where empresa = @EMPRESA and cliente = @CLIENTE", dbSIGE)
                    cmdBorrarConsumos.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    cmdBorrarConsumos.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = CodAbonado
                    cmdBorrarConsumos.ExecuteNonQuery()
                End If
            End If

            ' The batch loop sets this index to the current row. A single transfer uses 0 instead.
            iLogTraspaso = 0
            TraspasarConsumosAltas(CUP, CodAbonado, tarifa, esCNMC(distri))

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Runs RepasarAbonadosConsumos for every abonado that has consumption rows and is not in state
    ''' 'Baja'. traspasados then counts the abonados for which at least one change was flagged.
    ''' </summary>
    Private Sub btnRepaso_Click(sender As Object, e As EventArgs) Handles btnRepaso.Click

        Try

            If MessageBox.Show("¿Está seguro que desea repasar la tabla de los consumos de los Abonados en alta?" + vbCrLf + "¡El proceso puede tardar unos minutos!", "Welnerio", MessageBoxButtons.YesNo) <> DialogResult.Yes Then
                Exit Sub
            End If
            traspasados = 0

            ' This list is not filtered by company, while each repair filters by CodigoEmpresa. An
            ' abonado with no rows for the current company gives an empty table and is not
            ' counted.
            Dim comandoSQL As New SqlCommand("SELECT CODABONADO FROM ABONADOS WHERE CODABONADO IN (SELECT DISTINCT CLIENTE FROM ABONADOSCONSUMOS) and condabo <> 'Baja' ", dbSIGE)
            Dim dataAdaptadorV1 As New SqlDataAdapter(comandoSQL)
            Dim dtCUPS As New DataTable
            dataAdaptadorV1.Fill(dtCUPS)

            pbr2.Value = 0
            pbr2.Maximum = dtCUPS.Rows.Count
            For i = 0 To dtCUPS.Rows.Count - 1
                pbr2.Value = i + 1
                pbr2.Refresh()
                ' Errors for a single abonado are caught and shown inside RepasarAbonadosConsumos,
                ' so the loop goes on to the next one. Only failures in the initial query reach
                ' the Catch below.
                RepasarAbonadosConsumos(CInt(dtCUPS.Rows(i)("CODABONADO")))
            Next

            If traspasados > 0 Then
                MessageBox.Show("Proceso Completado, se retocaron " & traspasados & " registros.", "Welnerio")
            Else
                MessageBox.Show("Proceso Completado.", "Welnerio")
            End If
            pbr2.Value = 0

        Catch ex As Exception
            MessageBox.Show("Se produjo un error durante el proceso de repaso" & vbCrLf & "(" & ex.Message & ")", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Loads one client's consumption rows in FechaFinal order and chains each FechaInicial to the
    ''' previous FechaFinal. It also fills a missing Año or Periodo from FechaFinal, then saves
    ''' everything in a single adapter update. It returns True on success and False after showing an
    ''' error.
    ''' </summary>
    Private Function RepasarAbonadosConsumos(Cliente As Integer)

        Try
            Dim retocadoEste As Boolean = False

            Dim cmd As New SqlCommand("SELECT * FROM ABONADOSCONSUMOS WHERE CLIENTE=@CLIENTE AND EMPRESA = @EMPRESA order by fechafinal", dbSIGE)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = Cliente
            Dim da As New SqlDataAdapter(cmd)
            Dim dt As New DataTable

            ' SqlCommandBuilder derives the UPDATE statement from the SELECT *. That only works if
            ' the table exposes a primary key; otherwise GetUpdateCommand throws and the Catch
            ' reports it.
            Dim cmdb = New SqlCommandBuilder(da)
            da.UpdateCommand = cmdb.GetUpdateCommand

            da.Fill(dt)
            Dim fechaMuidaActual As Date
            Dim fechaSiguiente As Date
            Dim mesesDif As Long
            For index = 0 To dt.Rows.Count - 1
                If index > 0 Then
                    If Date.TryParse(dt.Rows(index)("FechaFinal"), fechaSiguiente) Then
                        ' DateDiff in months counts calendar month boundaries. With a previous end
                        ' of 31/03 and this end of 30/06 the gap is 3, so the period starts at
                        ' 31/03. With 31/01 and 31/07 the gap is 6, so the start becomes 30/06,
                        ' since AddMonths clamps to the month's last day.
                        mesesDif = DateDiff(DateInterval.Month, fechaMuidaActual, fechaSiguiente)
                        If (mesesDif < 4) Then
                            dt.Rows(index)("FechaInicial") = fechaMuidaActual
                        Else
                            dt.Rows(index)("FechaInicial") = fechaSiguiente.AddMonths(-1)
                        End If
                        fechaMuidaActual = fechaSiguiente
                        ' The flag is set for every later row whose FechaFinal parses, whether or
                        ' not the value changed, so any client with two or more such rows is
                        ' counted.
                        retocadoEste = True
                    End If
                Else
                    If Date.TryParse(dt.Rows(index)("FechaFinal"), fechaSiguiente) Then
                        ' The first row only gets a new start when FechaInicial is missing or
                        ' later than FechaFinal. If its FechaFinal does not parse,
                        ' fechaMuidaActual stays at Date's default value, so the next row's gap is
                        ' huge and that row takes the one-month-back start.
                        If dt.Rows(index)("FechaInicial") Is DBNull.Value OrElse Date.Compare(Date.Parse(dt.Rows(index)("FechaInicial")), fechaSiguiente) > 0 Then
                            dt.Rows(index)("FechaInicial") = fechaSiguiente.AddMonths(-1)
                            retocadoEste = True
                        End If
                        fechaMuidaActual = fechaSiguiente
                    End If
                End If

                ' Date.Parse throws when FechaFinal cannot be parsed. Because Update runs only
                ' after the loop, such an error leaves all of this client's rows unchanged in the
                ' database.
                If dt.Rows(index)("Año") Is DBNull.Value Then
                    dt.Rows(index)("Año") = Date.Parse(dt.Rows(index)("FechaFinal")).Year
                    retocadoEste = True
                End If
                If dt.Rows(index)("Periodo") Is DBNull.Value Then
                    dt.Rows(index)("Periodo") = Date.Parse(dt.Rows(index)("FechaFinal")).Month
                    retocadoEste = True
                End If

            Next


            If retocadoEste Then traspasados += 1
            ' Only rows modified in dt are sent. When nothing changed, no statements run.
            da.Update(dt)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            Return False
        End Try
        Return True
    End Function

End Class

Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports hypertable
Partial Public Class SIPS
    Inherits System.Windows.Forms.Form

    Private Sub btnFicheroImportar_Click(sender As Object, e As EventArgs) Handles btnFicheroImportar.Click
        Try
            ' FileName is copied whatever the dialog result is, so after a cancel the box holds
            ' whatever FileName held when the dialog closed.
            OpenFile.ShowDialog()
            txtFicheroImportar.Text = OpenFile.FileName
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub btnCerrarImportar_Click(sender As Object, e As EventArgs) Handles btnCerrarImportar.Click
        pnlImportarExcel.Visible = False
    End Sub

    Private Sub btnActualizarConsumos_Click(sender As Object, e As EventArgs) Handles btnActualizarConsumos.Click
        Try
            ' Any answer other than Yes returns before any query runs or the progress bar changes.
            If MessageBox.Show("¿Está seguro que desea actualizar los consumos del SIPS a los Abonados en alta?" & vbCrLf & "¡El proceso puede tardar unos minutos!", "Welnerio", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If
            traspasados = 0
            ' Subscribers whose CONDABO is 'Baja' are excluded, and the company comes from
            ' CodigoEmpresa as a parameter. The left join adds no selected columns, so DISTINCT
            ' collapses the repeated rows it would add.
            Dim sqlcupss As New SqlCommand("SELECT distinct a.CUPS as CUPS, a.CODABONADO, t.texto AS TARIFA, a.emppeaje FROM tarifaspeajes t, ABONADOS A left join abonadosconsumos c on a.empresa = c.empresa and a.codabonado = c.cliente  WHERE a.empresa = t.empresa and a.tarifapeaje = t.codigo and a.CONDABO <> 'Baja' and A.EMPRESA = @empresa", dbSIGE)
            sqlcupss.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            Dim dascupss As New SqlDataAdapter(sqlcupss)
            dtLog = New DataTable()
            dascupss.Fill(dtLog)
            ' RESULTADO is added after the fill, so every fetched row carries the column when the
            ' table is exported at the end.
            dtLog.Columns.Add("RESULTADO")
            pbr3.Value = 0
            ' The bar's range equals the row count. It advances by one per subscriber and is reset
            ' to zero after the export.
            pbr3.Maximum = dtLog.Rows.Count
            If dtLog.Rows.Count > 0 Then
                Dim itcr As Integer = 0
                For Each dtrReader In dtLog.Rows
                    ' The zero-based index of the row being processed is published in iLogTraspaso
                    ' before each call, in the same order as dtLog.Rows.
                    iLogTraspaso = itcr
                    ' The tariff text loses every dot and every capital A, e.g. "2.0A" becomes
                    ' "20" and "3.1A" becomes "31". The toll company code is reduced to a flag by
                    ' esCNMC.
                    TraspasarConsumosAltas(dtrReader("CUPS").ToString(), dtrReader("CODABONADO").ToString(), dtrReader("TARIFA").ToString().Replace(".", "").Replace("A", ""), esCNMC(dtrReader("emppeaje").ToString()))
                    pbr3.Value += 1
                    pbr3.Refresh()
                    itcr += 1
                Next
            End If
            ' The export runs even when no subscriber was selected, in which case the table has
            ' only its columns.
            ExportarAExcel(dtLog)
            MessageBox.Show("Proceso Completado.", "Welnerio")
            pbr3.Value = 0
        Catch ex As Exception
            ' An exception ends the loop at the current row and skips the export. Rows already
            ' handed to TraspasarConsumosAltas are not undone here.
            MessageBox.Show("Se produjo un error durante el proceso de repaso" & vbCrLf & "(" & ex.Message & ")", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Returns every row of SIPSTraspasados. Any failure yields an empty DataTable instead, so
    ''' callers see an error and an empty table the same way.
    ''' </summary>
    Private Function dameTraspasados() As DataTable
        Try
            Dim cmdTraspasados As New SqlCommand()
            cmdTraspasados.Connection = dbSIGE
            Dim dataSource As New DataTable()
            cmdTraspasados.CommandText = "select * from SIPSTraspasados"
            Dim dataAdapter As New SqlDataAdapter(cmdTraspasados)
            dataAdapter.Fill(dataSource)


            Return dataSource
        Catch ex As Exception

            Return New DataTable()
        End Try
    End Function

    ''' <summary>
    ''' Both boxes are only checked for being non-empty, not for an existing file or sheet.
    ''' </summary>
    Private Sub btnBuscarCups_Click(sender As Object, e As EventArgs) Handles btnBuscarCups.Click
        If txtFicheroImportar.Text = "" Then
            MessageBox.Show("Debe seleccionar un fichero", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        ElseIf txtHojaImportar.Text = "" Then
            MessageBox.Show("Debe indicar el nombre de la hoja", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        Else
            Try
                ficheroImportar = txtFicheroImportar.Text
                hojaImportar = txtHojaImportar.Text
                traspasados = 0
                ' Handles clauses require a WithEvents field, so assigning a fresh worker attaches
                ' DoWork and RunWorkerCompleted to the new instance automatically.
                BuscarExcelBG = New BackgroundWorker
                reemplazarExistentes = 0
                ' The worker runs asynchronously, so the panel is hidden and the file box cleared
                ' while the search is still running. Results appear later through
                ' RunWorkerCompleted.
                BuscarExcelBG.RunWorkerAsync(False)
                pnlImportarExcel.Visible = False
                txtFicheroImportar.Text = ""
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End Try

        End If
    End Sub
    Private Sub BuscarExcelBG_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BuscarExcelBG.DoWork
        Try
            Dim dsExcel As New DataSet
            ' HDR=NO makes the first sheet row data rather than headers, so column 0 of every row,
            ' including a title row, is treated as a code. IMEX=1 reads mixed columns as text.
            ' [name$] addresses the whole worksheet.
            Dim strPath As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & ficheroImportar & ";Extended Properties='Excel 8.0;HDR=NO;IMEX=1'"
            Dim DbAOT As New OleDbDataAdapter("SELECT * FROM [" & hojaImportar & "$]", strPath)
            DbAOT.Fill(dsExcel)

            conectarHT()
            conTotal = 0
            Dim ns As INamespace = Client.OpenNamespace(nombreBD)
            table = ns.OpenTable("Datos")

            Dim scan_spec As New ScanSpec()
            scan_spec.KeysOnly = True
            scan_spec.ScanAndFilter = True

            scan_spec.MaxRows = 15000

            If dsExcel.Tables(0).Rows.Count > 0 Then
                dtCupsExcel = New DataTable
                ' The copy is kept in the shared dtCupsExcel, which the unmatched pass below walks
                ' again.
                dtCupsExcel = dsExcel.Tables(0).Copy
                cupsDesdeExcel = True

                Dim lCups As New List(Of String)
                Dim lCupsBD As New List(Of String)
                ' Only cells of 20 or more characters become keys, cut to their first 20
                ' characters. A 22-character value keeps its first 20; a 19-character value is
                ' dropped here but still checked in the unmatched pass.
                For Each rowDT As DataRow In dtCupsExcel.Rows
                    If rowDT(0).ToString.Length >= 20 Then
                        lCups.Add(rowDT(0).Substring(0, 20))
                    End If
                Next
                ' When no cell is long enough, an empty one-page result is stored and the method
                ' returns with conTotal at zero and NoEncontrados unchanged.
                If lCups.Count = 0 Then
                    'No hay ni Excel - Salir
                    toddo = New Todo
                    toddo.Paginas = New List(Of Pagina)
                    toddo.Paginas.Add(New Pagina)
                    toddo.Paginas(0).nPagina = 1
                    toddo.Paginas(0).Abonados = New List(Of Abonado)
                    Exit Sub
                End If
                ' A new spec lists every 20-character key as a row and has only KeysOnly set, so
                ' the scan returns just the keys of rows that exist.
                scan_spec = New ScanSpec().AddRow(lCups)
                scan_spec.KeysOnly = True


                Using scanner As ITableScanner = table.CreateScanner(scan_spec)
                ' The result starts with page 1 holding an empty list, so RunWorkerCompleted can
                ' read Paginas(0) even when nothing matches.
                toddo = New Todo
                toddo.Paginas = New List(Of Pagina)
                toddo.Paginas.Add(New Pagina)
                toddo.Paginas(0).nPagina = 1
                toddo.Paginas(0).Abonados = New List(Of Abonado)
                Dim pag = 1
                Dim cell As New Cell()
                Dim Anterior As String = ""
                While scanner.Next(cell)
                    ' Keys not starting with "ES" are skipped and never counted.
                    If Not cell.Key.Row.StartsWith("ES") Then
                        Continue While
                    End If
                    ' Comparing with the previous key alone removes repeats, because the scanner
                    ' returns cells sorted by row, so a row with several cells yields its key
                    ' several times in a run.
                    If Anterior = cell.Key.Row Then
                        Continue While
                    End If
                    ' A new page is opened just before the 101st entry. For example, 250 matches
                    ' give pages 1, 2 and 3 holding 100, 100 and 50.
                    If toddo.Paginas(toddo.Paginas.Count - 1).Abonados.Count = 100 Then
                        pag += 1
                        toddo.Paginas.Add(New Pagina)
                        toddo.Paginas(toddo.Paginas.Count - 1).nPagina = pag
                        toddo.Paginas(toddo.Paginas.Count - 1).Abonados = New List(Of Abonado)
                    End If
                    Dim Abon As Abonado = New Abonado
                    Abon.CUPS = cell.Key.Row
                    Anterior = Abon.CUPS
                    ' conTotal counts distinct matched keys, and lCupsBD keeps them for the
                    ' unmatched pass.
                    conTotal += 1
                    lCupsBD.Add(Anterior)
                    toddo.Paginas(toddo.Paginas.Count - 1).Abonados.Add(Abon)
                End While
                End Using
                NoEncontrados = ""
                ' The unmatched pass runs only when matches are fewer than sheet rows, blank and
                ' short rows included. For example, 50 rows with 48 matches are checked, while 50
                ' rows with 50 matches report nothing.
                If conTotal < dtCupsExcel.Rows.Count Then
                    For Each rowDTE As DataRow In dtCupsExcel.Rows
                        Dim Encontrado As Boolean = False
                        ' A row counts as found when its first 20 characters equal a matched key.
                        ' A blank cell counts as found on the first comparison, so blank rows stay
                        ' out of the report only when at least one key matched. Rows shorter than
                        ' 20 characters never match and are reported in full.
                        For Each cup As String In lCupsBD
                            If Not rowDTE(0).ToString = "" Then
                                If rowDTE(0).ToString.Length >= 20 AndAlso rowDTE(0).ToString.Substring(0, 20) = cup.Substring(0, 20) Then
                                    Encontrado = True
                                    Exit For
                                End If
                            Else
                                Encontrado = True
                                Exit For
                            End If
                        Next
                        If Encontrado = False Then
                            ' Unmatched codes are joined with ", " in sheet order, e.g. "A, B, C".
                            If NoEncontrados = "" Then
                                NoEncontrados = rowDTE(0).ToString
                            Else
                                NoEncontrados &= ", " & rowDTE(0).ToString
                            End If
                        End If
                    Next
                Else
                    NoEncontrados = ""
                End If
            Else
                ' An empty sheet clears dtCupsExcel and cupsDesdeExcel and stores an empty
                ' one-page result, leaving NoEncontrados as it was.
                dtCupsExcel = Nothing
                cupsDesdeExcel = False
                toddo = New Todo
                toddo.Paginas = New List(Of Pagina)
                toddo.Paginas.Add(New Pagina)
                toddo.Paginas(0).nPagina = 1
                toddo.Paginas(0).Abonados = New List(Of Abonado)
            End If
        Catch ex As Exception
            ' On failure an empty one-page result replaces toddo, so the completion handler
            ' reports no matches rather than showing earlier pages.
            MessageBox.Show(ex.Message, "Welnerio")
            toddo = New Todo
            toddo.Paginas = New List(Of Pagina)
            toddo.Paginas.Add(New Pagina)
            toddo.Paginas(0).nPagina = 1
            toddo.Paginas(0).Abonados = New List(Of Abonado)
        End Try
    End Sub

    Private Sub BuscarExcelBG_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BuscarExcelBG.ProgressChanged
    End Sub


    Private Sub BuscarExcelBG_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BuscarExcelBG.RunWorkerCompleted
        Try
            ' Every completed search restarts the view at the first page.
            paginaMostrada = 0
            If Not toddo.Paginas Is Nothing Then
                ' An empty first page means no key matched. The grid is still bound to that empty
                ' list, so earlier rows disappear from it.
                If toddo.Paginas(0).Abonados.Count = 0 Then
                    lblTotal.Text = "0 coincidencias"
                    lblPagina.Text = "Página 0 de 0"
                    gridDatos.SetDataBinding(toddo.Paginas.Item(paginaMostrada).Abonados, "", True)
                    MessageBox.Show("No se han encontrado coincidencias", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Else
                MessageBox.Show("No se han encontrado coincidencias", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            cargarPagina(toddo, paginaMostrada, False)
            ' Pages are shown one-based: paginaMostrada 0 with three pages reads "Página 1 de 3".
            lblPagina.Text = "Página " & (paginaMostrada + 1) & " de " & toddo.Paginas.Count
            lblTotal.Text = conTotal & " coincidencias"
            lblTotal.Visible = True
            If Not NoEncontrados = "" Then
                txtNoEncontrados.Text = NoEncontrados
                ' The count is the number of comma-separated pieces, e.g. "A, B, C" gives 3.
                lblNoEncontrados.Text = "No se han encontrado " & NoEncontrados.Split(",").Count & " CUPS."
                pnlNoEncontrados.Location = New Point(265, 60)
                pnlNoEncontrados.BringToFront()
                pnlNoEncontrados.Visible = True
            End If
            ' Reached only when at least one key matched; the empty paths return before it.
            bloquearTabTraspaso(False)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same checks as btnBuscarCups_Click, but using the V1 controls and fields.
    ''' </summary>
    Private Sub btnBuscarCupsV1_Click(sender As Object, e As EventArgs) Handles btnBuscarCupsV1.Click
        If txtFicheroImportarV1.Text = "" Then
            MessageBox.Show("Debe seleccionar un fichero", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        ElseIf txtHojaImportarV1.Text = "" Then
            MessageBox.Show("Debe indicar el nombre de la hoja", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        Else
            Try
                ficheroImportarV1 = txtFicheroImportarV1.Text
                hojaImportarV1 = txtHojaImportarV1.Text
                traspasadosV1 = 0
                ' As in btnBuscarCups_Click, the new worker picks up BuscarExcelBGV1_DoWork
                ' through its Handles clause.
                BuscarExcelBGV1 = New BackgroundWorker
                Dim reemplazarExistentes As Object = 0
                BuscarExcelBGV1.RunWorkerAsync(False)
                pnlImportarExcelV1.Visible = False
                txtFicheroImportarV1.Text = ""
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Same read, scan and paging as BuscarExcelBG_DoWork, but writing toddoV1 and conTotalV1. It
    ''' shares dtCupsExcel, cupsDesdeExcel, table and NoEncontrados with the plain search, so
    ''' whichever search ran last holds those fields.
    ''' </summary>
    Private Sub BuscarExcelBGV1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BuscarExcelBGV1.DoWork
        Try
            Dim dsExcel As New DataSet
            Dim strPath As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & ficheroImportarV1 & ";Extended Properties='Excel 8.0;HDR=NO;IMEX=1'"
            Dim DbAOT As New OleDbDataAdapter("SELECT * FROM [" & hojaImportarV1 & "$]", strPath)
            DbAOT.Fill(dsExcel)

            conectarHT()
            conTotalV1 = 0
            Dim ns As INamespace = Client.OpenNamespace(nombreBD)
            table = ns.OpenTable("Datos")

            Dim scan_spec As New ScanSpec()
            scan_spec.KeysOnly = True
            scan_spec.ScanAndFilter = True

            scan_spec.MaxRows = 15000

            If dsExcel.Tables(0).Rows.Count > 0 Then
                dtCupsExcel = New DataTable
                dtCupsExcel = dsExcel.Tables(0).Copy
                cupsDesdeExcel = True

                Dim lCups As New List(Of String)
                Dim lCupsBD As New List(Of String)
                For Each rowDT As DataRow In dtCupsExcel.Rows
                    If rowDT(0).ToString.Length >= 20 Then
                        lCups.Add(rowDT(0).Substring(0, 20))
                    End If
                Next
                If lCups.Count = 0 Then
                    'No hay ni Excel - Salir
                    toddoV1 = New Todo
                    toddoV1.Paginas = New List(Of Pagina)
                    toddoV1.Paginas.Add(New Pagina)
                    toddoV1.Paginas(0).nPagina = 1
                    toddoV1.Paginas(0).Abonados = New List(Of Abonado)
                    Exit Sub
                End If
                scan_spec = New ScanSpec().AddRow(lCups)
                scan_spec.KeysOnly = True


                Using scanner As ITableScanner = table.CreateScanner(scan_spec)
                toddoV1 = New Todo
                toddoV1.Paginas = New List(Of Pagina)
                toddoV1.Paginas.Add(New Pagina)
                toddoV1.Paginas(0).nPagina = 1
                toddoV1.Paginas(0).Abonados = New List(Of Abonado)
                Dim pag = 1
                Dim cell As New Cell()
                Dim Anterior As String = ""
                While scanner.Next(cell)
                    If Not cell.Key.Row.StartsWith("ES") Then
                        Continue While
                    End If
                    If Anterior = cell.Key.Row Then
                        Continue While
                    End If
                    If toddoV1.Paginas(toddoV1.Paginas.Count - 1).Abonados.Count = 100 Then
                        pag += 1
                        toddoV1.Paginas.Add(New Pagina)
                        toddoV1.Paginas(toddoV1.Paginas.Count - 1).nPagina = pag
                        toddoV1.Paginas(toddoV1.Paginas.Count - 1).Abonados = New List(Of Abonado)
                    End If
                    Dim Abon As Abonado = New Abonado
                    Abon.CUPS = cell.Key.Row
                    Anterior = Abon.CUPS
                    conTotalV1 += 1
                    lCupsBD.Add(Anterior)
                    toddoV1.Paginas(toddoV1.Paginas.Count - 1).Abonados.Add(Abon)
                End While
                End Using
                NoEncontrados = ""
                If conTotalV1 < dtCupsExcel.Rows.Count Then
                    For Each rowDTE As DataRow In dtCupsExcel.Rows
                        Dim Encontrado As Boolean = False
                        For Each cup As String In lCupsBD
                            ' The same found rule as the plain search in one condition: a blank
                            ' cell counts as found on the first comparison; otherwise its first 20
                            ' characters must equal a matched key.
                            If rowDTE(0).ToString = "" OrElse (rowDTE(0).ToString.Length >= 20 AndAlso rowDTE(0).ToString.Substring(0, 20) = cup.Substring(0, 20)) Then
                                Encontrado = True
                                Exit For
                            End If
                        Next
                        If Encontrado = False Then
                            If NoEncontrados = "" Then
                                NoEncontrados = rowDTE(0).ToString
                            Else
                                NoEncontrados &= ", " & rowDTE(0).ToString
                            End If
                        End If
                    Next
                Else
                    NoEncontrados = ""
                End If
            Else
                dtCupsExcel = Nothing
                cupsDesdeExcel = False
                toddoV1 = New Todo
                toddoV1.Paginas = New List(Of Pagina)
                toddoV1.Paginas.Add(New Pagina)
                toddoV1.Paginas(0).nPagina = 1
                toddoV1.Paginas(0).Abonados = New List(Of Abonado)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            toddoV1 = New Todo
            toddoV1.Paginas = New List(Of Pagina)
            toddoV1.Paginas.Add(New Pagina)
            toddoV1.Paginas(0).nPagina = 1
            toddoV1.Paginas(0).Abonados = New List(Of Abonado)
        End Try

    End Sub

End Class

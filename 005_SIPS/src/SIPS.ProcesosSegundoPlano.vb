' Runs the SIPS form's long jobs: exporting consumption readings to an Excel workbook, running
' transfers and an Excel-driven CUPS import on BackgroundWorker threads, and reloading the grids.
' Each job comes in two parallel forms, plain and V1, which keep separate data
' (toddoConsumos/toddoConsumosV1, traspasados/traspasadosV1) but share NoEncontrados and
' traspasando. A DoWork handler fills form fields such as toddo, conTotal and NoEncontrados. The
' matching RunWorkerCompleted or ProgressChanged handler then reads them on the UI thread, so a
' completed handler relies on its DoWork having run first. Errors are caught and shown in message
' boxes rather than passed to callers.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.OleDb

Imports System.Reflection
Imports System.Runtime.InteropServices

Imports System.ComponentModel

Imports Hypertable

Partial Public Class SIPS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Exportamos los consumos a Excel
    ''' </summary>
    Private Sub ExportarConsumosExcel()
        ' Builds one sheet: row 0 holds the property names of a reading, and each following row
        ' holds one reading's values. Any exception, including a failure while loading, ends in
        ' the error message box.
        Try

                Cursor.Current = Cursors.WaitCursor

                ' This must run before the check, because it fills both hayConsumos and
                ' toddoConsumos.
                cargarTodosConsumos()

                If hayConsumos = False Then
                    MessageBox.Show("No se han encontrado consumos para los suministros mostrados", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Return
                End If


                ' The workbook is created only after the empty check, so an empty result writes no
                ' file.
                Dim libro As New C1.C1Excel.C1XLBook

                libro.CompatibilityMode = C1.C1Excel.CompatibilityMode.Excel2007

                Dim xstH As C1.C1Excel.XLStyle
                xstH = New C1.C1Excel.XLStyle(libro)
                xstH.AlignHorz = C1.C1Excel.XLAlignHorzEnum.Center
                xstH.Font = New Font("Arial", 12)
                ' The larger centred font applies only to the header row.
                libro.Sheets(0).Rows(0).Style = xstH


                Dim xst As C1.C1Excel.XLStyle
                xst = New C1.C1Excel.XLStyle(libro)
                xst.AlignHorz = C1.C1Excel.XLAlignHorzEnum.Center
                xst.Format = "dd/MM/yyyy"

                Dim props2() As PropertyInfo
                ' Column headers come from the first reading of the first consumption. If that
                ' consumption has no readings, First throws and the catch reports it.
                props2 = toddoConsumos.consumos(0).lecturas.First.GetProperties

                For i = 0 To props2.GetUpperBound(0)
                    libro.Sheets(0)(0, i).Value = props2(i).Name
                    ' Date columns get the dd/MM/yyyy style for the whole column, so every data
                    ' cell in them shows as a date.
                    If (props2(i).PropertyType Is GetType(System.DateTime)) Then
                        libro.Sheets(0).Columns(i).Style = xst
                    End If
                Next i

                Dim countFila As Integer

                ' The counter is incremented before each write, so data starts at row 1 under the
                ' header. Two consumptions with 3 and 2 readings fill rows 1 to 5.
                countFila = 0

                For Each consumo As Consumos In toddoConsumos.consumos
                    For Each lect As Lectura In consumo.lecturas
                        countFila += 1
                    Dim str() As Object

                        ' Values are written by position, so value i lands under header i. Their
                        ' order must match the order GetProperties gave for the headers.
                        str = lect.GetPropertiesValues

                        For i = 0 To str.GetUpperBound(0)
                            libro.Sheets(0)(countFila, i).Value = str(i)
                        Next i
                Next lect
            Next consumo

                Dim nombre As String = "Consumos - "
                ' The export folder under Datos.AppPath(True) is created on first use.
                If (Not System.IO.Directory.Exists(Datos.AppPath(True) & "ExportacionesSIPS")) Then
                System.IO.Directory.CreateDirectory(Datos.AppPath(True) & "ExportacionesSIPS")
                End If
            Dim carpeta As String = Datos.AppPath(True) & "ExportacionesSIPS"
            ' Day 45 at 14:05:09 in year Y gives "Consumos - Y_45_140509.xlsx". Two exports in the
            ' same second get the same name.
            Dim nombreFichero As String = String.Format("{0}{1}_{2}_{3:HHmmss}.xlsx",
                                                    nombre,
                                                    DateTime.Now.Year,
                                                    DateTime.Now.DayOfYear,
                                                    DateTime.Now)
            Dim rutaFichero As String = System.IO.Path.Combine(carpeta, nombreFichero)
            libro.Save(rutaFichero)
            ' Opens the saved file with the program associated with .xlsx.
            Process.Start(rutaFichero)

            MessageBox.Show("Proceso completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

            Cursor.Current = Cursors.Default

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors ExportarConsumosExcel step for step, but reads from cargarTodosConsumosV1,
    ''' hayConsumosV1 and toddoConsumosV1.
    ''' </summary>
    Private Sub ExportarConsumosExcelV1()
        Try

            Cursor.Current = Cursors.WaitCursor

            cargarTodosConsumosV1()

            If hayConsumosV1 = False Then
                MessageBox.Show("No se han encontrado consumos para los suministros mostrados", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Return
            End If


            Dim libro As New C1.C1Excel.C1XLBook

            libro.CompatibilityMode = C1.C1Excel.CompatibilityMode.Excel2007

            Dim xstH As C1.C1Excel.XLStyle
            xstH = New C1.C1Excel.XLStyle(libro)
            xstH.AlignHorz = C1.C1Excel.XLAlignHorzEnum.Center
            xstH.Font = New Font("Arial", 12)
            libro.Sheets(0).Rows(0).Style = xstH


            Dim xst As C1.C1Excel.XLStyle
            xst = New C1.C1Excel.XLStyle(libro)
            xst.AlignHorz = C1.C1Excel.XLAlignHorzEnum.Center
            xst.Format = "dd/MM/yyyy"

            Dim props2() As PropertyInfo
            props2 = toddoConsumosV1.consumos(0).lecturas.First.GetProperties

            For i = 0 To props2.GetUpperBound(0)
                libro.Sheets(0)(0, i).Value = props2(i).Name
                If (props2(i).PropertyType Is GetType(System.DateTime)) Then
                    libro.Sheets(0).Columns(i).Style = xst
                End If
            Next i

            Dim countFila As Integer

            countFila = 0

            For Each consumo As Consumos In toddoConsumosV1.consumos
                For Each lect As Lectura In consumo.lecturas
                    countFila += 1
                    Dim str() As Object

                    str = lect.GetPropertiesValues

                    For i = 0 To str.GetUpperBound(0)
                        libro.Sheets(0)(countFila, i).Value = str(i)
                    Next i
                Next lect
            Next consumo

            Dim nombre As String = "Consumos - "
            If (Not System.IO.Directory.Exists(Datos.AppPath(True) & "ExportacionesSIPS")) Then
                System.IO.Directory.CreateDirectory(Datos.AppPath(True) & "ExportacionesSIPS")
            End If
            Dim carpeta As String = Datos.AppPath(True) & "ExportacionesSIPS"
            Dim nombreFichero As String = String.Format("{0}{1}_{2}_{3:HHmmss}.xlsx",
                                                    nombre,
                                                    DateTime.Now.Year,
                                                    DateTime.Now.DayOfYear,
                                                    DateTime.Now)
            Dim rutaFichero As String = System.IO.Path.Combine(carpeta, nombreFichero)
            libro.Save(rutaFichero)
            Process.Start(rutaFichero)

            MessageBox.Show("Proceso completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

            Cursor.Current = Cursors.Default

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' e.Argument carries the Boolean passed to RunWorkerAsync. The inner catch swallows anything
    ''' thrown by Traspasar, so the outer message box shows only a failed conversion of the
    ''' argument. TraspasarBG_RunWorkerCompleted runs afterwards either way.
    ''' </summary>
    Private Sub TraspasarBG_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles TraspasarBG.DoWork
        Try
            Dim seleccionados As Boolean = e.Argument

            Try

               Traspasar(seleccionados)
               
            Catch ex As Exception
            End Try
        Catch ex As Exception

            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same arrangement as TraspasarBG_DoWork, but it calls TraspasarV1.
    ''' </summary>
    Private Sub TraspasarBGV1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles TraspasarBGV1.DoWork
        Try
            Dim seleccionados As Boolean = e.Argument

            Try

                TraspasarV1(seleccionados)

            Catch ex As Exception
            End Try
        Catch ex As Exception

            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Reads column 0 of the chosen sheet as CUPS codes and looks up their 20-character prefixes as
    ''' row keys in the Hypertable table "Datos". It groups the hits into pages of 100 Abonado,
    ''' loads and transfers each one, and builds NoEncontrados for
    ''' ImportarExcelBG_RunWorkerCompleted.
    ''' </summary>
    Private Sub ImportarExcelBG_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ImportarExcelBG.DoWork
        Try
        Try

            Dim dr As DataRow
            Dim da As OleDbDataAdapter
            Dim ds As DataSet

            ds = New DataSet

            ' HDR=NO makes the first sheet row data rather than a header. IMEX=1 makes the ACE
            ' provider read mixed-type columns as text.
            Dim BDexcel As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & ficheroImportar & ";Extended Properties='Excel 8.0;HDR=NO;IMEX=1'"

            ' The trailing "$" makes the OLE DB provider address the worksheet named hojaImportar.
            da = New OleDbDataAdapter("SELECT * FROM [" & hojaImportar & "$]", BDexcel)

            da.Fill(ds)

            ' Must run before Client is used to open the namespace.
            conectarHT()

            Dim ns2 As INamespace = Client.OpenNamespace(Datos.nombreBD)
            table = ns2.OpenTable("Datos")
            Dim spec As New ScanSpec

            spec.KeysOnly = True
            spec.ScanAndFilter = True
            spec.MaxRows = 14000

            If ds.Tables(0).Rows.Count > 0 Then
                ' Keeps a copy of the imported sheet and sets cupsDesdeExcel for other code on the
                ' form.
                dtCupsExcel = New DataTable
                dtCupsExcel = ds.Tables(0).Copy
                cupsDesdeExcel = True

                Dim lstCups20 As New List(Of String)
                Dim lstCups As New List(Of String)

                For Each dr In dtCupsExcel.Rows
                    ' Rows shorter than 20 characters are skipped, and longer ones are cut to
                    ' their first 20 characters, so a 22-character code is looked up by its first
                    ' 20.
                    If dr(0).ToString.Length >= 20 Then
                        lstCups20.Add(dr(0).ToString.Substring(0, 20))
                    End If

                Next

                ' When no row has a usable code, toddo is left as one empty page numbered 1 and
                ' the method returns before any scan or transfer.
                If lstCups20.Count = 0 Then
                    toddo = New Todo
                    toddo.Paginas = New List(Of Pagina)
                    toddo.Paginas.Add(New Pagina)
                    toddo.Paginas(0).nPagina = 1
                    toddo.Paginas(0).Abonados = New List(Of Abonado)
                    Return
                End If


                ImportarExcelBG.ReportProgress(0, "    ...Buscando coincidencias...")
                ' The scan is rebuilt to ask for exactly the collected row keys. KeysOnly returns
                ' cell keys without values, one cell per column, so a row key can repeat.
                spec = New Hypertable.ScanSpec().AddRow(lstCups20)

                spec.KeysOnly = True

                Using tScan As ITableScanner = table.CreateScanner(spec)

                toddo = New Todo
                toddo.Paginas = New List(Of Pagina)
                toddo.Paginas.Add(New Pagina)
                toddo.Paginas(0).nPagina = 1
                toddo.Paginas(0).Abonados = New List(Of Abonado)

                'Agrupamos cups
                Dim nPag As Integer = 1

                Dim celda As New Cell
                Dim segundoCups As String

                segundoCups = ""

                Do While tScan.Next(celda)
                    ' Only row keys beginning with "ES" are taken as CUPS.
                    If Not celda.Key.Row.StartsWith("ES") Then
                        Continue Do
                    End If

                    ' A Hypertable scanner returns a row's cells one after another. Comparing with
                    ' the previous row key therefore collapses each row into a single Abonado.
                    If segundoCups = celda.Key.Row Then
                        Continue Do
                    End If

                    ' Starts a new page once the last one holds 100, so 250 matched rows give
                    ' pages 1, 2 and 3 with 100, 100 and 50.
                    If toddo.Paginas(toddo.Paginas.Count - 1).Abonados.Count = 100 Then
                        nPag += 1
                        toddo.Paginas.Add(New Pagina)
                        toddo.Paginas(toddo.Paginas.Count - 1).nPagina = nPag
                        toddo.Paginas(toddo.Paginas.Count - 1).Abonados = New List(Of Abonado)
                    End If

                    Dim nuevoAbonado As New Abonado

                    nuevoAbonado.CUPS = celda.Key.Row
                    segundoCups = nuevoAbonado.CUPS
                    ' conTotal is the total shown in the "Traspasando x de y" progress text.
                    conTotal += 1
                    lstCups.Add(segundoCups)
                    toddo.Paginas(toddo.Paginas.Count - 1).Abonados.Add(nuevoAbonado)
                Loop
                End Using

                ImportarExcelBG.ReportProgress(0, "            ...Cargando datos...")
                ' Loads data for the pages just built in toddo, before any transfer starts.
                cargarTodasPaginas()

                Dim contador As Integer = 1
                Dim dtSinCoincidencia As DataTable

                dtSinCoincidencia = New DataTable
                ' Clone copies only the sheet's columns, so column 0 of dtSinCoincidencia lines up
                ' with the sheet's code column.
                dtSinCoincidencia = ds.Tables(0).Clone

                For Each pag As Pagina In toddo.Paginas
                    For Each abonadoPag As Abonado In pag.Abonados
                        ' The flag is set before each TraspasarCup call, which may change it. A
                        ' CUPS whose flag is still True afterwards is added to dtSinCoincidencia.
                        traspasadoEste = True

                        ImportarExcelBG.ReportProgress(0, "       Traspasando " & contador & " de " & conTotal)

                        ' Each call here handles a single CUPS at a time. The counter and progress
                        ' text advance once per Abonado.
                        TraspasarCup(abonadoPag.CUPS)

                        If traspasadoEste = True Then
                            Dim drSinCoincidencia As DataRow

                            drSinCoincidencia = dtSinCoincidencia.NewRow()

                            drSinCoincidencia(0) = abonadoPag.CUPS
                            dtSinCoincidencia.Rows.Add(drSinCoincidencia)

                        End If
                        contador += 1

                     Next
                Next

                Dim encontrado As Boolean
                NoEncontrados = ""

                ' Each sheet row is matched by its 20-character prefix against dtSinCoincidencia.
                ' Rows with no match are joined into NoEncontrados with ", ". Rows shorter than 20
                ' characters never match, so they always end up listed. When dtSinCoincidencia has
                ' at least as many rows as the sheet, the list is left empty.
                If dtSinCoincidencia.Rows.Count < ds.Tables(0).Rows.Count Then

                    For Each Row In ds.Tables(0).Rows
                        encontrado = False
                        For Each RowNot In dtSinCoincidencia.Rows

                            If Row(0).ToString.Length >= 20 AndAlso Row(0).ToString.Substring(0, 20) = RowNot(0).ToString.Substring(0, 20) Then
                                encontrado = True
                                Exit For
                            End If
                        Next
                        If encontrado = False Then
                            If NoEncontrados = "" Then
                                NoEncontrados = Row(0).ToString()
                            Else
                                NoEncontrados = NoEncontrados & ", " & Row(0).ToString()

                            End If
                        End If
                    Next
                Else
                    NoEncontrados = ""
                End If

            Else
                ' An empty sheet clears the Excel state, so later code does not take CUPS from a
                ' previous import.
                dtCupsExcel = Nothing
                cupsDesdeExcel = False
                NoEncontrados = ""
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. UserState carries the status text passed to ReportProgress, whose
    ''' percentage is always 0 here.
    ''' </summary>
    Private Sub ImportarExcelBG_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles ImportarExcelBG.ProgressChanged
        pnlProgresoImportacion.Visible = True
        lblProgresoImportacion.Text = e.UserState
    End Sub

    ''' <summary>
    ''' NoEncontrados holds entries joined by ", ", so splitting on commas counts them: "A, B, C"
    ''' gives 3.
    ''' </summary>
    Private Sub ImportarExcelBG_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ImportarExcelBG.RunWorkerCompleted
        Try
            pnlProgresoImportacion.Visible = False

            If NoEncontrados <> "" Then
                txtNoEncontrados.Text = NoEncontrados

                lblNoEncontrados.Text = "No se han encontrado " & NoEncontrados.Split(",").Count & " CUPS."

                ' The panel is set at a fixed spot and brought to the front so it lies over the
                ' other controls.
                pnlNoEncontrados.Location = New Point(265, 60)
                pnlNoEncontrados.BringToFront()
                pnlNoEncontrados.Visible = True
            End If
            ' Reports traspasados whether or not any codes were missing.
            MessageBox.Show("Se han traspasado " & traspasados & " CUPS", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Only shows the panel. The V1 label text is not changed here.
    ''' </summary>
    Private Sub ImportarExcelBGV1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles ImportarExcelBGV1.ProgressChanged
        pnlProgresoImportacionV1.Visible = True
    End Sub

    ''' <summary>
    ''' Reads the shared NoEncontrados like the plain handler, but reports traspasadosV1 and uses
    ''' the V1 controls.
    ''' </summary>
    Private Sub ImportarExcelBGV1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ImportarExcelBGV1.RunWorkerCompleted
        Try
            pnlProgresoImportacionV1.Visible = False

            If NoEncontrados <> "" Then
                txtNoEncontradosV1.Text = NoEncontrados

                lblNoEncontradosV1.Text = "No se han encontrado " & NoEncontrados.Split(",").Count & " CUPS."

                pnlNoEncontradosV1.Location = New Point(265, 60)
                pnlNoEncontradosV1.BringToFront()
                pnlNoEncontradosV1.Visible = True
            End If
            MessageBox.Show("Se han traspasado " & traspasadosV1 & " CUPS", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after TraspasarBG_DoWork finishes, including when Traspasar threw. It
    ''' reports the count and unlocks the tab by calling bloquearTabTraspaso(False).
    ''' </summary>
    Private Sub TraspasarBG_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles TraspasarBG.RunWorkerCompleted
        Try
            MessageBox.Show("Se han traspasado " & traspasados & " CUPS", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            traspasando = True
            bloquearTabTraspaso(False)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' V1 counterpart: reports traspasadosV1 and unlocks through bloquearTabTraspasoV1.
    ''' </summary>
    Private Sub TraspasarBGV1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles TraspasarBGV1.RunWorkerCompleted
        Try
            MessageBox.Show("Se han traspasado " & traspasadosV1 & " CUPS", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            traspasando = True
            bloquearTabTraspasoV1(False)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Locks both tabs, then starts two loads at the same time. The Handles clauses require
    ''' WithEvents fields, so assigning a new BackgroundWorker to each field hooks up its DoWork
    ''' handler before RunWorkerAsync.
    ''' </summary>
    Private Sub recargarGrid()
        bloquearTabTraspaso(True)
        bloquearTabTraspasoV1(True)

        CargarGridBG = New System.ComponentModel.BackgroundWorker()
        CargarGridBG.WorkerSupportsCancellation = True
        CargarGridBG.WorkerReportsProgress = True
        CargarGridBG.RunWorkerAsync()

        CargarGridBGV1 = New System.ComponentModel.BackgroundWorker()
        CargarGridBGV1.WorkerSupportsCancellation = True
        CargarGridBGV1.WorkerReportsProgress = True
        CargarGridBGV1.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Cancellation is checked only after cargarDatos returns. A cancel request does not stop the
    ''' load; it only marks the result as cancelled.
    ''' </summary>
    Private Sub CargarGridBG_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles CargarGridBG.DoWork
        Try
            cargarDatos()
            If CargarGridBG.CancellationPending Then
                e.Cancel = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as CargarGridBG_DoWork, using cargarDatosV1.
    ''' </summary>
    Private Sub CargarGridBGV1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles CargarGridBGV1.DoWork
        Try
            cargarDatosV1()
            If CargarGridBGV1.CancellationPending Then
                e.Cancel = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern: the province list loads fully, and only then is a pending cancel recorded on
    ''' e.
    ''' </summary>
    Private Sub ListaProvinciasBG_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ListaProvinciasBG.DoWork
        Try
            cargarListaProvincias()
            If ListaProvinciasBG.CancellationPending Then
                e.Cancel = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class

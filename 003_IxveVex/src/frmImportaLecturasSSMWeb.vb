' Imports meter closing readings from semicolon-separated files in a Cierres folder under the
' application path into the lecturas table, doing the work on a BackgroundWorker. The click
' handler copies year, period number, period type and the date option into form fields, then
' starts the worker. DoWork reads each file through csvToDatatable, groups consecutive lines by
' subscriber, builds one reading row per subscriber, saves the rows through a data adapter and
' moves the file to a Procesados subfolder. ProgressChanged takes one "total" report per file to
' size the bar and one report per line to advance it; clientesImportados is written by the worker
' and read by the progress label.
Imports System.ComponentModel
Imports System.IO
Imports System.Data.SqlClient
Public Class frmImportaLecturasSSMWeb
    ''' <summary>
    ''' Count of subscriber changes seen in the current file; reset for each file and shown in the
    ''' progress label.
    ''' </summary>
    Dim clientesImportados As Integer
    Friend WithEvents BGImportaCierresEndesa As System.ComponentModel.BackgroundWorker
    Private Sub btnImportaCierresEndesa_Click(sender As Object, e As EventArgs) Handles btnImportaCierresEndesa.Click
        Try
            ' Leaving while a run is active keeps a second click from replacing the worker that is
            ' still importing.
            If BGImportaCierresEndesa IsNot Nothing AndAlso BGImportaCierresEndesa.IsBusy Then Exit Sub
            ' The parameters are copied into fields before the worker starts, so DoWork never
            ' reads the controls. Non-numeric text makes CInt throw; the message is shown and no
            ' worker starts.
            anio = CInt(txtAño.Text)
            mes = CInt(txtPeriodo.Text)
            tipoperiodo = cbPeriodo.Text
            RestarFecha = chkRestaFecha.Checked
            ' A new worker is created on each click made while no import is running. Assigning the
            ' WithEvents field attaches the Handles methods.
            BGImportaCierresEndesa = New BackgroundWorker
            BGImportaCierresEndesa.WorkerReportsProgress = True
            BGImportaCierresEndesa.RunWorkerAsync()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Year and period number given to every imported reading; mes also picks which earlier period
    ''' supplies the previous readings.
    ''' </summary>
    Dim anio As Integer
    Dim mes As Integer
    Dim Ruta As Integer
    Dim tipoperiodo As String
    Dim RestarFecha As Boolean = False
    Dim DiaCiclo As String = String.Empty
    Dim TraspasoLecturas As Boolean = False
    Private Tipo
    Private Sub BGImportaCierresEndesa_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGImportaCierresEndesa.DoWork
        ' Any runtime error shows its message, sets Errores and resumes at the next statement, so
        ' one bad line does not stop the run. Within a file, an error after Errores is reset
        ' leaves that file in Cierres, because the move below is skipped.
        On Error GoTo err_
        ' The ListBox only holds a snapshot of file paths, so moving files to Procesados during
        ' the loop does not disturb the enumeration.
        Dim Lista As New ListBox

        Datos.conectar()
        If Datos.dbTM.State <> ConnectionState.Open Then
            Datos.dbTM.Open()
        End If
        Dim RutaExportacion As String
        ' The folder names are appended directly to this path, so it has to end with a directory
        ' separator.
        RutaExportacion = Datos.AppPath(True)

        'Creacion Carpeta si no existe
        If Not System.IO.Directory.Exists(RutaExportacion & "Cierres") Then
            System.IO.Directory.CreateDirectory(RutaExportacion & "Cierres")
        End If

        Lista.Items.Clear()

        ' Only files directly inside Cierres are taken, whatever their extension.
        For Each strFic As String In My.Computer.FileSystem.GetFiles(
            RutaExportacion & "Cierres",
            FileIO.SearchOption.SearchTopLevelOnly)
            Lista.Items.Add(strFic)

        Next

        Dim Errores As Boolean = False

        For i As Integer = 0 To Lista.Items.Count - 1
            ' Errores is reset per file, so one failed file does not keep later files from being
            ' moved.
            Errores = False
            Dim Fichero As String = ""
            Fichero = Lista.Items(i).ToString
            If Fichero <> "" Then
                Dim ds As New DataSet
                Dim Columnas As DataTable = csvToDatatable(Fichero)
                ' An empty table (an empty file or a read failure in csvToDatatable) marks the
                ' file as failed, so it stays in Cierres.
                If Columnas.Rows.Count = 0 Then Errores = True
                Dim PrimeraColumna As Boolean = False
                Dim Cups As String = ""
                Dim CUPS20 As String = ""
                Dim CodAbonado As Integer
                ' Holds the previous line's subscriber. A new reading row starts only when it
                ' changes, so lines for one subscriber must be consecutive or that subscriber gets
                ' two rows.
                Dim CodAbonadoDupli As Integer = 0
                Dim drCierre As DataRow = Nothing
                Dim dtLecturasAnteriores As New DataTable

                Dim periodos As Integer = 0
                clientesImportados = 0

                Dim dtLecturas As New DataTable
                ' This query is used to get the lecturas column layout; new rows are added to this
                ' table and inserted by the command builder's insert command.
                Dim db As New SqlCommand("SELECT * from lecturas where empresa = -1 ", Datos.db)
                Dim da As New SqlDataAdapter(db)
                Dim cb As New SqlCommandBuilder(da)
                da.Fill(dtLecturas)
                da.InsertCommand = cb.GetInsertCommand

                ' The total includes every line of the file, preamble and header included, since
                ' each one also sends a progress report.
                BGImportaCierresEndesa.ReportProgress(Columnas.Rows.Count, "total")
                Dim Lin As Integer = 0
                Dim insertDatos As Boolean = False
                For Each rw In Columnas.Rows
                    Lin += 1
                    BGImportaCierresEndesa.ReportProgress(Lin)

                    ' Lines before the one whose fifth column reads "Id. Cliente" are skipped.
                    ' Only lines after it are treated as data.
                    If rw(4).ToString = "Id. Cliente" Then
                        PrimeraColumna = True
                        Continue For
                    End If

                    If PrimeraColumna Then
                        ' Substring throws when the third column is shorter than 9 characters,
                        ' which sends the line to the error handler.
                        Cups = rw(2).ToString.Substring(rw(2).ToString.Length - 9)
                        ' The fourth column, cut to 20 characters, is matched against the first 20
                        ' characters of CUPS for subscribers in the current company with CondAbo
                        ' 'Alta'. No match gives CodAbonado 0.
                        CUPS20 = rw(3).ToString
                        If CUPS20.Length > 20 Then
                            CUPS20 = CUPS20.Substring(0, 20)
                        End If
                        Dim dbCUPS As New SqlCommand("SELECT CodAbonado from Abonados where Empresa=" & Datos.CodigoEmpresa & " and LEFT(CUPS, 20)=@Cups and CondAbo='Alta'", Datos.db)
                        dbCUPS.Parameters.AddWithValue("@Cups", CUPS20.ToString)
                        CodAbonado = CInt(If(dbCUPS.ExecuteScalar(), 0))


                        Dim db3 As New SqlCommand("Select NUMLIBRETA from [Orden Libretas] where codabonado = '" & CodAbonado & "'", Datos.db)
                        Dim Libreta As Integer = 0
                        Libreta = CInt(If(db3.ExecuteScalar(), 0))

                        ' A subscriber with no book number, including the no-match case 0, is
                        ' reported and its line skipped without updating CodAbonadoDupli.
                        If Libreta = 0 Then
                            MsgBox("El cups " & CUPS20.ToString & " no tiene ningun cliente asociado.")

                            Continue For
                        End If

                        ' On a subscriber change the pending row is added only if an energy line
                        ' filled it. An empty first column on that line then ends the file,
                        ' leaving nothing pending for the final add.
                        If CodAbonado <> CodAbonadoDupli Then
                            clientesImportados += 1
                            periodos = 0
                            If Not IsNothing(drCierre) Then
                                If insertDatos Then
                                    dtLecturas.Rows.Add(drCierre)
                                End If
                                drCierre = Nothing
                                insertDatos = False
                                If rw(0).ToString = "" Then
                                    Exit For
                                End If

                            End If
                            Dim AñoLectura As Integer = anio
                            Dim BimLectura As Integer = mes
                            Dim periodoEnTexto As String = tipoperiodo
                            Dim dtLecturas2 As New SqlCommand
                            ' The previous period is mes minus one in the same year. For period 1
                            ' it is period 12 of the previous year when the type is Mensual, and
                            ' period 6 otherwise.
                            If BimLectura > 1 Then
                                dtLecturas2 = New SqlCommand("SELECT * from lecturas where empresa = " & Datos.CodigoEmpresa & " and CodAbonado = " & CodAbonado & " and AñoLectura = " & AñoLectura & " and BimLectura = " & mes - 1, Datos.db)
                            Else
                                If periodoEnTexto = "Mensual" Then
                                    dtLecturas2 = New SqlCommand("SELECT * from lecturas where empresa = " & Datos.CodigoEmpresa & " and CodAbonado = " & CodAbonado & " and AñoLectura = " & AñoLectura - 1 & " and BimLectura = 12", Datos.db)
                                Else
                                    dtLecturas2 = New SqlCommand("SELECT * from lecturas where empresa = " & Datos.CodigoEmpresa & " and CodAbonado = " & CodAbonado & " and AñoLectura = " & AñoLectura - 1 & " and BimLectura = 6", Datos.db)
                                End If
                            End If

                            Dim da2 As New SqlDataAdapter(dtLecturas2)
                            Dim cb2 As New SqlCommandBuilder(da2)
                            dtLecturasAnteriores = New DataTable

                            ' Only the first row returned is used later as the previous reading;
                            ' no row means previous values of zero.
                            da2.Fill(dtLecturasAnteriores)
                            insertDatos = False
                            drCierre = dtLecturas.NewRow
                            drCierre("Empresa") = Datos.CodigoEmpresa
                            drCierre("AñoLectura") = AñoLectura
                            drCierre("BimLectura") = BimLectura
                            drCierre("CodAbonado") = CodAbonado
                            ' The sixth column is parsed as a date and the time part is dropped.
                            ' With RestarFecha, a reading on the 1st of a month is stored as the
                            ' last day of the month before.
                            Dim lecturaadel As Date = CDate(CDate(rw(5).ToString).ToShortDateString)
                            If RestarFecha Then lecturaadel = lecturaadel.AddDays(-1)

                            drCierre("FechaLectura") = lecturaadel

                            Dim dbtarifapea As New SqlCommand("Select TarifaPeaje from Abonados where empresa = " & Datos.CodigoEmpresa & " and codabonado = " & CodAbonado, Datos.db)
                            ' The subscriber's toll tariff selects the number of billing periods.
                            ' A null PeriodosFacturas gives 1, and no matching tariff gives
                            ' Nothing, which CInt turns into 0.
                            Dim Peaje As Integer = CInt(dbtarifapea.ExecuteScalar())

                            Dim dbfact As New SqlCommand("Select ISNULL(PeriodosFacturas,1) from EstructuraTarifasPeajes where empresa = " & Datos.CodigoEmpresa & " and Tarifa = " & Peaje, Datos.db)
                            periodos = CInt(dbfact.ExecuteScalar())

                        End If


                        ' The seventh column holds the magnitude label; only active-energy lines
                        ' carry numbers into the row.
                        If rw(6).ToString = "Energ�a activa previa (import)" OrElse rw(6).ToString = "Energía activa actual (import)" OrElse rw(6).ToString = "Energia activa actual (import)" OrElse rw(6).ToString = "Energía activa previa (import)" OrElse rw(6).ToString = "Energia activa previa (import)" Then
                            insertDatos = True
                            ' Columns 9 to 11 map by tariff periods: 3 or more fills P1 to P3; 2
                            ' puts column 9 in P1 and column 10 in P3; 1 puts column 9 in P2. With
                            ' 0 nothing is set here, and the loop below sets zero. Watt-hours
                            ' become kWh, so 1234567 becomes 1234.567 before RoundSys.
                            If periodos >= 3 Then
                                drCierre("P1ActivaActual") = Datos.RoundSys(CDbl(If(rw(8), 0) / 1000), 0)
                                drCierre("P2ActivaActual") = Datos.RoundSys(CDbl(If(rw(9), 0) / 1000), 0)
                                drCierre("P3ActivaActual") = Datos.RoundSys(CDbl(If(rw(10), 0) / 1000), 0)
                            ElseIf periodos = 2 Then
                                drCierre("P1ActivaActual") = Datos.RoundSys(CDbl(If(rw(8), 0) / 1000), 0)
                                drCierre("P2ActivaActual") = 0
                                drCierre("P3ActivaActual") = Datos.RoundSys(CDbl(If(rw(9), 0) / 1000), 0)
                            ElseIf periodos = 1 Then
                                drCierre("P1ActivaActual") = 0
                                drCierre("P2ActivaActual") = Datos.RoundSys(CDbl(If(rw(8), 0) / 1000), 0)
                                drCierre("P3ActivaActual") = 0
                            End If
                            ' Previous values come from the earlier period's current values, with
                            ' DBNull read as zero.
                            If dtLecturasAnteriores.Rows.Count = 0 Then
                                drCierre("P1ActivaAnterior") = 0
                                drCierre("P2ActivaAnterior") = 0
                                drCierre("P3ActivaAnterior") = 0
                                drCierre("P4ActivaAnterior") = 0
                                drCierre("P5ActivaAnterior") = 0
                                drCierre("P6ActivaAnterior") = 0
                            Else
                                drCierre("P1ActivaAnterior") = IIf(Not dtLecturasAnteriores(0)("P1ActivaActual") Is DBNull.Value, dtLecturasAnteriores(0)("P1ActivaActual"), 0)
                                drCierre("P2ActivaAnterior") = IIf(Not dtLecturasAnteriores(0)("P2ActivaActual") Is DBNull.Value, dtLecturasAnteriores(0)("P2ActivaActual"), 0)
                                drCierre("P3ActivaAnterior") = IIf(Not dtLecturasAnteriores(0)("P3ActivaActual") Is DBNull.Value, dtLecturasAnteriores(0)("P3ActivaActual"), 0)
                                drCierre("P4ActivaAnterior") = IIf(Not dtLecturasAnteriores(0)("P4ActivaActual") Is DBNull.Value, dtLecturasAnteriores(0)("P4ActivaActual"), 0)
                                drCierre("P5ActivaAnterior") = IIf(Not dtLecturasAnteriores(0)("P5ActivaActual") Is DBNull.Value, dtLecturasAnteriores(0)("P5ActivaActual"), 0)
                                drCierre("P6ActivaAnterior") = IIf(Not dtLecturasAnteriores(0)("P6ActivaActual") Is DBNull.Value, dtLecturasAnteriores(0)("P6ActivaActual"), 0)
                            End If

                            ' P4 to P6 always come from columns 12 to 14, whatever the period
                            ' count.
                            drCierre("P4ActivaActual") = Datos.RoundSys(CDbl(If(rw(11), 0) / 1000), 0)
                            drCierre("P5ActivaActual") = Datos.RoundSys(CDbl(If(rw(12), 0) / 1000), 0)
                            drCierre("P6ActivaActual") = Datos.RoundSys(CDbl(If(rw(13), 0) / 1000), 0)
                            ' Any column still DBNull, such as P1 to P3 when periodos is 0,
                            ' becomes zero so the subtractions below do not fail.
                            For X = 1 To 6
                                If drCierre("P" & X & "ActivaActual") Is DBNull.Value Then
                                    drCierre("P" & X & "ActivaActual") = 0
                                End If
                                If drCierre("P" & X & "ActivaAnterior") Is DBNull.Value Then
                                    drCierre("P" & X & "ActivaAnterior") = 0
                                End If
                            Next

                            ' Consumption is current minus previous per period; for example, 1500
                            ' current and 1200 previous gives 300.
                            drCierre("P1ActivaConsumo") = drCierre("P1ActivaActual") - drCierre("P1ActivaAnterior")
                            drCierre("P2ActivaConsumo") = drCierre("P2ActivaActual") - drCierre("P2ActivaAnterior")
                            drCierre("P3ActivaConsumo") = drCierre("P3ActivaActual") - drCierre("P3ActivaAnterior")
                            drCierre("P4ActivaConsumo") = drCierre("P4ActivaActual") - drCierre("P4ActivaAnterior")
                            drCierre("P5ActivaConsumo") = drCierre("P5ActivaActual") - drCierre("P5ActivaAnterior")
                            drCierre("P6ActivaConsumo") = drCierre("P6ActivaActual") - drCierre("P6ActivaAnterior")
                        End If

                        ' For reactive-energy lines the file's figures are not read; every
                        ' reactive field is set to zero.
                        If rw(6).ToString = "Energía reactiva actual (import)" OrElse rw(6).ToString = "Energía reactiva anterior (import)" OrElse rw(6).ToString = "Energ�a reactiva anterior (import)" Then
                            drCierre("P1ReactivaAnterior") = 0
                            drCierre("P2ReactivaAnterior") = 0
                            drCierre("P3ReactivaAnterior") = 0
                            drCierre("P4ReactivaAnterior") = 0
                            drCierre("P5ReactivaAnterior") = 0
                            drCierre("P6ReactivaAnterior") = 0

                            drCierre("P1ReactivaActual") = 0
                            drCierre("P2ReactivaActual") = 0
                            drCierre("P3ReactivaActual") = 0
                            drCierre("P4ReactivaActual") = 0
                            drCierre("P5ReactivaActual") = 0
                            drCierre("P6ReactivaActual") = 0

                            drCierre("P1ReactivaConsumo") = 0
                            drCierre("P2ReactivaConsumo") = 0
                            drCierre("P3ReactivaConsumo") = 0
                            drCierre("P4ReactivaConsumo") = 0
                            drCierre("P5ReactivaConsumo") = 0
                            drCierre("P6ReactivaConsumo") = 0
                        End If

                        ' For maximum-demand lines every maximeter field is set to zero, and the
                        ' file's figures are not read.
                        If rw(6).ToString = "Máxima potencia actual (import)" OrElse rw(6).ToString = "Máxima potencia anterior (import)" OrElse rw(6).ToString = "M�xima potencia anterior (import)" Then
                            drCierre("P1Maximetro") = 0
                            drCierre("P2Maximetro") = 0
                            drCierre("P3Maximetro") = 0
                            drCierre("P4Maximetro") = 0
                            drCierre("P5Maximetro") = 0
                            drCierre("P6Maximetro") = 0

                            For x = 1 To 6
                                If drCierre("P" & x & "Maximetro") Is DBNull.Value Then
                                    drCierre("P" & x & "Maximetro") = 0
                                End If
                            Next
                        End If
                        ' Set on every data line once a subscriber is found, so each saved row
                        ' carries this origin mark.
                        drCierre("OrigenTG") = "S"

                        CodAbonadoDupli = CodAbonado
                    End If
                Next
                ' The last subscriber has no following change to flush it, so its row is added
                ' here.
                If insertDatos Then

                    dtLecturas.Rows.Add(drCierre)

                End If
                ' With this setting a row whose insert fails, for example on a duplicate key, gets
                ' a row error and the other rows are still saved. The file is then moved anyway.
                da.ContinueUpdateOnError = True
                da.Update(dtLecturas)
                ' This report carries no "total" state, so it only advances the bar by one step;
                ' the label reads clientesImportados directly.
                BGImportaCierresEndesa.ReportProgress(clientesImportados)

            End If
            If Not Errores Then
                Dim Fichero1 As New FileInfo(Fichero)
                If Not Directory.Exists(RutaExportacion & "Cierres\Procesados\") Then
                    Directory.CreateDirectory(RutaExportacion & "Cierres\Procesados\")

                End If
                ' If a file of the same name is already in Procesados, Move throws. The handler
                ' shows the message and the file stays in Cierres.
                IO.File.Move(Fichero, RutaExportacion & "Cierres\Procesados\" & Fichero1.Name)
            End If
        Next
        Exit Sub
err_:
        MessageBox.Show(Err.Description, "Welnerio")
        Errores = True
        Resume Next


    End Sub

    ''' <summary>
    ''' Splits each line on semicolons into a string-valued row; the first line sets the column
    ''' count and is also added as a row. An empty file, or a later line with more fields than the
    ''' first, throws and is reported, and an empty table is returned; lines with fewer fields leave
    ''' the trailing columns empty.
    ''' </summary>
    Public Function csvToDatatable(fichero As String) As DataTable
        Try
            Dim lines As String() = File.ReadAllLines(fichero)
            Dim dt As New DataTable()
            ' here i'm adding the DataColumns using first line as count 
            Dim colCount As Integer = lines(0).Split(";"c).Length
            For i As Integer = 1 To colCount
                dt.Columns.Add(New DataColumn("Column_" & i))
            Next

            For Each line As String In lines
                ' No quote handling is done, so a semicolon inside a field shifts every later
                ' column on that line.
                Dim rowValue As IEnumerable(Of Object) = line.Split(";"c).Select(Function(field) CObj(field))

                Dim row As DataRow = dt.Rows.Add()
                row.ItemArray = rowValue.ToArray()
            Next

            Return dt
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Dim c As New DataTable
            Return c
        End Try
    End Function

    Private Sub BGImportaCierresEndesa_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BGImportaCierresEndesa.ProgressChanged
        Try
            ' The "total" report resets the bar. Maximum is one less than the line count, so for
            ' 100 lines it is 99; Increment stops at Maximum.
            If e.UserState = "total" Then

                If e.ProgressPercentage > 0 Then
                    pbr.Maximum = e.ProgressPercentage - 1
                Else
                    pbr.Maximum = e.ProgressPercentage
                End If

                pbr.Value = 0
            Else
                pbr.Increment(1)
            End If
            LabelLecturas.Visible = True
            ' The record count shown is the bar value, so it cannot go past Maximum.
            LabelLecturas.Text = pbr.Value & " Registros - " & clientesImportados & " clientes."
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub BGImportaCierresEndesa_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGImportaCierresEndesa.RunWorkerCompleted
        Try
            ' Shown after every run, because DoWork reports its own errors and returns normally.
            MessageBox.Show("Cierres Importados", "Welnerio")

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub frmImportaLecturasSSMWeb_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Defaults point at the previous month, so in January the year is last year and the period
        ' is 12.
        cbPeriodo.SelectedIndex = 0
        txtAño.Text = Now.AddMonths(-1).Year
        txtPeriodo.Text = Now.AddMonths(-1).Month
    End Sub

End Class

' Converts one contract to monthly billing inside one SQL transaction: it moves the contract's
' latest meter reading to the month before the entered period and then updates the Abonados row.
' It also raises conflict messages that set the shared flags falloLecturaExiste and
' sobreescribirLecturaExiste, and finds the latest reading date among the contracts selected in
' the grid. The exports load active telegestion CUPS, keep only those present in dtDatos, and
' write either one text file per EmpPeaje value or one CNMC file. State is shared through form
' fields (sSql, db, CodigoEmpresa, dtDatos, dtInventario, dtFilasLecturas, dtLecturas) and the
' txtAño/txtMes inputs, which several methods parse independently.
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient
Partial Public Class frmGenerarD1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' drow supplies the contract number and the Estado1/Estado3 markers. con must already be open
    ''' because a transaction is begun on it. The readings come from the dtFilasLecturas field, and
    ''' the column layout for the insert comes from dtLecturas.
    ''' </summary>
    Private Sub CambiarPerAMensual(ByVal drow As DataRow, ByVal con As SqlConnection, ByVal empresa As Integer, ByVal distri As Boolean)
        Dim dComm As SqlCommand
        Dim dAdapt As SqlDataAdapter
        Dim dTable As DataTable
        Dim año As Integer
        Dim mes As Integer
        Dim sName As String
        Dim primFact As String
        Dim tran As SqlTransaction = Nothing

        Try
            ' A contract is processed only when overwrite is checked or when both Estado1 and
            ' Estado3 are null. Otherwise the method does nothing and opens no transaction.
            If chkSobreescribir.Checked OrElse (drow("Estado1") Is DBNull.Value AndAlso drow("Estado3") Is DBNull.Value) Then
                Dim añoFact As Integer = Integer.Parse(txtAño.Text)
                Dim mesFact As Integer = Integer.Parse(txtMes.Text)
                ' The reading delete and insert and the Abonados update all share this
                ' transaction, so they either all commit at the commit step or all roll back in
                ' the Catch.
                tran = con.BeginTransaction()

                'Primero lecturas
                If dtFilasLecturas.Rows.Count > 0 Then

                    'Obtenemos el último período 
                    dtFilasLecturas = dtFilasLecturas.Select("AñoLectura= " & dtFilasLecturas.Compute("Max(AñoLectura)", "")).CopyToDataTable()
                    ' The first filter keeps rows of the highest AñoLectura, and this one keeps
                    ' the highest BimLectura within that year. The shared field is replaced, so
                    ' afterwards it holds only the latest-period rows.
                    dtFilasLecturas = dtFilasLecturas.Select("BimLectura= " & dtFilasLecturas.Compute("Max(BimLectura)", "")).CopyToDataTable()

                    Dim año2 As Integer
                    Dim mes2 As Integer
                    año2 = dtFilasLecturas(0)("AñoLectura")
                    mes2 = dtFilasLecturas(0)("BimLectura")

                    'Si hay varias lecturas el mismo período, se cargará la última 
                    Dim CodAbonado As Integer = dtFilasLecturas(0)("CodAbonado")
                    ' Row 0 of the filtered table is the reading that gets written. Its period is
                    ' changed to the month before the entered billing period, so the reading is
                    ' stored as the closing reading of the previous month.
                    With dtFilasLecturas(0)
                        ' año and mes start at zero and are filled by reference. Entered year 2025
                        ' and month 1 give 2024 and 12, while 2025 and month 6 give 2025 and 5.
                        Call mesAnterior(año, mes)
                        .Item("AñoLectura") = año
                        .Item("BimLectura") = mes
                        .Item("Empresa") = empresa
                    End With

                    'Construimos el modelo de Query
                    Dim varSql As String
                    Dim varParam As String
                    ' The column list wraps each name in brackets and the parameter list prefixes
                    ' "@". For later columns, spaces and hyphens are also stripped from the
                    ' parameter names, so a column named "Fecha Lectura" becomes [Fecha Lectura]
                    ' and @FechaLectura.
                    varSql = "@" & dtLecturas.Columns(0).ColumnName
                    varParam = "[" & dtLecturas.Columns(0).ColumnName & "]"
                    Dim i As Integer
                    For i = 1 To dtLecturas.Columns.Count - 1
                        Dim varC As String = dtLecturas.Columns(i).ColumnName
                        varC = varC.Replace(" ", "")
                        varC = varC.Replace("-", "")
                        varSql = varSql & ", @" & varC
                        varParam = varParam & ", " & "[" & dtLecturas.Columns(i).ColumnName & "]"
                    Next

                    ' ''Borramos lecturas del registro si existen porque serán sustituídas
                    sSql = "DELETE FROM Lecturas WHERE Empresa=@Empresa AND AñoLectura=@AñoLectura AND BimLectura=@BiMLectura AND CodAbonado = @CodAbonado"
                    dComm = New SqlCommand(sSql, con, tran)
                    dComm.Parameters.Add("@Empresa", SqlDbType.Int).Value = empresa
                    dComm.Parameters.Add("@AñoLectura", SqlDbType.Int).Value = dtFilasLecturas(0)("AñoLectura")
                    dComm.Parameters.Add("@BimLectura", SqlDbType.Int).Value = dtFilasLecturas(0)("BimLectura")
                    dComm.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = dtFilasLecturas(0)("CodAbonado")

                    dComm.ExecuteNonQuery()

                    'Finalmente guardamos los datos en la tabla Lecturas
                    sSql = "INSERT INTO Lecturas (" & varParam & ") VALUES (" & varSql & ")"
                    Dim dcomm2 As New SqlCommand(sSql, con, tran)
                    ' Values are taken by position (dtFilasLecturas(0)(i)), so this step relies on
                    ' dtFilasLecturas having the same column order as dtLecturas. The parameter
                    ' names are rebuilt with the same stripping rules as the column list.
                    For i = 0 To dtLecturas.Columns.Count - 1
                        Dim varc As String = dtLecturas.Columns(i).ColumnName
                        varc = varc.Replace(" ", "")
                        varc = varc.Replace("-", "")
                        dcomm2.Parameters.AddWithValue("@" & varc, dtFilasLecturas(0)(i))
                    Next
                    dcomm2.ExecuteNonQuery()
                End If 'hay lecturas

                'Ahora obtenemos el resto de los datos del registro que hay que cambiar
                ' Month is padded to two digits and the year cut to its last two. Month 3 of 2025
                ' gives "03/25". The year text needs at least four characters, or Substring
                ' throws.
                primFact = mesFact.ToString("D2") & "/" & añoFact.ToString().Substring(2, 2)

                'Actualizamos los datos del contrato
                If chkPrimeraFacturaMantener.Checked = False Then
                    ' AñoFactura stores only the two-digit year, so 2025 becomes 25. BimFactura
                    ' stores the month, and PrimFactura stores the "MM/YY" text built above.
                    sSql = "UPDATE Abonados SET PeriodoFacturacion=@PeriodoFacturacion, AñoFactura=@AñoFactura, BimFactura=@BimFactura, PrimFactura=@PrimFactura Where Empresa=@Empresa AND CodAbonado=@CodAbonado"
                    Dim dComm2 As New SqlCommand(sSql, con, tran)
                    dComm2.Parameters.Add("@Empresa", SqlDbType.Int).Value = empresa
                    dComm2.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = drow("Contrato")
                    dComm2.Parameters.Add("@PeriodoFacturacion", SqlDbType.NVarChar).Value = cbTipoPer.SelectedValue
                    dComm2.Parameters.Add("@AñoFactura", SqlDbType.Int).Value = Integer.Parse(añoFact.ToString().Substring(2, 2))
                    dComm2.Parameters.Add("@BimFactura", SqlDbType.Int).Value = mesFact
                    dComm2.Parameters.Add("@PrimFactura", SqlDbType.NVarChar).Value = primFact
                    dComm2.ExecuteNonQuery()
                Else
                    ' When the first invoice is kept, only the period type changes, and the stored
                    ' year, month and first-invoice values stay as they were.
                    sSql = "UPDATE Abonados SET PeriodoFacturacion=@PeriodoFacturacion  Where Empresa=@Empresa AND CodAbonado=@CodAbonado"
                    Dim dComm2 As New SqlCommand(sSql, con, tran)
                    dComm2.Parameters.Add("@Empresa", SqlDbType.Int).Value = empresa
                    dComm2.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = drow("Contrato")
                    dComm2.Parameters.Add("@PeriodoFacturacion", SqlDbType.NVarChar).Value = cbTipoPer.SelectedValue
                    dComm2.ExecuteNonQuery()
                End If
                tran.Commit()

            End If
        Catch ex As Exception
            ' After a commit or rollback, SqlTransaction.Connection becomes Nothing. The check
            ' therefore skips Rollback when no transaction was started or when the failure came
            ' after the commit.
            If tran IsNot Nothing AndAlso tran.Connection IsNot Nothing Then tran.Rollback()
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' When either text box fails to parse, the error is shown and both ByRef arguments keep the
    ''' values they came in with.
    ''' </summary>
    Private Sub mesAnterior(ByRef añoAnt As Integer, ByRef mesAnt As Integer)
        Try
            If Integer.Parse(txtMes.Text) = 1 Then
                añoAnt = Integer.Parse(txtAño.Text) - 1
                mesAnt = 12
            Else
                añoAnt = Integer.Parse(txtAño.Text)
                mesAnt = Integer.Parse(txtMes.Text) - 1
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Only numbers 1 and 2 do anything, and any other value shows nothing and sets no flag. Both
    ''' flags are only ever set to True here, so resetting them before a new run is left to whoever
    ''' reads them.
    ''' </summary>
    Private Sub AvisoErrorLecturas(ByVal drow As DataRow, ByVal numeromensaje As Integer)
        'Esta función muestra los Rows de error para revisión de los registros
        'En la variable NumerMensaje, podemos asignar diversos mensajes de error o advertencia:
        'En el caso 1 es un mensaje de error
        'En el caso 2 es un mensaje avisando de otros posibles errores pudiendo continuar según respuesta del usuaria
        'En el futuro pueden crearse nuevos mensajes avisando de otros errores
        Dim sTexto As String
        Select Case numeromensaje
            Case 1 'Mostramos el error al intentar establecer el periodo de facturación en mensual y ya existen lecturas posteriores a este período
                sTexto = "Al menos uno de los contratos ya tiene lecturas de contador registradas posteriores al período introducido. El proceso debe acabar" & vbNewLine _
                    & "Registro localizado: " & vbNewLine _
                    & "Contrato: " & drow("Contrato") & vbNewLine _
                    & "Cliente: " & drow("Descripcion") & vbNewLine _
                    & "CUPS: " & drow("CUPS") & vbNewLine _
                    & "Período introducido: " & vbNewLine _
                    & "Año: " & txtAño.Text & vbNewLine _
                    & "Período: " & txtMes.Text
                MessageBox.Show(sTexto)
                falloLecturaExiste = True
            Case 2 'Mostramos el error al intentar guardar datos en el período actual
                sTexto = "Al menos uno de los contratos ya tiene lecturas de contador registradas para el período introducido" & vbNewLine _
                    & "Registro localizado: " & vbNewLine _
                    & "Contrato: " & drow("Contrato") & vbNewLine _
                    & "Cliente: " & drow("Descripcion") & vbNewLine _
                    & "CUPS: " & drow("CUPS") & vbNewLine _
                    & "Período introducido: " & vbNewLine _
                    & "Año: " & txtAño.Text & vbNewLine _
                    & "Período: " & txtMes.Text & vbNewLine _
                    & "¿Desea sobreescribir Todas las lecturas?"
                ' Answering Yes sets sobreescribirLecturaExiste. Answering No shows a second
                ' message and marks the run as failed instead.
                If MessageBox.Show(sTexto, "sobreescribir lecturas", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    sobreescribirLecturaExiste = True
                Else
                    MessageBox.Show("No es posible hacer el proceso. Revise los contratos en conflicto con el período introducido o introduzca uno diferente")
                    falloLecturaExiste = True
                End If

        End Select
    End Sub


#Region " GENERACION PLANO FTP  "

    ''' <summary>
    ''' The result goes to FechaULec: the latest FechaLectura among the selected contracts, or one
    ''' month before today when none of them has a reading.
    ''' </summary>
    Private Sub BuscarUltimaLectura()
        Try
            Dim SQL As String = ""
            Dim dTable As New DataTable
            Dim dAdapt As SqlDataAdapter
            Dim dRow As DataRowView
            Dim row As DataRow

            ' Builds a comma-separated list of contract numbers for the IN clause, for example
            ' "12, 34, ". The numbers come from CLng, so only digits reach the SQL text.
            For Each i As Object In gridDatos.SelectedRows
                dRow = CType(gridDatos(i), DataRowView)
                row = dRow.Row
                SQL = SQL & CLng(row("Contrato")).ToString & ", "
            Next

            ' Trimming removes the final space, and dropping the last character then removes the
            ' trailing comma, so "12, 34, " becomes "12, 34". With no selected rows the text is
            ' empty, Substring receives length -1 and throws, and the message box is shown.
            SQL = SQL.Trim
            SQL = SQL.Substring(0, SQL.Length - 1)

            sSql = "SELECT MAX(FechaLectura) FROM LECTURAS WHERE Empresa=@Empresa AND CodAbonado IN (" & SQL & ")"

            Dim dcomm As New SqlCommand(sSql, db)
            dcomm.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            ' A CommandTimeout of 0 lets the query run with no time limit.
            dcomm.CommandTimeout = 0
            Dim res As Object

            res = dcomm.ExecuteScalar
            ' MAX returns NULL when no readings match, which ExecuteScalar returns as DBNull.
            ' Otherwise the date is parsed back from its string form under the current culture.
            If res IsNot DBNull.Value Then
                FechaULec = DateTime.Parse(CStr(res))
            Else
                FechaULec = System.DateTime.Today.AddMonths(-1)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub


    Private Sub TPlano_Click(sender As Object, e As EventArgs) Handles TPlano.Click
        Try
            If MessageBox.Show("Se va a generar un fichero de texto con la relación de CUPS actualizados a Telegestionado Operativo con CCH. ¿Desea Continuar?", "Confirmar", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            Cursor.Current = Cursors.WaitCursor

            ' Only CUPS whose telegestion state is 1 and whose subscriber is 'Alta' are selected.
            ' They are ordered by EmpPeaje, so each per-code file keeps that grouping.
            sSql = "SELECT A.EmpPeaje, C.CUPS from EstadoTelegestionCUPS C INNER JOIN Abonados A on A.CUPS = C.CUPS WHERE C.Empresa=@Empresa AND C.Estado = 1 AND A.CondAbo= 'Alta' order by A.Emppeaje"

            Dim dComm As New SqlCommand(sSql, db)
            dComm.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa

            Dim dAdapt As New SqlDataAdapter(dComm)
            dtInventario = New DataTable

            dAdapt.Fill(dtInventario)

            ''Borramos los que no corresponden al dtDatos
            Dim i As Integer
            ' The loop runs backwards so that RemoveAt does not shift the rows still to be
            ' checked. Rows whose CUPS is absent from the grid's dtDatos are dropped.
            For i = dtInventario.Rows.Count - 1 To 0 Step -1
                Dim dRowS() As DataRow = dtDatos.Select("CUPS='" & dtInventario.Rows(i).Item("CUPS") & "'")
                If dRowS.Length = 0 Then dtInventario.Rows.RemoveAt(i)
            Next

            ''Obtenemos los empresas
            Dim dtEmpresas As DataTable
            ' ToTable(True, ...) yields the distinct EmpPeaje values, and one output file is
            ' produced for each.
            dtEmpresas = dtInventario.DefaultView.ToTable(True, "EmpPeaje")
            Dim n As Integer
            Dim dtTemp As DataTable
            Dim codEmp As Integer
            For n = 0 To dtEmpresas.Rows.Count - 1
                codEmp = Integer.Parse(dtEmpresas.Rows(n).Item(0).ToString)
                dtTemp = dtInventario.Select("EmpPeaje='" & codEmp & "'").CopyToDataTable


                Dim nCom As String
                ' The code is zero-padded to four digits for both the subfolder and the file name,
                ' so code 12 becomes "0012".
                nCom = codEmp.ToString.PadLeft(4, "0")
                Dim nFolder As String
                nFolder = AppPath(False) & "\FicherosXML\InventariosD1"
                ' The parent folder is created before the per-code subfolder, because each MkDir
                ' here creates only one missing level.
                If Not Directory.Exists(nFolder) Then
                    MkDir(nFolder)
                End If
                nFolder = nFolder & "\" & nCom
                If Not Directory.Exists(nFolder) Then
                    MkDir(nFolder)
                End If
                Dim nfile As String
                nfile = ""

                Dim nName As String
                ' The file name carries today's date as yyyyMMdd. Running the export twice on the
                ' same day overwrites the earlier file, because the StreamWriter replaces an
                ' existing file.
                nName = "Inv_Comercializadora_" & nCom & "_" & Date.Today.ToString("yyyyMMdd") & ".0"

                Dim sw As New System.IO.StreamWriter(nFolder & "\" & nName)
                ' Writes one CUPS per line, with no header.
                For Each dRow In dtTemp.Rows
                    sw.WriteLine(dRow("CUPS").ToString())

                Next
                sw.Close()

            Next

            Cursor.Current = Cursors.Default

            MessageBox.Show("Proceso terminado")

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")

        End Try
    End Sub


#End Region


#Region " GENERACION FICHEROS CNMC "

    ''' <summary>
    ''' When the current period is kept, the period type, year and month inputs are locked so that
    ''' no new period can be entered.
    ''' </summary>
    Private Sub chkMantenerPer_CheckedChanged(sender As Object, e As EventArgs) Handles chkMantenerPer.CheckedChanged
        If chkMantenerPer.Checked Then
            cbTipoPer.Enabled = False
            txtAño.Enabled = False
            txtMes.Enabled = False
        Else
            cbTipoPer.Enabled = True
            txtAño.Enabled = True
            txtMes.Enabled = True
        End If
    End Sub

    Private Sub btnFicherosCNMC_Click(sender As Object, e As EventArgs) Handles btnFicherosCNMC.Click
        Try
            ' The report radio buttons are cleared on every click. A second click hides the panel
            ' again instead of reopening it.
            rbInformeCurvas.Checked = False
            rbInventarioCNMC.Checked = False
            If pnlFicherosCNMC.Visible = True Then pnlFicherosCNMC.Visible = False : Exit Sub
            pnlFicherosCNMC.Visible = True
            pnlFicherosCNMC.BringToFront()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")

        End Try
    End Sub

    ''' <summary>
    ''' Produces a single file covering all EmpPeaje values, with one "CUPS;ENTIDAD" line per CUPS.
    ''' It stops early when the grid has no data to filter against.
    ''' </summary>
    Private Sub GeneraInventarioCNMC()
        Try
            If IsNothing(dtDatos) OrElse dtDatos.Rows.Count = 0 Then
                MessageBox.Show("No se han cargado datos en el grid.", "Welnerio")
                Exit Sub
            End If

            ' The LEFT JOIN keeps CUPS that have no matching COMERCIALIZADORAS row. For those rows
            ' ENTIDAD is DBNull, and its ToString writes an empty field after the semicolon.
            sSql = "SELECT COM.ENTIDAD, A.EMPPEAJE AS EmpPeaje, C.CUPS from EstadoTelegestionCUPS C INNER JOIN Abonados A on A.CUPS = C.CUPS LEFT JOIN COMERCIALIZADORAS COM ON A.EMPRESA=COM.EMPRESA AND A.EMPPEAJE=COM.CODIGO WHERE C.Empresa=@Empresa AND C.Estado = 1 AND A.CondAbo= 'Alta' order by A.Emppeaje"
            Dim dComm As New SqlCommand(sSql, db)
            dComm.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa

            Dim dAdapt As New SqlDataAdapter(dComm)
            dtInventario = New DataTable

            dAdapt.Fill(dtInventario)

            ''Borramos los que no corresponden al dtDatos
            Dim i As Integer
            For i = dtInventario.Rows.Count - 1 To 0 Step -1
                Dim dRowS() As DataRow = dtDatos.Select("CUPS='" & dtInventario.Rows(i).Item("CUPS") & "'")
                If dRowS.Length = 0 Then dtInventario.Rows.RemoveAt(i)
            Next

            Dim Empresa As String = ""
            Dim dcomm2 As New SqlCommand("SELECT OFICIO FROM EMPRESA WHERE CODIGOEMPRESA=@Empresa", db)
            dcomm2.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            If db.State <> ConnectionState.Open Then db.Open()
            ' OFICIO from the EMPRESA row becomes part of the file name. If no row matches,
            ' ExecuteScalar returns Nothing, the ToString call throws, and the Catch shows the
            ' message.
            Empresa = dcomm2.ExecuteScalar().ToString

            Dim nFolder As String
            nFolder = AppPath(False) & "\FicherosXML\InventariosD1_CNMC"
            If Not Directory.Exists(nFolder) Then
                MkDir(nFolder)
            End If

            If Not Directory.Exists(nFolder) Then
                MkDir(nFolder)
            End If

            Dim nfile As String
            nfile = ""

            Dim nName As String
            ' A name example is CONTADORESINTEGRADOS_yyyyMMdd_<OFICIO>.txt. As in the per-code
            ' export, a second run on the same day replaces the file.
            nName = "CONTADORESINTEGRADOS_" & Date.Today.ToString("yyyyMMdd") & "_" & Empresa & ".txt"

            Dim sw As New System.IO.StreamWriter(nFolder & "\" & nName)
            ' The progress bar's maximum equals the row count, and each row sets the value to ctr
            ' + 1, so the bar reaches full exactly on the last line.
            pbr.Maximum = dtInventario.Rows.Count
            pbr.Value = 0
            pbr.Visible = True
            pbr.BringToFront()
            For ctr As Integer = 0 To dtInventario.Rows.Count - 1
                pbr.Value = ctr + 1
                pbr.Refresh()

                sw.WriteLine(dtInventario.Rows(ctr).Item("CUPS").ToString & ";" & dtInventario.Rows(ctr).Item("ENTIDAD").ToString)
            Next
            sw.Close()

            MessageBox.Show("Proceso terminado")
            pbr.Visible = False

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")

        End Try
    End Sub

#End Region
End Class

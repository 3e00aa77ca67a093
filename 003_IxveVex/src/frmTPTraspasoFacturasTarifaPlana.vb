' Takes a date range and copies the current company's flat-rate invoices from ReciboGrafico and
' Recibo into TarifaPlanaFacturas. The Desde and Hasta text boxes and their date pickers mirror
' each other, and their key handlers limit input and move focus toward the Guardar button.
' Guardar_Click runs cargarFacturas, which reads the candidate invoices once. For each distinct
' client and invoice pair it then re-reads ReciboGrafico and FacturaPeaje and writes the results
' inside a transaction of its own. The ParseBD overloads turn database values into Integer, Double
' or String, mapping missing or unconvertible values to zero or an empty string.
Imports System.Math

Public Class frmTPTraspasoFacturasTarifaPlana
    ''' <summary>
    ''' These fields are shared by every step of cargarFacturas and are overwritten by each new
    ''' query, so their contents must not be relied on from one step to the next.
    ''' </summary>
    Dim sql As String
    Dim cmd As SqlClient.SqlCommand
    Dim da As SqlClient.SqlDataAdapter
    Dim dtDatos As DataTable
    Dim dtIns As DataTable

    Private Sub dtpDesde_CloseUp(sender As Object, e As EventArgs) Handles dtpDesde.CloseUp
        ' Only the date part of the picker value is copied, so the text box shows the date in the
        ' current culture's short form with no time.
        txtDesde.Text = dtpDesde.Value.Date
    End Sub

    Private Sub dtpHasta_CloseUp(sender As Object, e As EventArgs) Handles dtpHasta.CloseUp
        txtHasta.Text = dtpHasta.Value.Date
    End Sub

    Private Sub txtDesde_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDesde.KeyPress
        Try
            ' Enter (character code 13) moves to the Hasta box and selects its whole text, so
            ' typing replaces it; marking the key handled stops the Enter from reaching the text
            ' box.
            If Asc(e.KeyChar) = 13 Then
                txtHasta.Focus()
                txtHasta.SelectionStart = 0
                txtHasta.SelectionLength = txtHasta.Text.Length
                e.Handled = True
                Exit Sub
            End If
            ' The slash is let through so dates can be typed as dd/MM/yyyy.
            If e.KeyChar = "/" Then Exit Sub
            ' Every other key goes to compruebaNumero; a result of 0 marks the key handled, which
            ' drops it from the text box.
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtDesde_LostFocus(sender As Object, e As EventArgs) Handles txtDesde.LostFocus
        ' An empty box is accepted here; cargarFacturas refuses to run until both boxes hold text.
        If txtDesde.Text.Trim = "" Then Exit Sub
        If Not IsDate(txtDesde.Text) Then
            MessageBox.Show("Introduzca una fecha válida", "Welnerio")
            txtDesde.Text = ""
            txtDesde.Focus()
        Else
            ' A valid entry is parsed with the current culture, rewritten as dd/MM/yyyy and pushed
            ' to the picker so both controls agree.
            Dim fecha As Date = Date.Parse(txtDesde.Text)
            txtDesde.Text = Format(fecha, "dd/MM/yyyy")
            dtpDesde.Value = fecha
        End If
    End Sub

    Private Sub txtHasta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtHasta.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                ' Enter in the Hasta box moves focus to the toolbar with Guardar selected, rather
                ' than starting the transfer at once.
                ToolBar.Focus()
                Guardar.Select()
                txtHasta.SelectionStart = 0
                txtHasta.SelectionLength = txtHasta.Text.Length
                e.Handled = True
                Exit Sub
            End If
            If e.KeyChar = "/" Then Exit Sub
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtHasta_LostFocus(sender As Object, e As EventArgs) Handles txtHasta.LostFocus
        ' Same validation as the Desde box: invalid text is cleared and focus returns so the user
        ' must correct it.
        If txtHasta.Text.Trim = "" Then Exit Sub
        If Not IsDate(txtHasta.Text) Then
            MessageBox.Show("Introduzca una fecha válida", "Welnerio")
            txtHasta.Text = ""
            txtHasta.Focus()
        Else
            Dim fecha As Date = Date.Parse(txtHasta.Text)
            txtHasta.Text = Format(fecha, "dd/MM/yyyy")
            dtpHasta.Value = fecha
        End If
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Any exception raised during the transfer ends the loop at the current invoice, whose writes
    ''' are rolled back, and is shown as a message.
    ''' </summary>
    Private Sub Guardar_Click(sender As Object, e As EventArgs) Handles Guardar.Click
        Try
            cargarFacturas()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub cargarFacturas()
        If txtDesde.Text = "" Or txtHasta.Text = "" Then
            MessageBox.Show("Debe indicar un rango de fechas", "welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        Else
            ' The text is converted to Date implicitly, so text that is not a date throws here and
            ' Guardar_Click shows the message.
            Dim dFechaInicio As Date = txtDesde.Text
            Dim dFechaFin As Date = txtHasta.Text
            ' Cancelling here returns before anything is read or written.
            If MessageBox.Show("¿Desea realizar el traspaso ahora?", "welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) <> Windows.Forms.DialogResult.OK Then Exit Sub
            ' Invoices whose number already appears in TarifaPlanaFacturas for this company are
            ' left out, so running the same range again does not pick them up. Each invoice takes
            ' one plan row of its client, preferring the one in force on the invoice date. DISTINCT
            ' only collapses identical rows, so an invoice still yields one row for each distinct
            ' receipt amount; the loop below transfers only the first of them. No deduction is
            ' worked out here, so DeduccionTarifaPlana is NULL (written as 0) and RActual keeps the
            ' receipt amount, as the apply screens do for an invoice without a flat-rate change.
            sql = "SELECT DISTINCT RG.Fecha, RG.NumFactura, RG.CodAbonado, RG.NombreAbonado, " & _
                  " RG.NIF, RG.CUPS, TPC.TIPO, TPC.Aplicacion, RG.BaseImponible, " & _
                  " RG.BaseImponible AS BaseImponibleFacturada, RG.ImporteIVA, RG.Importe, " & _
                  " R.IMPORTE AS Recibo, NULL AS DeduccionTarifaPlana, R.IMPORTE AS RActual " & _
                  "FROM ReciboGrafico RG " & _
                  "INNER JOIN Recibo R ON RG.CodAbonado = R.CODIGO_CLIENTE " & _
                  " AND RG.NumFactura=R.CODIGO_FACTURA AND RG.Empresa=R.CODIGO_EMPRESA " & _
                  "CROSS APPLY (SELECT TOP 1 T.Tipo, T.Aplicacion FROM TarifaPlanaClientes T WHERE T.Empresa=RG.Empresa AND T.Cliente=RG.CodAbonado " & _
                  "ORDER BY CASE WHEN (T.FechaInicio IS NULL OR T.FechaInicio<=RG.Fecha) AND (T.FechaFinal IS NULL OR T.FechaFinal>=RG.Fecha) THEN 0 ELSE 1 END) TPC " & _
                  "WHERE RG.Empresa=@Empresa " & _
                  "AND RG.NumFactura NOT IN (select distinct Factura from TarifaPlanaFacturas WHERE Empresa=@Empresa)"
            ' The date filters are appended only when the text parses as a date, but both date
            ' parameters below are added in any case.
            If IsDate(txtDesde.Text) Then
                sql &= " AND Fecha>=@FechaInicial"
            End If
            If IsDate(txtHasta.Text) Then
                sql &= " AND Fecha<=@FechaFinal"
            End If

            cmd = New SqlClient.SqlCommand(sql, db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            ' Date.Parse reads the text with the current culture, which matches the dd/MM/yyyy
            ' form written by the LostFocus handlers.
            cmd.Parameters.Add("@FechaInicial", SqlDbType.Date).Value = Date.Parse(txtDesde.Text)
            cmd.Parameters.Add("@FechaFinal", SqlDbType.Date).Value = Date.Parse(txtHasta.Text)

            dtDatos = New DataTable
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtDatos)
            pbr.Minimum = 0
            ' The bar's maximum is the raw row count, duplicate rows included; the loop advances
            ' it once per row, skipped or not, so it ends full.
            pbr.Maximum = dtDatos.Rows.Count
            pbr.Value = 0
            pbr.Visible = True

            Dim dtConsulta As DataTable
            Dim Linea As Integer
            ' Holds "client|invoice" keys already handled in this run.
            Dim procesadas As New HashSet(Of String)

            For Each Registro In dtDatos.Rows
                pbr.Value += 1
                ' Example: invoice 1234 of client 56 with receipts of 10.00 and 12.00 returns two
                ' rows, both keyed "56|1234"; Add returns False for the second, so only the first
                ' row is transferred.
                If Not procesadas.Add(ParseBD(Registro("CodAbonado")) & "|" & ParseBD(Registro("NumFactura"))) Then Continue For
                ' The full ReciboGrafico row is read again because AñoLectura, BimLectura, NIF,
                ' CUPS and IVA1 are needed later and are not in the first query.
                sql = "SELECT * FROM ReciboGrafico WHERE Empresa=@Empresa AND CodAbonado=@CodAbonado AND NumFactura=@NumFactura"
                cmd = New SqlClient.SqlCommand(sql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = ParseBD(Registro("CodAbonado"))
                cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = ParseBD(Registro("NumFactura"))

                dtConsulta = New DataTable
                da = New SqlClient.SqlDataAdapter(cmd)
                da.Fill(dtConsulta)
                ' If the invoice is missing, a message is shown and the invoice is skipped with
                ' nothing written.
                If dtConsulta.Rows.Count = 0 Then
                    MessageBox.Show("Ha ocurrido un error con la factura (" + " " & ParseBD(Registro("NumFactura")) & " ) se omitirá en el proceso")
                    Continue For
                End If
                Dim drReciboGrafico As DataRow = dtConsulta.Rows(0)

                'Comprobamos que existe la tabla de facturas
                sql = "SELECT * FROM FacturaPeaje WHERE Empresa=@Empresa AND CodAbonado=@CodAbonado AND NumFactura=@NumFactura"
                ' The FacturaPeaje row supplies the period consumptions summed into kWhConsumido;
                ' without it the invoice is skipped the same way.
                cmd = New SqlClient.SqlCommand(sql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = ParseBD(Registro("CodAbonado"))
                cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = ParseBD(Registro("NumFactura"))

                dtConsulta = New DataTable
                da = New SqlClient.SqlDataAdapter(cmd)
                da.Fill(dtConsulta)
                If dtConsulta.Rows.Count = 0 Then
                    MessageBox.Show("Ha ocurrido un error con la factura (" + " " & ParseBD(Registro("NumFactura")) & " ) se omitirá en el proceso")
                    Continue For
                End If

                Dim drFacturaPeaje As DataRow = dtConsulta.Rows(0)
                ' The transaction starts only after both reads succeed, and the reads above run
                ' outside it. Each invoice commits on its own, so invoices completed before a
                ' failure stay written.
                Dim tx As SqlClient.SqlTransaction = db.BeginTransaction()
                Try


                ' Only invoices whose plan applies to the taxable base ("BI") get the
                ' ReciboGrafico update and the additional invoice line.
                If Registro("Aplicacion") = "BI" Then
                    'actualizamos los datos con descuentos sin IVA
                    sql = "UPDATE ReciboGrafico SET BaseImponible=@BaseImponible, ImporteIVA=@ImporteIVA," & _
                          " Importe=@Importe WHERE Empresa=@Empresa AND CodAbonado=@CodAbonado AND" & _
                          " NumFactura=@NumFactura"

                    ' The values written back are the row's own base, VAT and total, since
                    ' BaseImponibleFacturada is selected as RG.BaseImponible, so the amounts stay
                    ' as they were read.
                    cmd = New SqlClient.SqlCommand(sql, db)
                    cmd.Transaction = tx
                    cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = ParseBD(Registro("CodAbonado"))
                    cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = ParseBD(Registro("NumFactura"))
                    cmd.Parameters.Add("@BaseImponible", SqlDbType.Float).Value = ParseBD(Registro("BaseImponibleFacturada"), 0.1)
                    cmd.Parameters.Add("@ImporteIVA", SqlDbType.Float).Value = ParseBD(Registro("ImporteIVA"), 0.1)
                    cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = ParseBD(Registro("Importe"), 0.1)
                    cmd.ExecuteNonQuery()

                    'Obtenemos el maximo entero para la insercion
                    sql = "SELECT MAX(Linea) FROM FacturasMLLineasAdicionales " & _
                          "WHERE Empresa=@Empresa AND Cliente=@Cliente AND " & _
                          "AñoAFacturar=@AñoAFacturar AND MesAFacturar=@MesAFacturar"

                    ' Lines are numbered per company, client, reading year and period (AñoLectura
                    ' and BimLectura).
                    cmd = New SqlClient.SqlCommand(sql, db)
                    cmd.Transaction = tx
                    cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(Registro("CodAbonado"))
                    cmd.Parameters.Add("@AñoAFacturar", SqlDbType.Int).Value = ParseBD(drReciboGrafico("AñoLectura"))
                    cmd.Parameters.Add("@MesAFacturar", SqlDbType.Int).Value = ParseBD(drReciboGrafico("BimLectura"))

                    Linea = ParseBD(cmd.ExecuteScalar)
                    Linea = Linea + 1

                    'Insertamos un registro en la tabla de lineas adicionales
                    sql = "INSERT INTO facturasMLLineasAdicionales " & _
                          " (Empresa, Cliente, AñoAFacturar, MesAFacturar, Linea, CodigoBiblioteca," & _
                          " Descripcion,Cantidad, PrecioUnitario ,Importe ,FacturaIncluida)" & _
                          " VALUES(@Empresa, @Cliente, @AñoAFacturar, @MesAFacturar, @Linea," & _
                          " @CodigoBiblioteca, @Descripcion,@Cantidad, @PrecioUnitario, @Importe, " & _
                          "@FacturaIncluida)"

                    cmd = New SqlClient.SqlCommand(sql, db)
                    cmd.Transaction = tx
                    cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(Registro("CodAbonado"))
                    cmd.Parameters.Add("@AñoAFacturar", SqlDbType.Int).Value = ParseBD(drReciboGrafico("AñoLectura"))
                    cmd.Parameters.Add("@MesAFacturar", SqlDbType.Int).Value = ParseBD(drReciboGrafico("BimLectura"))
                    cmd.Parameters.Add("@Linea", SqlDbType.Int).Value = Linea
                    cmd.Parameters.Add("@CodigoBiblioteca", SqlDbType.Int).Value = 500
                    cmd.Parameters.Add("@Descripcion", SqlDbType.NVarChar).Value = "Aplicacion de Tarifa Plana"
                    cmd.Parameters.Add("@Cantidad", SqlDbType.Int).Value = 1
                    ' DeduccionTarifaPlana is NULL in the selection, and ParseBD maps NULL to 0,
                    ' so the added line has a unit price and amount of 0.
                    cmd.Parameters.Add("@PrecioUnitario", SqlDbType.Float).Value = ParseBD(Registro("DeduccionTarifaPlana"), 0.1)
                    cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = ParseBD(Registro("DeduccionTarifaPlana"), 0.1)
                    cmd.Parameters.Add("@FacturaIncluida", SqlDbType.Int).Value = ParseBD(Registro("NumFactura"))

                    cmd.ExecuteNonQuery()

                End If

                'Insertamos la nueva factura
                sql = "SELECT COUNT(*) FROM TarifaPlanaFacturas WHERE Empresa=@Empresa AND Factura=@Factura AND FechaFactura = @FechaFactura AND Cliente=@Cliente"
                ' The existence check matches company, invoice number, invoice date and client.
                cmd = New SqlClient.SqlCommand(sql, db)
                cmd.Transaction = tx
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = ParseBD(Registro("NumFactura"))
                cmd.Parameters.Add("@FechaFactura", SqlDbType.DateTime).Value = Date.Parse(Registro("Fecha"))
                cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(Registro("CodAbonado"))

                ' Only a count of exactly 1 takes the UPDATE branch; 0, or more than one, inserts
                ' a new row. The UPDATE's WHERE clause keys only on company and invoice number.
                If cmd.ExecuteScalar = 1 Then
                    'Si ya existe la factura obtenida actualizamos la que hay por si ha habido modificaciones
                    sql = "Update TarifaPlanaFacturas SET FechaFactura = @FechaFactura,  Cliente = @Cliente," & _
                            "NombreCliente = @NombreCliente,DNI = @DNI,CUPS = @CUPS,  Tipo = @Tipo, " & _
                            "Aplicacion = @Aplicacion,  BaseImponibleReal = @BaseImponibleReal,  PorcIVAOrigen=@PorcIVAOrigen, " & _
                            "ImporteIVAOrigen=@ImporteIVAOrigen,  DeduccionTarifaPlana = @DeduccionTarifaPlana,  " & _
                            "BaseImponibleFacturada = @BaseImponibleFacturada, PorcIVA=@PorcIVA," & _
                            " ImporteIVA = @ImporteIVA," & _
                            " ImporteFactura = @ImporteFactura," & _
                            " ImporteReciboOrigen=@ImporteReciboOrigen," & _
                            " ImporteReciboActual=@ImporteReciboActual ," & _
                            "kWhConsumido = @kWhConsumido" & _
                            " WHERE Empresa=@Empresa AND Factura=@Factura"
                Else
                    sql = "INSERT INTO TarifaPlanaFacturas (Empresa,Factura ,FechaFactura,Cliente," & _
                          "NombreCliente,DNI,CUPS, Tipo, Aplicacion, BaseImponibleReal, " & _
                          "PorcIVAOrigen, ImporteIVAOrigen, DeduccionTarifaPlana," & _
                          "BaseImponibleFacturada, PorcIVA, ImporteIVA,ImporteFactura,ImporteReciboOrigen, ImporteReciboActual ,kWhConsumido)" & _
                          " VALUES(@Empresa,@Factura,@FechaFactura,@Cliente,@NombreCliente,@DNI,@CUPS,@Tipo," & _
                          "@Aplicacion,@BaseImponibleReal,@PorcIVAOrigen,@ImporteIvaOrigen,@DeduccionTarifaPlana," & _
                          "@BaseImponibleFacturada,@PorcIVA,@ImporteIVA,@ImporteFactura,@ImporteReciboOrigen,@ImporteReciboActual,@kWhConsumido)"
                End If

                ' One parameter set serves both statements: the UPDATE uses @Empresa and @Factura
                ' in its WHERE clause and the rest in its SET list, while the INSERT uses them all
                ' as values.
                cmd = New SqlClient.SqlCommand(sql, db)
                cmd.Transaction = tx
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = ParseBD(Registro("NumFactura"))
                cmd.Parameters.Add("@FechaFactura", SqlDbType.DateTime).Value = Date.Parse(Registro("Fecha"))
                cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(Registro("CodAbonado"))
                cmd.Parameters.Add("@NombreCliente", SqlDbType.NVarChar).Value = ParseBD(Registro("NombreAbonado"), "")
                ' NIF and CUPS come from the freshly read ReciboGrafico row rather than from the
                ' selection.
                cmd.Parameters.Add("@DNI", SqlDbType.NVarChar).Value = ParseBD(drReciboGrafico("NIF"), "")
                cmd.Parameters.Add("@CUPS", SqlDbType.NVarChar).Value = ParseBD(drReciboGrafico("CUPS"), "")
                cmd.Parameters.Add("@Tipo", SqlDbType.NVarChar).Value = ParseBD(Registro("Tipo"), "")
                cmd.Parameters.Add("@Aplicacion", SqlDbType.NVarChar).Value = ParseBD(Registro("Aplicacion"), "")
                cmd.Parameters.Add("@BaseImponibleReal", SqlDbType.Float).Value = ParseBD(Registro("BaseImponible"), 0.1)
                cmd.Parameters.Add("@PorcIVAOrigen", SqlDbType.Float).Value = ParseBD(drReciboGrafico("IVA1"), 0.1)
                cmd.Parameters.Add("@ImporteIVAOrigen", SqlDbType.Float).Value = ParseBD(drReciboGrafico("ImporteIVA"), 0.1)
                cmd.Parameters.Add("@DeduccionTarifaPlana", SqlDbType.Float).Value = ParseBD(Registro("DeduccionTarifaPlana"), 0.1)
                ' For plans other than "BI", the invoiced base, VAT percentage and VAT amount are
                ' stored as NULL.
                If Registro("Aplicacion") = "BI" Then
                    cmd.Parameters.Add("@BaseImponibleFacturada", SqlDbType.Float).Value = ParseBD(Registro("BaseImponibleFacturada"), 0.1)
                    cmd.Parameters.Add("@PorcIVA", SqlDbType.Float).Value = ParseBD(drReciboGrafico("IVA1"), 0.1)
                    cmd.Parameters.Add("@ImporteIVA", SqlDbType.Float).Value = ParseBD(Registro("ImporteIVA"), 0.1)
                Else
                    cmd.Parameters.Add("@BaseImponibleFacturada", SqlDbType.Float).Value = DBNull.Value
                    cmd.Parameters.Add("@PorcIVA", SqlDbType.Float).Value = DBNull.Value
                    cmd.Parameters.Add("@ImporteIVA", SqlDbType.Float).Value = DBNull.Value
                End If
                cmd.Parameters.Add("@ImporteFactura", SqlDbType.Float).Value = ParseBD(Registro("Importe"), 0.1)
                cmd.Parameters.Add("@ImporteReciboOrigen", SqlDbType.Float).Value = ParseBD(Registro("Recibo"), 0.1)
                cmd.Parameters.Add("@ImporteReciboActual", SqlDbType.Float).Value = ParseBD(Registro("RActual"), 0.1)
                ' NULL periods count as 0; for example, P1 = 100, P2 = 50 and the rest NULL gives
                ' 150 kWh.
                cmd.Parameters.Add("@kWhConsumido", SqlDbType.Float).Value = ParseBD(drFacturaPeaje("TotConsumoP1"), 0.1) + ParseBD(drFacturaPeaje("TotConsumoP2"), 0.1) + ParseBD(drFacturaPeaje("TotConsumoP3"), 0.1) + ParseBD(drFacturaPeaje("TotConsumoP4"), 0.1) + ParseBD(drFacturaPeaje("TotConsumoP5"), 0.1) + ParseBD(drFacturaPeaje("TotConsumoP6"), 0.1)
                cmd.ExecuteNonQuery()

                'Actualizamos la tabla RECIBOS
                sql = "UPDATE RECIBO SET IMPORTE=@Importe, IMPORTE_EUROS=@Importe " & _
                      " WHERE CODIGO_EMPRESA = @Empresa AND CODIGO_CLIENTE=@Cliente" & _
                      " AND CODIGO_FACTURA = @Factura"

                ' The UPDATE matches every receipt of this client and invoice, setting IMPORTE and
                ' IMPORTE_EUROS to this row's RActual, which the selection sets equal to the
                ' receipt amount.
                cmd = New SqlClient.SqlCommand(sql, db)
                cmd.Transaction = tx
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(Registro("CodAbonado"))
                cmd.Parameters.Add("@Factura", SqlDbType.Int).Value = ParseBD(Registro("NumFactura"))
                cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = ParseBD(Registro("RActual"), 0.1)
                cmd.ExecuteNonQuery()
                ' The commit comes only after all writes for this invoice have succeeded.
                tx.Commit()
                Catch
                    ' Any failure undoes this invoice's writes, and rethrowing ends the loop so
                    ' Guardar_Click can report the error.
                    tx.Rollback()
                    Throw
                End Try

            Next

            ' Reached only when every row has been handled without an exception.
            pbr.Visible = False
            MessageBox.Show("Proceso terminado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub frmTraspasoFacturasTarifaPlana_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

        Catch ex As Exception
            MessageBox.Show(ex.Message, "welnerio")

        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 for Nothing, DBNull or a value Convert.ToInt32 cannot handle, such as non-numeric
    ''' text. Fractional values are rounded to even, so 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Private Function ParseBD(entrada As Object) As Integer

        Try
            If Not entrada Is Nothing AndAlso entrada IsNot DBNull.Value Then
                Return Convert.ToInt32(entrada)
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' The muestra argument only selects this Double overload; its value is never read. Missing or
    ''' unconvertible input yields 0.
    ''' </summary>
    Private Function ParseBD(entrada As Object, muestra As Double) As Double

        Try
            If Not entrada Is Nothing AndAlso entrada IsNot DBNull.Value Then
                Return Convert.ToDouble(entrada)
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' The muestra argument only selects this String overload; missing or unconvertible input
    ''' yields an empty string.
    ''' </summary>
    Private Function ParseBD(entrada As Object, muestra As String) As String

        Try
            If Not entrada Is Nothing AndAlso entrada IsNot DBNull.Value Then
                Return Convert.ToString(entrada)
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Class

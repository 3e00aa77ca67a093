' Code for an invoice-review form: it finds customers by code or by name, keeps four text-box and
' date-picker pairs in step, and exports the grid to Excel. It also opens a manual inventory
' import dialog and copies territorial supplement data from each grid row's invoice XML into the
' matching purchase invoice record. Every query runs on the shared Datos.db connection and is
' filtered by Datos.CodigoEmpresa. The supplement batch also sets Datos.cliente for each row
' before the province query reads it. The date handlers never touch the database; they only
' normalise text to dd/MM/yyyy and copy values between a text box and its picker.
Imports System.Data.SqlClient

Partial Public Class FacturasXml2017
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Looks up the customer name for the typed code within the current company. Only the first
    ''' matching row is used, and a miss clears the name box.
    ''' </summary>
    Private Sub btnCodigo_Click(sender As System.Object, e As System.EventArgs) Handles btnCodigo.Click
        If tbCodigo.Text <> "" Then
            Dim codigo As Integer
            Try
                ' CInt rejects text that is not numeric, and the catch turns that into the same
                ' prompt used for an empty box. CInt also accepts decimal text and rounds it to a
                ' whole code.
                codigo = CInt(tbCodigo.Text)
            Catch ex As Exception
                MessageBox.Show("Introduce un código de cliente.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End Try
            Dim cmd As SqlCommand = New SqlCommand("Select NombreAbonado from Abonados where empresa=@empresa and CodAbonado=@codAbonado", Datos.db)
            cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmd.Parameters.Add("@codAbonado", SqlDbType.Int).Value = codigo
            Dim da As SqlDataAdapter = New SqlDataAdapter(cmd)
            Dim cb As SqlCommandBuilder = New SqlCommandBuilder(da)
            Dim dt As DataTable = New DataTable
            da.Fill(dt)
            If (dt.Rows.Count > 0) Then
                ' The table is filled only to read one value. The command builder created above
                ' plays no part in the read.
                tbNombre.Text = dt.Rows(0).Item("NombreAbonado")
            Else
                tbNombre.Text = ""
                MessageBox.Show("No hay un cliente con este código.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
        Else
            MessageBox.Show("Introduce un código de cliente.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    ''' <summary>
    ''' Works the other way from the code lookup: the exact name is matched inside the current
    ''' company. If several customers share the name, the code of the first returned row wins.
    ''' </summary>
    Private Sub btnNombre_Click(sender As System.Object, e As System.EventArgs) Handles btnNombre.Click
        If tbNombre.Text <> "" Then
            Dim nombre As String = tbNombre.Text
            Dim cmd As SqlCommand = New SqlCommand("Select codAbonado from Abonados where empresa=@empresa and NombreAbonado=@nombre", Datos.db)
            cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmd.Parameters.Add("@nombre", SqlDbType.NVarChar).Value = nombre
            Dim da As SqlDataAdapter = New SqlDataAdapter(cmd)
            Dim cb As SqlCommandBuilder = New SqlCommandBuilder(da)
            Dim dt As DataTable = New DataTable
            da.Fill(dt)
            If (dt.Rows.Count > 0) Then
                tbCodigo.Text = dt.Rows(0).Item("codAbonado")
            Else
                tbCodigo.Text = ""
                MessageBox.Show("No hay un cliente con este nombre.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
        Else
            MessageBox.Show("Introduce un nombre de cliente.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    ''' <summary>
    ''' On leaving the box, valid date text is rewritten as dd/MM/yyyy and pushed into the paired
    ''' picker. Invalid text keeps the focus and selects the whole entry so it can be retyped.
    ''' </summary>
    Private Sub txtFechaDesde_LostFocus(sender As System.Object, e As System.EventArgs) Handles txtFechaDesde.LostFocus
        Try
            If txtFechaDesde.Text <> "" Then
                If IsDate(txtFechaDesde.Text) Then
                    Dim fecha As Date = Date.Parse(txtFechaDesde.Text)
                    txtFechaDesde.Text = Format(fecha, "dd/MM/yyyy")
                    dtDesde.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    txtFechaDesde.Focus()
                    txtFechaDesde.SelectionStart = 0
                    txtFechaDesde.SelectionLength = (txtFechaDesde.Text.Length)
                End If
            Else
                ' An empty start date means no lower bound, so the picker falls back to 1 January
                ' 1753. Day and month are both 01, so CDate gives the same date in either
                ' day/month order.
                dtDesde.Value = CDate("01/01/1753")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the date picked in the calendar back into the text box in dd/MM/yyyy form. Focus then
    ''' moves on to the end-date box, so the start date is not parsed again straight away.
    ''' </summary>
    Private Sub dtpFechaDesde_CloseUp(sender As System.Object, e As System.EventArgs) Handles dtDesde.CloseUp
        Try
            txtFechaDesde.Text = Format(Date.Parse(dtDesde.Value), "dd/MM/yyyy")
            txtFechaHasta.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtFechaHasta_LostFocus(sender As System.Object, e As System.EventArgs) Handles txtFechaHasta.LostFocus
        Try
            If txtFechaHasta.Text <> "" Then
                If IsDate(txtFechaHasta.Text) Then
                    Dim fecha As Date = Date.Parse(txtFechaHasta.Text)
                    txtFechaHasta.Text = Format(fecha, "dd/MM/yyyy")
                    dtHasta.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    txtFechaHasta.Focus()
                    txtFechaHasta.SelectionStart = 0
                    txtFechaHasta.SelectionLength = (txtFechaHasta.Text.Length)
                End If
            Else
                ' An empty end date means up to now, so the picker takes the current date and
                ' time.
                dtHasta.Value = Date.Now
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same as the start-date close-up, except that focus stays on the end-date box.
    ''' </summary>
    Private Sub dtHasta_CloseUp(sender As System.Object, e As System.EventArgs) Handles dtHasta.CloseUp
        Try
            txtFechaHasta.Text = Format(Date.Parse(dtHasta.Value), "dd/MM/yyyy")
            txtFechaHasta.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Second pair of range controls, with the same rules as the first: normalise valid text,
    ''' reselect invalid text, and use the current moment when the box is empty.
    ''' </summary>
    Private Sub tbHasta_LostFocus(sender As System.Object, e As System.EventArgs) Handles tbHasta.LostFocus
        Try
            If tbHasta.Text <> "" Then
                If IsDate(tbHasta.Text) Then
                    Dim fecha As Date = Date.Parse(tbHasta.Text)
                    tbHasta.Text = Format(fecha, "dd/MM/yyyy")
                    tpHasta.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    tbHasta.Focus()
                    tbHasta.SelectionStart = 0
                    tbHasta.SelectionLength = (tbHasta.Text.Length)
                End If
            Else
                tpHasta.Value = Date.Now
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub tpHasta_CloseUp(sender As System.Object, e As System.EventArgs) Handles tpHasta.CloseUp
        Try
            ' Value.Date drops the time part before formatting, so a picked date and a typed date
            ' look the same in the box.
            tbHasta.Text = Format(Date.Parse(tpHasta.Value.Date), "dd/MM/yyyy")
            tbHasta.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Start date of the second pair. An empty box falls back to 1 January 1753, as in the first
    ''' pair.
    ''' </summary>
    Private Sub tbDesde_LostFocus(sender As System.Object, e As System.EventArgs) Handles tbDesde.LostFocus
        Try
            If tbDesde.Text <> "" Then
                If IsDate(tbDesde.Text) Then
                    Dim fecha As Date = Date.Parse(tbDesde.Text)
                    tbDesde.Text = Format(fecha, "dd/MM/yyyy")
                    tpDesde.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    tbDesde.Focus()
                    tbDesde.SelectionStart = 0
                    tbDesde.SelectionLength = (tbDesde.Text.Length)
                End If
            Else
                tpDesde.Value = CDate("01/01/1753")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub tpDesde_CloseUp(sender As System.Object, e As System.EventArgs) Handles tpDesde.CloseUp
        Try
            tbDesde.Text = Format(Date.Parse(tpDesde.Value.Date), "dd/MM/yyyy")
            tbDesde.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the text cannot be parsed as a Double in the current culture. For example,
    ''' "abc" or an empty string gives True and "123" gives False. The catch only matters if
    ''' TryParse itself throws.
    ''' </summary>
    Private Function demasiadoLargo(ByVal numero As String) As Boolean
        Try
            Dim numeroD As Double
            Dim bEsNumero As Boolean = Double.TryParse(numero, numeroD)
            Return Not bEsNumero
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    Private Sub ExcelExport_Click(sender As System.Object, e As System.EventArgs) Handles ExcelExport.Click
        Try
            ' The grid's source is cast to a DataTable. The file name adds a yyyyMMddHHmmss stamp
            ' to the application path, so exports made in different seconds get different files.
            Datos.ExcelDataTable(CType(Me.gridDatos.DataSource, System.Data.DataTable), Datos.AppPath(True) & "ExportacionExcelFacturas_" & Format(DateTime.Parse(Now), "yyyyMMddHHmmss") & ".xlsx", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub ImportarInventarioManual_Click(sender As System.Object, e As System.EventArgs) Handles ImportarInventarioManual.Click
        Try
            ' ShowDialog opens the default instance of the import form modally, so this handler
            ' waits until that form closes.
            frmImportarInventarioManual.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Runs only after the user confirms. Each grid row holds an invoice XML in its Fichero column.
    ''' The row's purchase invoice is found from the distributor's supplier, series and number, and
    ''' its BOE2013 columns are filled from concepts 48 and 49.
    ''' </summary>
    Private Sub btnRecargarSuplementosTerritoriales_Click(sender As Object, e As EventArgs) Handles btnRecargarSuplementosTerritoriales.Click
        Try
            If MessageBox.Show("¿Desea traspasar toda la información de los Suplementos Territoriales de los ficheros seleccionados a las facturas de peaje correspondientes?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                ' Each row has its own Try with an empty catch. Any error inside it, such as bad
                ' XML or a distributor code with no row, skips that row without a message while
                ' the loop goes on.
                For Each row As DataRow In gridDatos.DataSource.Rows
                    Try
                        ' Datos.cliente is shared state. It must be set here, before the province
                        ' query for concepts 48 and 49 reads it as its @cliente parameter.
                        Datos.cliente = row("Codigo Cliente")
                        ' The incidence text is stored for each row, with a database null turned
                        ' into an empty string.
                        textoIncidencias = IIf(Not IsDBNull(row("TextoIncidencia")), row("TextoIncidencia"), "")
                        Dim s As New XmlHelper
                        Dim msg As New Facturacion2017.MensajeFacturacion
                        Dim num As String
                        Dim cod As String
                        ' The Fichero text is deserialized into a MensajeFacturacion. The instance
                        ' created just above is replaced by the result. Only the first FacturaATR
                        ' of the message is used below.
                        msg = s.Deserialize(New System.Xml.Serialization.XmlSerializer(New Facturacion2017.MensajeFacturacion().GetType), row("Fichero"))

                        If (Not IsNothing(msg.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura)) Then
                            num = msg.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura
                            ' The fiscal code is split into a number (its last 20 characters) and
                            ' a series (what comes before them). For example, a 26-character code
                            ' "FE2017" plus 20 digits gives series "FE2017" and the 20 digits as
                            ' number. A 5-character code "12345" keeps number "12345".
                            cod = num
                            If num.Length > 20 Then num = num.Substring(num.Length - 20, 20)
                        Else
                            num = msg.Facturas.FacturaATR(0).DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura
                            cod = num
                            If num.Length > 20 Then num = num.Substring(num.Length - 20, 20)
                        End If
                        If cod.Length > 20 Then
                            ' When the code is longer than 20 characters, cod keeps the text before
                            ' the last 20. Otherwise it becomes empty and is looked up as series "E".
                            cod = cod.Substring(0, cod.Length - 20)
                        Else
                            cod = ""
                        End If
                        If cod = "" Then cod = "E"

                        ' The issuing company's code selects the distributor. The distributor
                        ' gives the supplier that owns the purchase invoice and the flag that
                        ' controls the date shift further down.
                        Dim distribuidora As String = msg.Cabecera.CodigoREEEmpresaEmisora.ToString
                        Dim cups As String = msg.Cabecera.CUPS.ToString
                        Dim cmd As SqlCommand = New SqlCommand("SELECT proveedor,MantenerFechasF1 FROM EmpresasDistribuidoras where empresa=@empresa and codigo=@codigo", Datos.db)
                        cmd.Parameters.Add("@codigo", SqlDbType.NVarChar).Value = distribuidora
                        cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                        Dim da As SqlDataAdapter = New SqlDataAdapter(cmd)
                        Dim cb As SqlCommandBuilder = New SqlCommandBuilder(da)
                        Dim dt1 As DataTable = New DataTable
                        da.Fill(dt1)
                        ' Rows(0) is read without a count check, so an unknown distributor code
                        ' throws here. The per-row catch then skips this file without a message.
                        Dim mantenerFechasF1 As Boolean = dt1.Rows(0)("MantenerFechasF1")
                        Dim proveedor As Integer
                        Try
                            ' A null supplier cannot be converted to Integer. The user is told
                            ' which distributor has none, and Continue For moves on to the next
                            ' file.
                            proveedor = dt1.Rows(0)("Proveedor")
                        Catch ex As Exception
                            MessageBox.Show("La distribuidora con código " + distribuidora + " no tiene un proveedor asociado", "Welnerio")
                            Continue For
                        End Try

                        ' SELECT * is used so the command builder can generate the UPDATE issued
                        ' after the concepts are processed. This needs the result to include the
                        ' table's key column. Only the first matching row is ever edited.
                        Dim cmd2 As SqlCommand = New SqlCommand("Select * from ReciboGraficoCompras where empresa=@empresa and Proveedor=@proveedor and Serie=@serie and Numero=@numero", Datos.db)
                        cmd2.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                        cmd2.Parameters.Add("@proveedor", SqlDbType.Int).Value = proveedor
                        cmd2.Parameters.Add("@serie", SqlDbType.NVarChar).Value = Trim(cod)
                        cmd2.Parameters.Add("@numero", SqlDbType.NVarChar).Value = num
                        Dim da2 As SqlDataAdapter = New SqlDataAdapter(cmd2)
                        Dim cb2 As SqlCommandBuilder = New SqlCommandBuilder(da2)
                        Dim dt As DataTable = New DataTable
                        da2.Fill(dt)
                        ' No purchase invoice matches this supplier, series and number, so there
                        ' is nothing to update for this file.
                        If (dt.Rows.Count = 0) Then
                            Continue For
                        End If

                        Try
                            If (Not IsNothing(msg.Facturas.FacturaATR(0).ConceptoRepercutible)) Then
                                For Each concepto As Facturacion2017.ConceptoRepercutibleFact In msg.Facturas.FacturaATR(0).ConceptoRepercutible
                                    Dim codConcepto As String = ""
                                    Dim importeConcepto As Double = 0
                                    Try
                                        ' The concept code is an enum value, and the text "Item"
                                        ' is removed from its name, so a member named Item48
                                        ' compares as "48". If reading the code or the amount
                                        ' fails, the empty string or 0 is kept.
                                        codConcepto = concepto.ConceptoRepercutible.ToString
                                        codConcepto = Replace(codConcepto, "Item", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        importeConcepto = Double.Parse(concepto.ImporteTotalConceptoRepercutible)
                                    Catch ex As Exception

                                    End Try

                                    If codConcepto = "48" Or codConcepto = "49" Then
                                        ' The province name comes through a left join on company
                                        ' and supply province. A customer with no matching
                                        ' province still returns a row. A customer that is not
                                        ' found returns none and gets the text without a province.
                                        Dim cmd3 = New SqlCommand("Select [prov-nom] from Abonados left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.provinciasum=Tablaprovincias.[prov-cod] where Abonados.empresa=@empresa and Abonados.CodAbonado=@cliente", Datos.db)
                                        cmd3.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                                        cmd3.Parameters.Add("@cliente", SqlDbType.NVarChar).Value = Datos.cliente
                                        Dim da3 As SqlDataAdapter = New SqlDataAdapter(cmd3)
                                        Dim cb3 As SqlCommandBuilder = New SqlCommandBuilder(da3)
                                        Dim dt3 As DataTable = New DataTable
                                        da3.Fill(dt3)
                                        If dt3.Rows.Count <> 0 Then
                                            If Not IsNothing(dt3(0)("prov-nom")) Then
                                                dt.Rows(0)("BOE2013TextoSuplemento") = "Suplemento territorial por tributos autonómicos de la Provincia de " & dt3.Rows(0)("prov-nom") & " del año 2013"
                                            Else
                                                dt.Rows(0)("BOE2013TextoSuplemento") = "Suplemento territorial por tributos autonómicos del año 2013"
                                            End If
                                        Else
                                            dt.Rows(0)("BOE2013TextoSuplemento") = "Suplemento territorial por tributos autonómicos del año 2013"
                                        End If
                                        'PARÁMETROS FACTURACIÓN
                                        Dim fraccion As String = "0"
                                        Dim potraux As Double
                                        Dim consaux As Double
                                        Dim comentario As String
                                        ' When the concept has no comment, potraux and consaux
                                        ' stay at 0. The parameters text then shows 0.000 kW and 0
                                        ' kWh.
                                        If Not IsNothing(concepto.Comentarios) Then

                                            comentario = concepto.Comentarios.ToString

                                            Dim po1 As String
                                            Dim po2 As String
                                            Dim po3 As String
                                            Dim po4 As String
                                            Dim po5 As String
                                            Dim po6 As String
                                            Dim cons1 As String
                                            Dim cons2 As String
                                            Dim cons3 As String
                                            Dim cons4 As String
                                            Dim cons5 As String
                                            Dim cons6 As String
                                            ' The fields are cut at fixed 14-character positions.
                                            ' Substring(348, 14) needs at least 362 characters, so
                                            ' a shorter comment leaves every field empty.
                                            If Len(comentario) > 361 Then
                                                po1 = comentario.Substring(6, 14)
                                                po2 = comentario.Substring(20, 14)
                                                po3 = comentario.Substring(34, 14)
                                                po4 = comentario.Substring(48, 14)
                                                po5 = comentario.Substring(62, 14)
                                                po6 = comentario.Substring(76, 14)
                                                cons1 = comentario.Substring(278, 14)
                                                cons2 = comentario.Substring(292, 14)
                                                cons3 = comentario.Substring(306, 14)
                                                cons4 = comentario.Substring(320, 14)
                                                cons5 = comentario.Substring(334, 14)
                                                cons6 = comentario.Substring(348, 14)
                                                ' Characters 4 and 5 hold the instalment number,
                                                ' such as "03", which Integer.Parse later reads as
                                                ' 3. The six 14-character power fields start at 6,
                                                ' and the six consumption fields start at 278.
                                                fraccion = comentario.Substring(4, 2)
                                            Else
                                                po1 = ""
                                                po2 = ""
                                                po3 = ""
                                                po4 = ""
                                                po5 = ""
                                                po6 = ""
                                                cons1 = ""
                                                cons2 = ""
                                                cons3 = ""
                                                cons4 = ""
                                                cons5 = ""
                                                cons6 = ""
                                                ' The short-comment branch assigns the number 0 to a
                                                ' String, so fraccion becomes "0" and later parses
                                                ' as instalment 0.
                                                fraccion = 0
                                            End If

                                            ' potraux ends as the largest non-empty power field.
                                            ' Each string field is converted to Double for the
                                            ' comparison. For example, fields "00000000005750" and
                                            ' "00000000004600" keep 5750.
                                            If po1.Trim <> "" Then
                                                potraux = po1
                                            Else
                                                potraux = 0
                                            End If
                                            If po2.Trim <> "" Then
                                                If po2 > potraux Then
                                                    potraux = po2
                                                End If
                                            End If
                                            If po3.Trim <> "" Then
                                                If po3 > potraux Then
                                                    potraux = po3
                                                End If
                                            End If
                                            If po4.Trim <> "" Then
                                                If po4 > potraux Then
                                                    potraux = po4
                                                End If
                                            End If
                                            If po5.Trim <> "" Then
                                                If po5 > potraux Then
                                                    potraux = po5
                                                End If
                                            End If
                                            If po6.Trim <> "" Then
                                                If po6 > potraux Then
                                                    potraux = po6
                                                End If
                                            End If

                                            ' Each non-empty consumption field overwrites the last
                                            ' one, so the last non-empty field wins. For example,
                                            ' "00000000012345" gives 12345 / 100 = 123.45. A value
                                            ' above Integer.MaxValue makes Integer.Parse throw,
                                            ' which ends the concept loop through the catch below.
                                            If cons1.Trim <> "" Then
                                                consaux = Integer.Parse(cons1) / 100
                                            End If
                                            If cons2.Trim <> "" Then
                                                consaux = Integer.Parse(cons2) / 100
                                            End If
                                            If cons3.Trim <> "" Then
                                                consaux = Integer.Parse(cons3) / 100
                                            End If
                                            If cons4.Trim <> "" Then
                                                consaux = Integer.Parse(cons4) / 100
                                            End If
                                            If cons5.Trim <> "" Then
                                                consaux = Integer.Parse(cons5) / 100
                                            End If
                                            If cons6.Trim <> "" Then
                                                consaux = Integer.Parse(cons6) / 100
                                            End If
                                            ' The largest power is divided by 1000 before display.
                                            ' 5750 becomes 5.750 under the "##0.000" format.
                                            potraux = potraux / 1000

                                        End If
                                        dt.Rows(0)("BOE2013TextoParametrosFacturacion") = "Parámetros Facturación: Del " + Format(potraux, "##0.000") + "kW y " + CStr(consaux) + " kWh."

                                        'PERIODO REGULARIZACIÓN
                                        Dim fechaDesde As String
                                        Dim fechaHasta As String
                                        ' Items and ItemsElementName are parallel arrays. Each
                                        ' name entry says whether the matching item is the start
                                        ' or the end date. Both arrays are read at indexes 0 and
                                        ' 1, so fewer than two entries throws into the catch
                                        ' below.
                                        If concepto.ItemsElementName(0) = Facturacion2017.ItemsChoiceType.FechaDesde Then
                                            fechaDesde = concepto.Items(0)
                                        ElseIf concepto.ItemsElementName(0) = Facturacion2017.ItemsChoiceType.FechaHasta Then
                                            fechaHasta = concepto.Items(0)
                                        End If
                                        If concepto.ItemsElementName(1) = Facturacion2017.ItemsChoiceType.FechaDesde Then
                                            fechaDesde = concepto.Items(1)
                                        ElseIf concepto.ItemsElementName(1) = Facturacion2017.ItemsChoiceType.FechaHasta Then
                                            fechaHasta = concepto.Items(1)
                                        End If
                                        ' Unless the distributor keeps the F1 dates, the start
                                        ' date moves forward one day when EI is False and the end
                                        ' date moves forward one day when IE is True. The shifted
                                        ' Date is stored back as text through implicit conversion.
                                        If mantenerFechasF1 = False Then
                                            If Not EI Then
                                                fechaDesde = DateAdd(DateInterval.Day, 1, Date.Parse(fechaDesde))
                                            End If
                                            If IE Then
                                                fechaHasta = DateAdd(DateInterval.Day, 1, Date.Parse(fechaHasta))
                                            End If
                                        End If

                                        dt.Rows(0)("BOE2013TextoPeriodoRegula") = "Periodo regularización: Del " + fechaDesde + " al " + fechaHasta

                                        ' The instalment number is shown without leading zeros.
                                        ' For example, "03" becomes "Cuantía Fracción 3".
                                        dt.Rows(0)("BOE2013TextoTotal") = "Cuantía Fracción " + CStr(Integer.Parse(fraccion))

                                        If concepto.UnidadesConceptoRepercutible = 1 Then
                                            dt.Rows(0)("BOE2013TextoNumeroFacturas") = "Nº facturas a regularizar: 1"
                                        Else
                                            ' The invoice count is the reciprocal of the units.
                                            ' For example, units of 0.25 give 1 / 0.25 = 4
                                            ' invoices to regularise.
                                            dt.Rows(0)("BOE2013TextoNumeroFacturas") = "Nº facturas a regularizar: " + CStr(CInt(1 / concepto.UnidadesConceptoRepercutible))
                                        End If


                                        dt.Rows(0)("BOE2013ImporteTotal") = importeConcepto
                                        dt.Rows(0)("BOE2013Fraccion") = Integer.Parse(fraccion)
                                        ' When the concept had no comment, comentario was never
                                        ' assigned and the column receives Nothing.
                                        dt.Rows(0)("BOE2013Observaciones") = comentario

                                    End If
                                Next
                            End If
                        Catch ex As Exception
                            ' A failure in any concept stops the loop for this file. Columns
                            ' already set are kept and are still written by the Update that
                            ' follows.
                            MessageBox.Show(ex.Message, "Welnerio")
                        End Try
                        ' Update sends only rows whose values changed. A file with no concept 48
                        ' or 49 therefore issues no UPDATE at all.
                        da2.Update(dt)
                        dt.Dispose()
                    Catch ex As Exception

                    End Try
                Next
                ' This message appears after the loop whether or not any row was skipped by the
                ' silent per-row catch.
                MessageBox.Show("Proceso Completado Correctamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class

' Copies invoices from ReciboGrafico into IEFacturas for a date range, and computes on the way the
' figures that IEFacturas stores. The date text boxes and pickers keep each other in step and
' validate what is typed. Guardar_Click checks that both dates are present and then calls
' cargarFacturas, which does all the database work. cargarFacturas reads the candidate invoices
' with one of two queries chosen by CoD. It filters each row by its payment-deferral state, using
' the check boxes that frmTraspasoFacturasIE_Load shows for that CoD, and then updates or inserts
' one IEFacturas row for each accepted invoice. Every query reuses the form-level sql, cmd and da
' fields, so each command is rebuilt just before it runs.
Imports System.Data.SqlClient

''' <summary>
''' Relies on the shared names db, CoD and CodigoEmpresa, which it reads but never sets.
''' </summary>
Public Class frmTraspasoFacturasIE
    ''' <summary>
    ''' Shared scratch fields: each query overwrites sql, cmd and da, so none of them carries state
    ''' from one step to the next.
    ''' </summary>
    Dim sql As String
    Dim cmd As SqlCommand
    Dim da As SqlDataAdapter
    ''' <summary>
    ''' dtDatos holds the invoices read by cargarFacturas and drives both its loop and the range of
    ''' the progress bar.
    ''' </summary>
    Dim dtDatos, dtIns As DataTable

    ''' <summary>
    ''' Copies the picked date into the text box when the calendar closes, so both controls agree;
    ''' txtDesde_Leave does the reverse sync.
    ''' </summary>
    Private Sub dtpDesde_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpDesde.CloseUp
        txtDesde.Text = dtpDesde.Value.Date
    End Sub
    ''' <summary>
    ''' Same as dtpDesde_CloseUp, for the end of the range.
    ''' </summary>
    Private Sub dtpHasta_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpHasta.CloseUp
        txtHasta.Text = dtpHasta.Value.Date
    End Sub
    ''' <summary>
    ''' Enter (character 13) moves on to txtHasta with its text selected, so typing replaces it. '/'
    ''' passes through as a date separator. Any other key is dropped when compruebaNumero returns 0
    ''' for it.
    ''' </summary>
    Private Sub txtDesde_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDesde.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                txtHasta.Focus()
                txtHasta.SelectionStart = 0 'Seleccionamos el texto para marcarlo que va a ser reemplazado
                txtHasta.SelectionLength = txtHasta.Text.Length
                ' Marking the Enter key as handled keeps it from reaching the text box.
                e.Handled = True
            Else
                If e.KeyChar = "/" Then
                    'No hacemos nada y dejamos que entre la barra
                Else
                    ' Comprobamos que se haya tecleado una tecla correcta
                    If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Runs when focus leaves the field. Blank text is left alone for Guardar_Click to reject. Text
    ''' that IsDate rejects is cleared and focus is sent back. Valid text is rewritten as dd/MM/yyyy
    ''' and pushed to the picker.
    ''' </summary>
    Private Sub txtDesde_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDesde.Leave
        Try
            If txtDesde.Text.Trim = "" Then Exit Sub
            ' Comprobar que la fecha pasada es correcta
            If IsDate(txtDesde.Text) = False Then
                MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                txtDesde.Text = ""
                txtDesde.Focus()
            Else
                ' DateTime.Parse and IsDate both use the current culture, so they agree on which
                ' text is valid.
                Dim fecha As Date = DateTime.Parse(txtDesde.Text)
                txtDesde.Text = Format(fecha, "dd/MM/yyyy")
                dtpDesde.Value = fecha

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Enter here leaves the date fields, focuses the toolbar and selects the Guardar button; other
    ''' keys are filtered as in txtDesde_KeyPress.
    ''' </summary>
    Private Sub txtHasta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtHasta.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                ToolBar.Focus()
                Guardar.Select()
                txtHasta.SelectionStart = 0 'Seleccionamos el texto para marcarlo que va a ser reemplazado
                txtHasta.SelectionLength = txtHasta.Text.Length
                e.Handled = True
            Else
                If e.KeyChar = "/" Then
                    'No hacemos nada y dejamos que entre la barra
                Else
                    ' Comprobamos que se haya tecleado una tecla correcta
                    If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors txtDesde_Leave for the end date.
    ''' </summary>
    Private Sub txtHasta_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHasta.Leave
        Try
            If txtHasta.Text.Trim = "" Then Exit Sub
            ' Comprobar que la fecha pasada es correcta
            If IsDate(txtHasta.Text) = False Then
                MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                txtHasta.Text = ""
                txtHasta.Focus()
            Else
                Dim fecha As Date = DateTime.Parse(txtHasta.Text)
                txtHasta.Text = Format(fecha, "dd/MM/yyyy")
                dtpHasta.Value = fecha
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only emptiness is checked here; the Leave handlers check the text itself.
    ''' </summary>
    Private Sub Guardar_Click(sender As Object, e As EventArgs) Handles Guardar.Click
        Try
            If txtDesde.Text = "" Or txtHasta.Text = "" Then
                MessageBox.Show("Debes introducir las fechas", "Welnerio")
                Exit Sub
            End If
            cargarFacturas()
            ' cargarFacturas catches and shows its own exceptions, so this message also appears
            ' after a run that stopped part way.
            MessageBox.Show("Proceso Finalizado", "Welnerio")
            ' cargarFacturas made pbr visible when it started the loop.
            pbr.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' For each invoice in the range, decides whether it may be transferred and, if so, writes it
    ''' to IEFacturas. Every command runs on the shared connection db. That connection must already
    ''' be open, because ExecuteScalar and ExecuteNonQuery do not open a connection themselves. An
    ''' exception stops the loop at the current row and is shown in a message box. Rows written
    ''' before that stay written, since no transaction is used.
    ''' </summary>
    Private Sub cargarFacturas()
        Try
            Dim FechaIni As Date
            Dim FechaFin As Date
            Dim DSFecha As Date
            Dim FechaBaja As Date
            Dim traspasar As Boolean
            FechaIni = CDate(txtDesde.Text)
            FechaFin = CDate(txtHasta.Text)
            ' Today's date with no time part, produced by formatting Now and parsing it back; it
            ' is compared with the deferral end dates.
            DSFecha = CDate(Format(Now, "dd/MM/yyyy"))

            ' FechaBaja is the alarm date that the deferral checks compare with each reading
            ' period; it is fixed in code.
            FechaBaja = CDate("14/03/2018")

            ' CoD selects both this query and, inside the loop, which set of check boxes governs
            ' the deferral filter.
            If CoD = "D" Then
                ' Consumo sums periods P1 to P6, taking missing values as 0. AltaTension comes
                ' from a history row with cambiotd=1 and fechatraspaso after the reading date, and
                ' otherwise from the current Abonados row. Only invoices with a non-zero tax
                ' amount are returned. Like the other query, it also returns anulaafra and
                ' CuotaMinimo, both read below.
                sql = "Select RG.anulaafra,RG.Empresa AS Empresa ,RG.NumFactura AS Factura ,RG.Fecha AS FechaFactura ,RG.CodAbonado AS Cliente ,RG.NombreAbonado AS NombreCliente ,RG.NIF AS DNI ,RG.CUPS AS CUPS ,RG.Fecha ,RG.fechaLectura,RG.FechaLecturaAnt,isnull(A.AplazamientoPagoFacturas,0) as Aplazamiento,A.fechainiAplazamientoPagoFacturas,A.FechaFinAplazamientoPagoFacturas ,A.ProvinciaSum AS Provincia ,ISNULL(IEE.Exencion,0) AS Exencion ,ISNULL(IEE.Porcentaje,0) AS PorcentajeExencion ,ISNULL(IEE.Aplicar, 0) AS PorcentajeAplicar,RG.SImpuesto AS BaseIE ,RG.Impuesto AS Porcentaje ,RG.Coeficiente AS Coeficiente ,RG.TotalImpuesto AS ImporteIE ,0 AS BaseExenta,RG.AM,RG.Importe,RG.AñoLectura,RG.BimLectura ,0 AS MinimoAplicado,IEE.Cliente as ClienteIE,IECodificaciones.Porcentaje as PorcentajeCodi, isnull(FP.TotConsumoP1,0)+isnull(FP.TotConsumoP2,0)+isnull(FP.TotConsumoP3,0)+isnull(FP.TotConsumoP4,0)+isnull(FP.TotConsumoP5,0)+isnull(FP.TotConsumoP6,0) as Consumo,isnull(abs(RG.pckw_ab),0) as Potencia,A.CIE, (case isnull([abonados historico].empresa,0) when 0 then isnull(A.AltaTension,'') else isnull([abonados historico].AltaTension,'') end) as AltaTension,RG.Autoconsumo,RG.Tarifa,IEACTIVIDADES.ANEXO,round((case isnull(a.minimoie,0) when 0 then 0.0 else a.minimoie end)*(isnull(fp.totconsumop1,0)+isnull(fp.totconsumop2,0)+isnull(fp.totconsumop3,0)+isnull(fp.totconsumop4,0)+isnull(fp.totconsumop5,0)+isnull(fp.totconsumop6,0))/1000,2) as CuotaMinimo FROM ReciboGrafico RG INNER JOIN Abonados A ON RG.CodAbonado=A.CodAbonado left join [abonados historico] on RG.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and RG.codabonado=[abonados historico].codabonado and [abonados historico].fechatraspaso>RG.Fechalectura left join facturapeaje FP on RG.Empresa=FP.Empresa and RG.AñoLectura=FP.Año and RG.BimLectura=FP.Mes and RG.CodAbonado=FP.CodAbonado and RG.NumFactura=FP.NumFactura LEFT JOIN IEExenciones IEE ON RG.CodAbonado=IEE.Cliente LEFT JOIN IEActividades on IEE.empresa=IEActividades.empresa and IEE.EXENCION=IEACTIVIDADES.CODIGO left join IECodificaciones on RG.empresa=IeCodificaciones.empresa WHERE RG.Empresa=@Empresa AND RG.Fecha>=@FechaInicial AND RG.Fecha <=@FechaFinal and RG.TotalImpuesto<>0 "
            Else
                ' The same columns without the non-zero tax filter. CuotaMinimo is minimoie ×
                ' total kWh / 1000, rounded to 2 places, and is 0 when minimoie is missing. For
                ' example, minimoie 0.5 and 2000 kWh give 1.00.
                sql = "Select RG.anulaafra,RG.Empresa AS Empresa ,RG.NumFactura AS Factura ,RG.Fecha AS FechaFactura ,RG.CodAbonado AS Cliente ,RG.NombreAbonado AS NombreCliente ,RG.NIF AS DNI ,RG.CUPS AS CUPS,RG.Fecha ,RG.fechaLectura,RG.FechaLecturaAnt,isnull(A.AplazamientoPagoFacturas,0) as Aplazamiento,A.fechainiAplazamientoPagoFacturas,A.FechaFinAplazamientoPagoFacturas ,A.ProvinciaSum AS Provincia ,ISNULL(IEE.Exencion,0) AS Exencion ,ISNULL(IEE.Porcentaje,0) AS PorcentajeExencion ,ISNULL(IEE.Aplicar, 0) AS PorcentajeAplicar,RG.SImpuesto AS BaseIE ,RG.Impuesto AS Porcentaje ,RG.Coeficiente AS Coeficiente ,RG.TotalImpuesto AS ImporteIE ,0 AS BaseExenta,RG.AM,RG.Importe,RG.AñoLectura,RG.BimLectura ,0 AS MinimoAplicado,IEE.Cliente as ClienteIE,IECodificaciones.Porcentaje as PorcentajeCodi, isnull(FP.TotConsumoP1,0)+isnull(FP.TotConsumoP2,0)+isnull(FP.TotConsumoP3,0)+isnull(FP.TotConsumoP4,0)+isnull(FP.TotConsumoP5,0)+isnull(FP.TotConsumoP6,0) as Consumo,isnull(abs(RG.pckw_ab),0) as Potencia,A.CIE, (case isnull([abonados historico].empresa,0) when 0 then isnull(A.AltaTension,'') else isnull([abonados historico].AltaTension,'') end) as AltaTension,RG.Autoconsumo,RG.Tarifa,IEACTIVIDADES.ANEXO,round((case isnull(a.minimoie,0) when 0 then 0.0 else a.minimoie end)*(isnull(fp.totconsumop1,0)+isnull(fp.totconsumop2,0)+isnull(fp.totconsumop3,0)+isnull(fp.totconsumop4,0)+isnull(fp.totconsumop5,0)+isnull(fp.totconsumop6,0))/1000,2) as CuotaMinimo FROM ReciboGrafico RG INNER JOIN Abonados A ON RG.CodAbonado=A.CodAbonado left join [abonados historico] on RG.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and RG.codabonado=[abonados historico].codabonado and [abonados historico].fechatraspaso>RG.Fechalectura left join facturapeaje FP on RG.Empresa=FP.Empresa and RG.AñoLectura=FP.Año and RG.BimLectura=FP.Mes and RG.CodAbonado=FP.CodAbonado and RG.NumFactura=FP.NumFactura LEFT JOIN IEExenciones IEE ON RG.CodAbonado=IEE.Cliente LEFT JOIN IEActividades on IEE.empresa=IEActividades.empresa and IEE.EXENCION=IEACTIVIDADES.CODIGO left join IECodificaciones on RG.empresa=IeCodificaciones.empresa WHERE RG.Empresa=@Empresa AND RG.Fecha>=@FechaInicial AND RG.Fecha <=@FechaFinal  "
            End If
            ' Both queries take the same three parameters and return the same columns, so the loop
            ' reads rows the same way whatever CoD is.
            cmd = New SqlCommand(sql, db)
            ' The range is inclusive at both ends of RG.Fecha.
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@FechaInicial", SqlDbType.DateTime).Value = DateTime.Parse(txtDesde.Text)
            cmd.Parameters.Add("@FechaFinal", SqlDbType.DateTime).Value = DateTime.Parse(txtHasta.Text)
            ' A timeout of 0 lets the read run with no time limit.
            cmd.CommandTimeout = 0
            dtDatos = New DataTable
            da = New SqlDataAdapter(cmd)
            ' Fill opens and closes the connection itself if it finds it closed, unlike the
            ' ExecuteScalar calls further down.
            da.Fill(dtDatos)
            ' The bar counts every row read, transferred or not, because it is advanced once per
            ' row at the end of the loop.
            pbr.Minimum = 0
            pbr.Maximum = dtDatos.Rows.Count
            pbr.Value = 0
            pbr.Visible = True

            ' Map from province to community, loaded once and searched in memory for each
            ' transferred row.
            sql = "SELECT * FROM IEComunidadesProvincias"
            cmd = New SqlCommand(sql, db)
            da = New SqlDataAdapter(cmd)
            Dim dtProvincias As New DataTable
            da.Fill(dtProvincias)

            ' Each row first gets traspasar decided by the deferral rules; only when it ends True
            ' is the IEFacturas row written.
            For Each r As DataRow In dtDatos.Rows
                If CoD = "D" Then
                    ' With ChkSoloAlarma checked, only deferred invoices can pass. traspasar
                    ' starts False and becomes True only if the deferral has an end date, the
                    ' alarm condition holds and that end date is today or earlier. Rows with no
                    ' deferral or no end date are skipped.
                    If ChkSoloAlarma.Checked = True Then
                        traspasar = False
                        If r.Item("Aplazamiento") = 1 Then 'la factura tiene aplazamiento
                            ' An empty deferral end date leaves traspasar False.
                            If r.Item("FechaFinAplazamientoPagoFacturas") Is System.DBNull.Value Then

                            Else
                                'Si la fecha de alarma esta entre la fecha de lectura anterior y la actual
                                If (FechaBaja >= r.Item("FechaLecturaAnt") And FechaBaja <= r.Item("FechaLectura")) Or (FechaBaja <= r.Item("FechaLecturaAnt") And r.Item("FechaFinAplazamientoPagoFacturas") >= r.Item("FEchaLecturaAnt")) Then
                                    ' The alarm condition above is true in two cases: FechaBaja
                                    ' falls inside the reading period, or it falls on or before
                                    ' the period start while the deferral ends on or after that
                                    ' start.
                                    If r.Item("FechaFinAplazamientoPagoFacturas") <= DSFecha Then
                                        traspasar = True
                                    End If
                                End If
                            End If
                        End If

                    ElseIf ChkTrasAlarma.Checked = False Then
                        ' Neither D-mode box is checked. Invoices without a deferral pass.
                        ' Deferred invoices fail when they have no end date and pass when the
                        ' alarm condition is false. When the condition is true, they pass only
                        ' once the deferral end is on or before today.
                        traspasar = True
                        If r.Item("Aplazamiento") = 1 Then 'la factura tiene aplazamiento
                            traspasar = False
                            ' A deferral with no end date blocks the transfer here, because
                            ' traspasar was just reset to False.
                            If r.Item("FechaFinAplazamientoPagoFacturas") Is System.DBNull.Value Then

                            Else
                                'Si la fecha de alarma esta entre la fecha de lectura anterior y la actual
                                If (FechaBaja >= r.Item("FechaLecturaAnt") And FechaBaja <= r.Item("FechaLectura")) Or (FechaBaja <= r.Item("FechaLecturaAnt") And r.Item("FechaFinAplazamientoPagoFacturas") >= r.Item("FEchaLecturaAnt")) Then
                                    If r.Item("FechaFinAplazamientoPagoFacturas") <= DSFecha Then
                                        traspasar = True
                                    End If
                                Else
                                    traspasar = True
                                End If
                            End If
                        Else
                            traspasar = True
                        End If
                    Else
                        ' ChkTrasAlarma is checked, and since the two boxes exclude each other
                        ' ChkSoloAlarma is not, so every row read is transferred.
                        traspasar = True
                    End If
                Else
                    ' Non-D mode with ChkAplazamientos checked passes only deferred invoices that
                    ' have an end date and meet the alarm condition. Even then, the deferral must
                    ' have ended six or more months ago, or its alert must have no receipts
                    ' matching the second count below.
                    If ChkAplazamientos.Checked = True Then
                        traspasar = False
                        If r.Item("Aplazamiento") = 1 Then 'la factura tiene aplazamiento
                            If r.Item("FechaFinAplazamientoPagoFacturas") Is System.DBNull.Value Then

                            Else
                                'Si la fecha de alarma esta entre la fecha de lectura anterior y la actual
                                If (FechaBaja >= r.Item("FechaLecturaAnt") And FechaBaja <= r.Item("FechaLectura")) Or (FechaBaja <= r.Item("FechaLecturaAnt") And r.Item("FechaFinAplazamientoPagoFacturas") >= r.Item("FEchaLecturaAnt")) Then
                                    'Calculamos si hay MENOS de 6 meses de la fecha de alarma a hoy
                                    If DateDiff(DateInterval.Month, r.Item("FechaFinAplazamientoPagoFacturas"), DSFecha) >= 6 Then
                                        ' DateDiff by month counts the calendar month boundaries
                                        ' crossed, not whole elapsed months. An end date on the
                                        ' last day of a month and a today on the first day of the
                                        ' sixth month after it already give 6.
                                        traspasar = True
                                    Else
                                        ' Under six months, the invoice needs an alert row in
                                        ' FraccionamientoControlAlerta; with none, traspasar stays
                                        ' False.
                                        sql = "SELECT count(*) FROM FraccionamientoControlAlerta WHERE Empresa=@Empresa And Factura=@Factura"
                                        cmd = New SqlCommand(sql, db)
                                        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                                        cmd.Parameters.Add("@Factura", SqlDbType.Int).Value = r.Item("Factura")
                                        If cmd.ExecuteScalar > 0 Then
                                            ' Counts the alert's receipts whose situacion_efecto
                                            ' is 'PE' or empty, or whose Impagados row has a state
                                            ' other than 'P' or 'CA'. Only a count of 0 lets the
                                            ' invoice pass.
                                            sql = "SELECT count(*) FROM FraccionamientoControlAlerta left join FraccionamientoControlAlertarecibos on             FraccionamientoControlAlerta.empresa=FraccionamientoControlAlertarecibos.empresa And FraccionamientoControlAlerta.codigo=FraccionamientoControlAlertarecibos.codigo
                                        left join recibo on FraccionamientoControlAlertarecibos.empresa=recibo.codigo_empresa and FraccionamientoControlAlertarecibos.recibo=recibo.numero_recibo left join Impagados on Recibo.codigo_empresa=Impagados.codigo_empresa and Recibo.Numero_Recibo=Impagados.Numero_recibo and Recibo.Codigo_cliente=Impagados.Codigo_cliente where FraccionamientoControlAlerta.empresa=@empresa and FraccionamientoControlAlerta.factura=@factura and ( (recibo.situacion_efecto='PE' or isnull(recibo.situacion_efecto,'')='' ) or (Impagados.Estado_Impagado<>'P' and Impagados.Estado_Impagado<>'CA') )"
                                            cmd = New SqlCommand(sql, db)
                                            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                                            cmd.Parameters.Add("@Factura", SqlDbType.Int).Value = r.Item("Factura")
                                            If cmd.ExecuteScalar = 0 Then
                                                traspasar = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' Box unchecked. Invoices without a deferral pass. Deferred invoices with
                        ' no end date do not. Those outside the alarm condition do. Those inside
                        ' it go through the same six-month and alert checks as the branch above.
                        traspasar = True
                        If r.Item("Aplazamiento") = 1 Then 'la factura tiene aplazamiento
                            traspasar = False
                            If r.Item("FechaFinAplazamientoPagoFacturas") Is System.DBNull.Value Then

                            Else
                                'Si la fecha de alarma esta entre la fecha de lectura anterior y la actual
                                If (FechaBaja >= r.Item("FechaLecturaAnt") And FechaBaja <= r.Item("FechaLectura")) Or (FechaBaja <= r.Item("FechaLecturaAnt") And r.Item("FechaFinAplazamientoPagoFacturas") >= r.Item("FEchaLecturaAnt")) Then
                                    'Calculamos si hay MENOS de 6 meses de la fecha de alarma a hoy
                                    If DateDiff(DateInterval.Month, r.Item("FechaFinAplazamientoPagoFacturas"), DSFecha) >= 6 Then
                                        traspasar = True
                                    Else
                                        sql = "SELECT count(*) FROM FraccionamientoControlAlerta WHERE Empresa=@Empresa And Factura=@Factura"
                                        cmd = New SqlCommand(sql, db)
                                        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                                        cmd.Parameters.Add("@Factura", SqlDbType.Int).Value = r.Item("Factura")
                                        If cmd.ExecuteScalar > 0 Then
                                            sql = "SELECT count(*) FROM FraccionamientoControlAlerta left join FraccionamientoControlAlertarecibos on             FraccionamientoControlAlerta.empresa=FraccionamientoControlAlertarecibos.empresa and FraccionamientoControlAlerta.codigo=FraccionamientoControlAlertarecibos.codigo
                                        left join recibo on FraccionamientoControlAlertarecibos.empresa=recibo.codigo_empresa and FraccionamientoControlAlertarecibos.recibo=recibo.numero_recibo left join Impagados on Recibo.codigo_empresa=Impagados.codigo_empresa and Recibo.Numero_Recibo=Impagados.Numero_recibo and Recibo.Codigo_cliente=Impagados.Codigo_cliente where FraccionamientoControlAlerta.empresa=@empresa and FraccionamientoControlAlerta.factura=@factura and ( (recibo.situacion_efecto='PE' or isnull(recibo.situacion_efecto,'')='' ) or (Impagados.Estado_Impagado<>'P' and Impagados.Estado_Impagado<>'CA') )"
                                            cmd = New SqlCommand(sql, db)
                                            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                                            cmd.Parameters.Add("@Factura", SqlDbType.Int).Value = r.Item("Factura")
                                            If cmd.ExecuteScalar = 0 Then
                                                traspasar = True
                                            End If
                                        End If
                                    End If
                                Else
                                    ' The alarm condition is false, so the deferral does not block
                                    ' the transfer.
                                    traspasar = True
                                End If

                            End If
                        End If

                    End If
                End If
                ' porcrect keeps the tax rate chosen for this row, so later tests can compare it
                ' with the invoice's own Porcentaje. It and Comunidad are both assigned on every
                ' path before they are read.
                Dim porcrect As Double
                Dim Comunidad As Integer
                If traspasar Then
                    ' The upsert key is Empresa, Factura and Cliente. A count of exactly 1 leads
                    ' to UPDATE and any other count to INSERT.
                    sql = "SELECT COUNT(*) FROM IEFacturas WHERE Empresa=@Empresa And Factura=@Factura  And Cliente=@Cliente"
                    cmd = New SqlCommand(sql, db)
                    cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                    cmd.Parameters.Add("@Factura", SqlDbType.Int).Value = r.Item("Factura")
                    cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = Integer.Parse(r.Item("Cliente"))
                    If cmd.ExecuteScalar = 1 Then
                        sql = "UPDATE IEFacturas SET FechaFactura=@FechaFactura,NombreCliente=@NombreCliente, " & _
                         " DNI=@DNI, " & _
                         " CUPS=@CUPS, " & _
                         "Provincia=@Provincia, " & _
                         "Exencion=@Exencion, " & _
                         "PorcentajeExencion=@PorcentajeExencion, " & _
                                 "BaseIE=@BaseIE, " & _
                                 "Porcentaje=@Porcentaje, " & _
                                 "Coeficiente=@Coeficiente, " & _
                                 "ImporteIE=@ImporteIE, " & _
                                 "BaseExenta=@BaseExenta, " & _
                                 "MinimoAplicado=@MinimoAplicado, " & _
                                 " Comunidad=@Comunidad, " & _
                                 " PorcentajeAplicar=@PorcentajeAplicar, " & _
                                 " Concepto=@Concepto,Tarifa=@Tarifa,kWh=@kWh,BaseLiquidable=@BaseLiquidable,CIE=@CIE, PorcentajeFactura=@PorcentajeFactura,Rectificativa=@rectificativa,ANEXO=@ANEXO " & _
                                 " WHERE Empresa=@Empresa AND Factura=@Factura" & _
                                 " AND Cliente=@Cliente  " & _
                                 " "
                    Else
                        ' Both statements use the same parameter names, so the parameter block
                        ' below serves either one.
                        sql = "INSERT INTO IEFacturas (Empresa, Factura, FechaFactura, Cliente, NombreCliente, DNI, CUPS, Provincia, Exencion, PorcentajeExencion, BaseIE, Porcentaje, Coeficiente, ImporteIE, BaseExenta, MinimoAplicado, Comunidad, PorcentajeAplicar,Concepto,Tarifa,kWh,BaseLiquidable,Cie, PorcentajeFactura,Anexo,Rectificativa)" & _
                                 "VALUES(@Empresa, @Factura, @FechaFactura, @Cliente, @NombreCliente, @DNI, @CUPS, @Provincia, @Exencion, @PorcentajeExencion, @BaseIE, @Porcentaje, @Coeficiente, @ImporteIE, @BaseExenta, @MinimoAplicado,@Comunidad, @PorcentajeAplicar,@Concepto,@Tarifa,@kWh,@BaseLiquidable,@CIE, @PorcentajeFactura,@ANEXO,@Rectificativa)"
                    End If
                    ' The command is built here, after the filtering queries above have finished
                    ' with cmd. Each of @Porcentaje, @BaseIE, @BaseLiquidable, @Concepto, @Tarifa
                    ' and @Rectificativa is added on exactly one path of the branches that follow.
                    ' A change that leaves any of them out on some path sends the statement
                    ' without a value for it.
                    cmd = New SqlCommand(sql, db)
                    cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                    cmd.Parameters.Add("@Factura", SqlDbType.Int).Value = r.Item("Factura")
                    cmd.Parameters.Add("@FechaFactura", SqlDbType.DateTime).Value = DateTime.Parse(r.Item("FechaFactura"))
                    cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = Integer.Parse(r.Item("Cliente"))
                    cmd.Parameters.Add("@NombreCliente", SqlDbType.NVarChar).Value = r.Item("NombreCliente").ToString
                    cmd.Parameters.Add("@DNI", SqlDbType.NVarChar).Value = r.Item("Dni").ToString
                    cmd.Parameters.Add("@Cups", SqlDbType.NVarChar).Value = r.Item("Cups").ToString
                    cmd.Parameters.Add("@Provincia", SqlDbType.NVarChar).Value = r.Item("Provincia").ToString
                    cmd.Parameters.Add("@Exencion", SqlDbType.Float).Value = Double.Parse(r.Item("Exencion"))
                    cmd.Parameters.Add("@PorcentajeExencion", SqlDbType.Float).Value = Double.Parse(r.Item("PorcentajeExencion"))
                    cmd.Parameters.Add("@Coeficiente", SqlDbType.Float).Value = Double.Parse(r.Item("Coeficiente"))
                    cmd.Parameters.Add("@ImporteIE", SqlDbType.Float).Value = Double.Parse(r.Item("ImporteIE"))
                    cmd.Parameters.Add("@BaseExenta", SqlDbType.Float).Value = Double.Parse(r.Item("BaseExenta"))
                    cmd.Parameters.Add("@MinimoAplicado", SqlDbType.Float).Value = Double.Parse(r.Item("MinimoAplicado"))
                    cmd.Parameters.Add("@PorcentajeAplicar", SqlDbType.Float).Value = Double.Parse(r.Item("PorcentajeAplicar"))
                    ' @PorcentajeFactura stores the invoice's own rate (RG.Impuesto), while
                    ' @Porcentaje below gets the rate chosen for the row.
                    cmd.Parameters.Add("@PorcentajeFactura", SqlDbType.Float).Value = Double.Parse(r.Item("Porcentaje"))
                    cmd.Parameters.Add("@Anexo", SqlDbType.NVarChar).Value = r.Item("Anexo").ToString
                    ' ClienteIE is non-null only when the client has an IEExenciones row, which
                    ' selects the exemption calculation. The Else branch handles clients without
                    ' one.
                    If r.Item("ClienteIE") IsNot System.DBNull.Value Then

                        ' Concepto is 'E' for a 100% exemption and 'R' for any other exemption
                        ' percentage, including 0.
                        If r.Item("PorcentajeExencion") = 100 Then
                            cmd.Parameters.Add("@Concepto", SqlDbType.NVarChar).Value = "E"
                        Else
                            cmd.Parameters.Add("@Concepto", SqlDbType.NVarChar).Value = "R"
                        End If
                        'si es rectificativa negativa buscaremos su factura de origen para tener su porcentaje.
                        If r.Item("Importe") < 0 And Not r.Item("Anulaafra") Is System.DBNull.Value Then
                            ' The lookup matches on Empresa and Factura only, not on Cliente, and
                            ' the first row returned supplies the rate.
                            Dim sql1 As String = "SELECT Porcentaje FROM IeFacturas where empresa=@empresa and Factura=@factura "
                            Dim cmd1 As New SqlCommand(sql1, db)
                            cmd1.Parameters.Add("@Empresa", SqlDbType.Int).Value = r.Item("Empresa")
                            cmd1.Parameters.Add("@Factura", SqlDbType.Int).Value = r.Item("Anulaafra")
                            cmd1.CommandTimeout = 0
                            Dim dtfac As New DataTable
                            Dim da1 As New SqlDataAdapter(cmd1)
                            da1.Fill(dtfac)
                            If dtfac.Rows.Count > 0 Then
                                cmd.Parameters.Add("@Porcentaje", SqlDbType.Float).Value = Double.Parse(dtfac.Rows(0)("Porcentaje"))
                                porcrect = Double.Parse(dtfac.Rows(0)("Porcentaje"))
                            Else 'Si es una F0 y no tiene su origen se pondra el mismo porcentaje que las F1 del cliente
                                cmd.Parameters.Add("@Porcentaje", SqlDbType.Float).Value = Double.Parse(r.Item("PorcentajeCodi"))
                                porcrect = Double.Parse(r.Item("PorcentajeCodi"))
                            End If
                        Else
                            cmd.Parameters.Add("@Porcentaje", SqlDbType.Float).Value = Double.Parse(r.Item("PorcentajeCodi"))
                            porcrect = Double.Parse(r.Item("PorcentajeCodi"))
                        End If

                        ' With an exemption, BaseLiquidable is 0 when the tax equals the minimum
                        ' quota or PorcentajeCodi is 100. Otherwise the candidate is BaseIE less
                        ' its exempt share. If that candidate taxed at PorcentajeCodi reproduces
                        ' ImporteIE, it is used; if not, the base is back-calculated from
                        ' ImporteIE. Example: BaseIE 1000, exemption 85 and PorcentajeCodi 4 give
                        ' candidate 150 and tax 6. ImporteIE 6 keeps 150, while ImporteIE 8 gives
                        ' 8 × 100 / 4 = 200.
                        If r.Item("PorcentajeExencion") <> 0 Then
                            If Double.Parse(r.Item("CuotaMinimo")) = Double.Parse(r.Item("ImporteIE")) Then
                                cmd.Parameters.Add("@BaseLiquidable", SqlDbType.Float).Value = 0
                            Else
                                If 100 - r.Item("PorcentajeCodi") <> 0 Then
                                    If RoundSys((RoundSys(r.Item("BaseIE"), 2) - RoundSys((r.Item("BaseIE") * r.Item("PorcentajeExencion") / 100), 2)) * r.Item("PorcentajeCodi") / 100, 2) = RoundSys(r.Item("importeie"), 2) Then
                                        cmd.Parameters.Add("@BaseLiquidable", SqlDbType.Float).Value = RoundSys(RoundSys(r.Item("BaseIE"), 2) - (RoundSys((r.Item("BaseIE") * r.Item("PorcentajeExencion") / 100), 2)), 2)
                                    Else
                                        cmd.Parameters.Add("@BaseLiquidable", SqlDbType.Float).Value = RoundSys(r.Item("ImporteIE") * 100 / r.Item("PorcentajeCodi"), 2)
                                    End If
                                Else
                                    cmd.Parameters.Add("@BaseLiquidable", SqlDbType.Float).Value = 0
                                End If
                            End If
                        Else
                            'los que aplican 0,5%(codigo 14 porcodi) y no tienen(se diferencian por su porcentaje y porcentajeCodi)
                            If Double.Parse(r.Item("PorcentajeCodi")) = 0.5 And Not Double.Parse(r.Item("Porcentaje")) = 0.5 And Not porcrect = Double.Parse(r.Item("Porcentaje")) Then


                                cmd.Parameters.Add("@BaseLiquidable", SqlDbType.Float).Value = 0
                            Else
                                ' In this branch PorcentajeExencion is 0, so with
                                ' PorcentajeAplicar 100 the exempt share computed below is 0 and
                                ' BaseLiquidable equals BaseIE (BaseIE 250 gives 250).
                                If r.Item("PorcentajeAplicar") = 100 Then
                                    If Not r.Item("PorcentajeExencion") Is System.DBNull.Value Then
                                        Dim baseexenta As Double = RoundSys(Double.Parse((r.Item("BaseIE") * r.Item("PorcentajeExencion")) / 100), 2)
                                        cmd.Parameters.Add("@BaseLiquidable", SqlDbType.Float).Value = RoundSys(Double.Parse(r.Item("BaseIE")) - baseexenta, 2)
                                    Else
                                        cmd.Parameters.Add("@BaseLiquidable", SqlDbType.Float).Value = 0

                                    End If
                                Else
                                    ' porAplicado is the part of BaseIE given by
                                    ' PorcentajeAplicar; for example, BaseIE 200 at 50 gives 100.
                                    Dim porAplicado As Double = RoundSys(Double.Parse((r.Item("BaseIE") * r.Item("PorcentajeAplicar")) / 100), 2)
                                    If r.Item("PorcentajeExencion") <> 0 Then
                                        Dim baseExenta As Double = RoundSys(((porAplicado * r.Item("PorcentajeExencion")) / 100), 2)
                                        cmd.Parameters.Add("@BaseLiquidable", SqlDbType.Float).Value = RoundSys(Double.Parse(r.Item("BaseIE")) - baseExenta, 2)
                                    Else
                                        cmd.Parameters.Add("@BaseLiquidable", SqlDbType.Float).Value = 0

                                    End If

                                End If
                            End If
                        End If
                        ' @BaseIE follows a related rule. For a coded rate of 0.5 with a different
                        ' invoice rate, it is 0 when there is no exemption or the tax equals the
                        ' minimum quota, and BaseIE otherwise. Every other row sends BaseIE
                        ' unchanged.
                        If Double.Parse(r.Item("PorcentajeCodi")) = 0.5 And Not Double.Parse(r.Item("Porcentaje")) = 0.5 Then
                            If r.Item("PorcentajeExencion") = 0 Or Double.Parse(r.Item("CuotaMinimo")) = Double.Parse(r.Item("ImporteIE")) Then
                                cmd.Parameters.Add("@BaseIE", SqlDbType.Float).Value = 0
                            Else
                                cmd.Parameters.Add("@BaseIE", SqlDbType.Float).Value = Double.Parse(r.Item("BaseIE"))
                            End If
                        Else
                            cmd.Parameters.Add("@BaseIE", SqlDbType.Float).Value = Double.Parse(r.Item("BaseIE"))
                        End If
                    Else
                        ' Clients without an exemption choose @Porcentaje exactly as the exemption
                        ' branch above does.
                        If r.Item("Importe") < 0 And Not r.Item("Anulaafra") Is System.DBNull.Value Then
                            Dim sql1 As String = "SELECT Porcentaje FROM IeFacturas where empresa=@empresa and Factura=@factura "
                            Dim cmd1 As New SqlCommand(sql1, db)
                            cmd1.Parameters.Add("@Empresa", SqlDbType.Int).Value = r.Item("Empresa")
                            cmd1.Parameters.Add("@Factura", SqlDbType.Int).Value = r.Item("Anulaafra")
                            cmd1.CommandTimeout = 0
                            Dim dtfac As New DataTable
                            Dim da1 As New SqlDataAdapter(cmd1)
                            da1.Fill(dtfac)
                            If dtfac.Rows.Count > 0 Then
                                cmd.Parameters.Add("@Porcentaje", SqlDbType.Float).Value = Double.Parse(dtfac.Rows(0)("Porcentaje"))
                                porcrect = Double.Parse(dtfac.Rows(0)("Porcentaje"))
                            Else
                                cmd.Parameters.Add("@Porcentaje", SqlDbType.Float).Value = Double.Parse(r.Item("PorcentajeCodi"))
                                porcrect = Double.Parse(r.Item("PorcentajeCodi"))
                            End If
                        Else
                            cmd.Parameters.Add("@Porcentaje", SqlDbType.Float).Value = Double.Parse(r.Item("PorcentajeCodi"))
                            porcrect = Double.Parse(r.Item("PorcentajeCodi"))
                        End If
                        'los que aplican 0,5%(codigo 14 porcodi) y no tienen(se diferencian por su porcentaje y porcentajeCodi)
                        If Double.Parse(r.Item("PorcentajeCodi")) = 0.5 And Not Double.Parse(r.Item("Porcentaje")) = 0.5 And Not porcrect = Double.Parse(r.Item("Porcentaje")) Then

                            cmd.Parameters.Add("@BaseIE", SqlDbType.Float).Value = 0
                            cmd.Parameters.Add("@BaseLiquidable", SqlDbType.Float).Value = 0
                        Else
                            ' Otherwise both the base and the liquidable base are the full BaseIE,
                            ' with no exempt share taken off.
                            cmd.Parameters.Add("@BaseIE", SqlDbType.Float).Value = Double.Parse(r.Item("BaseIE"))
                            cmd.Parameters.Add("@BaseLiquidable", SqlDbType.Float).Value = Double.Parse(r.Item("BaseIE"))
                        End If
                        ' Concepto is 'A' only when Autoconsumo is 'S'; a null or any other value
                        ' gives 'P'.
                        If Not r.Item("Autoconsumo") Is System.DBNull.Value Then
                            If r.Item("Autoconsumo") = "S" Then
                                cmd.Parameters.Add("@Concepto", SqlDbType.NVarChar).Value = "A"
                            Else
                                cmd.Parameters.Add("@Concepto", SqlDbType.NVarChar).Value = "P"
                            End If
                        Else
                            cmd.Parameters.Add("@Concepto", SqlDbType.NVarChar).Value = "P"
                        End If
                    End If
                    ' The Tarifa code comes from AltaTension and Potencia (the absolute value of
                    ' pckw_ab). With high tension, tariff 202030 gives '3'; otherwise up to 450
                    ' gives '4' and above 450 gives '5'. Without it, up to 10 gives '1', above 10
                    ' up to 15 gives '2', and above 15 gives '3'. For example, Potencia 12 gives
                    ' '2' and exactly 10 gives '1'.
                    If r.Item("AltaTension") = "Si" Then
                        If r.Item("Tarifa").ToString = "202030" Then
                            cmd.Parameters.Add("@Tarifa", SqlDbType.NVarChar).Value = "3"
                        Else
                            If r.Item("Potencia") <= 450 Then
                                cmd.Parameters.Add("@Tarifa", SqlDbType.NVarChar).Value = "4"
                            Else
                                cmd.Parameters.Add("@Tarifa", SqlDbType.NVarChar).Value = "5"
                            End If
                        End If
                    Else
                        If r.Item("Potencia") <= 10 Then
                            cmd.Parameters.Add("@Tarifa", SqlDbType.NVarChar).Value = "1"


                        ElseIf r.Item("Potencia") > 10 And r.Item("Potencia") <= 15 Then
                            cmd.Parameters.Add("@Tarifa", SqlDbType.NVarChar).Value = "2"

                        Else
                            cmd.Parameters.Add("@Tarifa", SqlDbType.NVarChar).Value = "3"

                        End If
                    End If
                    ' kWh is the sum of periods P1 to P6 computed in the query.
                    cmd.Parameters.Add("@kWh", SqlDbType.Float).Value = Double.Parse(r.Item("Consumo"))
                    cmd.Parameters.Add("@CIE", SqlDbType.NVarChar).Value = r.Item("Cie")
                    ' Comunidad is looked up in dtProvincias by province code, with the code text
                    ' placed in the Select filter as it is. An empty province or a code with no
                    ' match gives 1.
                    If Not r.Item("Provincia").ToString = "" Then
                        Dim prov As DataRow = dtProvincias.Select("CodigoProvincia=" & r.Item("Provincia")).FirstOrDefault
                        If Not prov Is Nothing Then
                            Comunidad = prov("CodigoComunidad")
                        Else
                            Comunidad = 1
                        End If
                    Else
                        Comunidad = 1
                    End If
                    cmd.Parameters.Add("@Comunidad", SqlDbType.Int).Value = Comunidad
                    ' Rectificativa is 'R' only for a positive invoice with AM 'M' that meets two
                    ' conditions: ReciboGrafico has a negative invoice for the same client, year,
                    ' period and AM, and CambiosContratos has no row for that client and period.
                    ' Every other case stores an empty string.
                    If r.Item("AM") = "M" And r.Item("Importe") > 0 Then
                        Dim sql1 As String = "SELECT count(*) FROM ReciboGrafico WHERE Empresa=@Empresa And AñoLectura=@año and BimLectura=@Mes and codabonado=@cliente and am=@am and importe<0"
                        Dim cmd1 As New SqlCommand(sql1, db)
                        cmd1.Parameters.Add("@Empresa", SqlDbType.Int).Value = r.Item("Empresa")
                        cmd1.Parameters.Add("@Año", SqlDbType.Int).Value = r.Item("AñoLectura")
                        cmd1.Parameters.Add("@Mes", SqlDbType.Int).Value = r.Item("BimLectura")
                        cmd1.Parameters.Add("@Cliente", SqlDbType.Int).Value = r.Item("Cliente")
                        cmd1.Parameters.Add("@Am", SqlDbType.NVarChar).Value = r.Item("AM")
                        If cmd1.ExecuteScalar > 0 Then
                            Dim sql2 As String = "SELECT count(*) FROM CambiosContratos where empresa=@empresa and Año=@Año and Periodo=@Mes and Cliente=@cliente "
                            Dim cmd2 As New SqlCommand(sql2, db)
                            cmd2.Parameters.Add("@Empresa", SqlDbType.Int).Value = r.Item("Empresa")
                            cmd2.Parameters.Add("@Año", SqlDbType.Int).Value = r.Item("AñoLectura")
                            cmd2.Parameters.Add("@Mes", SqlDbType.Int).Value = r.Item("BimLectura")
                            cmd2.Parameters.Add("@Cliente", SqlDbType.Int).Value = r.Item("Cliente")

                            If cmd2.ExecuteScalar = 0 Then
                                cmd.Parameters.Add("@Rectificativa", SqlDbType.NVarChar).Value = "R"
                            Else
                                cmd.Parameters.Add("@Rectificativa", SqlDbType.NVarChar).Value = ""
                            End If
                        Else
                            cmd.Parameters.Add("@Rectificativa", SqlDbType.NVarChar).Value = ""

                        End If
                    Else
                        cmd.Parameters.Add("@Rectificativa", SqlDbType.NVarChar).Value = ""
                    End If
                    ' Runs whichever statement, UPDATE or INSERT, was chosen above, now that all
                    ' its parameters are bound.
                    cmd.ExecuteNonQuery()
                End If
                ' Advanced for every row, including those not transferred, so the bar reaches
                ' Maximum on a full run.
                pbr.Value += 1
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Shows only the check boxes that the loop in cargarFacturas reads for the current CoD: the
    ''' two alarm options for 'D', and ChkAplazamientos otherwise.
    ''' </summary>
    Private Sub frmTraspasoFacturasIE_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If CoD = "D" Then
                ChkAplazamientos.Visible = False
                ChkTrasAlarma.Visible = True
                ChkSoloAlarma.Visible = True
            Else
                ChkAplazamientos.Visible = True
                ChkTrasAlarma.Visible = False
                ChkSoloAlarma.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' ChkSoloAlarma and ChkTrasAlarma exclude each other. Clearing the other box raises that box's
    ''' own handler, which does nothing because the box is now unchecked, so there is no loop. Both
    ''' boxes may be left unchecked.
    ''' </summary>
    Private Sub ChkSoloAlarma_CheckedChanged(sender As Object, e As EventArgs) Handles ChkSoloAlarma.CheckedChanged
        Try
            If ChkSoloAlarma.Checked = True Then
                ChkTrasAlarma.Checked = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirror of ChkSoloAlarma_CheckedChanged, clearing ChkSoloAlarma when this box is checked.
    ''' </summary>
    Private Sub ChkTrasAlarma_CheckedChanged(sender As Object, e As EventArgs) Handles ChkTrasAlarma.CheckedChanged
        Try
            If ChkTrasAlarma.Checked = True Then
                ChkSoloAlarma.Checked = False
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class

' Shows a per-client summary of flat-rate invoices, limited to plan types with a non-zero kWh
' control, and prints it as a report. The date boxes and their pickers feed a date range, and an
' optional panel takes a lower and upper consumption percentage. MostrarDatos builds a
' parameterised grouped query from those inputs and adds derived amounts and totals. It then binds
' the result to the grid. Imprimir_Click needs that result first: it reuses dtDatos, the
' grand-total text boxes and the dates saved by the last query to fill the report header fields.
Imports C1.Win.C1TrueDBGrid
Imports System.Data.SqlClient

Public Class frmTPConsulTarifaPlanaResumidaControl

  ''' <summary>
  ''' Last accepted dates, written only by the Leave handlers. An emptied box resets its date to
  ''' 01/01/0001, which acts as "no date". The query itself reads the text boxes, not these fields.
  ''' </summary>
  Dim Fecha1 As Date
  Dim Fecha2 As Date

  Dim cmd As SqlCommand
  Dim dtBuscar As DataTable
  Dim da As SqlDataAdapter

  ''' <summary>
  ''' Result of the last MostrarDatos run. Imprimir_Click prints from it and does nothing while it
  ''' is Nothing or has no rows.
  ''' </summary>
  Dim dtDatos As DataTable
  Dim FilaSeleccionada As Integer
  Dim sql As String

  ''' <summary>
  ''' While this is 0, MostrarDatos adds no client filter.
  ''' </summary>
  Dim CodCli As Integer

  Dim limpieza As Boolean = False
  ''' <summary>
  ''' Dates used by the last query, saved so the printed header matches the data on screen even if
  ''' the boxes were edited afterwards.
  ''' </summary>
  Dim DesdeConsulta As String = ""
  Dim HastaConsulta As String = ""

  Private Sub TxtDesde_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtDesde.KeyPress
    Try
      ' Enter moves to the end date with its text selected, so typing replaces it.
      If Asc(e.KeyChar) = 13 Then
        TxtHasta.Focus()
        TxtHasta.SelectionStart = 0
        TxtHasta.SelectionLength = TxtHasta.Text.Length
        e.Handled = True
        Exit Sub
      End If

      ' The slash is let through as a date separator. Other keys go to compruebaNumero, and any
      ' key it returns 0 for is swallowed.
      If e.KeyChar = "/" Then
        Exit Sub
      End If

      If compruebaNumero((Asc(e.KeyChar))) = 0 Then
        e.Handled = True
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message(), "Welnerio")
    End Try
  End Sub

  Private Sub TxtHasta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtHasta.KeyPress
    Try
      If Asc(e.KeyChar) = 13 Then
        ToolBar.Focus()
        Visualizar.Select()
        e.Handled = True
      End If

      If e.KeyChar = "/" Then
        Exit Sub
      End If

      If compruebaNumero((Asc(e.KeyChar))) = 0 Then
        e.Handled = True
      End If

    Catch ex As Exception
      MessageBox.Show(ex.Message(), "Welnerio")
    End Try
  End Sub

  Private Sub DTPDesde_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DTPDesde.CloseUp, DTPHasta.CloseUp
    Try
      ' One handler serves both pickers, told apart by control name. After copying the picked date
      ' into the text box, it calls the matching Leave handler so the same normalisation runs.
      ' That handler ignores e, so Nothing is passed.
      If CType(sender, DateTimePicker).Name.ToUpper = "DTPDESDE" Then
        TxtDesde.Text = Format(CDate(CType(sender, DateTimePicker).Text), "dd/MM/yyyy")
        TxtDesde_Leave(TxtDesde, Nothing)
      ElseIf CType(sender, DateTimePicker).Name.ToUpper = "DTPHASTA" Then
        TxtHasta.Text = Format(CDate(CType(sender, DateTimePicker).Text), "dd/MM/yyyy")
        TxtHasta_Leave(TxtHasta, Nothing)
      End If

    Catch ex As Exception
      MessageBox.Show(ex.Message(), "Welnerio")
    End Try
  End Sub

  Private Sub TxtDesde_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDesde.Leave
    Try
      If TxtDesde.Text <> "" Then
        ' A valid date is rewritten as dd/MM/yyyy and pushed into the picker so both stay in step.
        ' Invalid text keeps focus in the box, with all of it selected for retyping.
        If IsDate(TxtDesde.Text) Then
          TxtDesde.Text = Format(CDate(TxtDesde.Text), "dd/MM/yyyy")
          DTPDesde.Text = TxtDesde.Text
          If Format(CDate(TxtDesde.Text), "dd/MM/yyyy") <> Format(Fecha1, "dd/MM/yyyy") Then
            Fecha1 = CDate(TxtDesde.Text)
          End If
        Else
          MsgBox("La Fecha no es correcta")
          TxtDesde.Focus()
          TxtDesde.SelectionStart = 0
          TxtDesde.SelectionLength = TxtDesde.Text.Length
        End If
      Else
        If Fecha1 <> Date.Parse("01/01/0001") Then
          Fecha1 = Date.Parse("01/01/0001")
        End If
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message(), "Welnerio")
    End Try
  End Sub

  Private Sub TxtHasta_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtHasta.Leave
    Try
      If TxtHasta.Text <> "" Then
        ' Same rules as the start date: normalise and sync the picker, or refocus with the text
        ' selected when the date is invalid.
        If IsDate(TxtHasta.Text) Then
          TxtHasta.Text = Format(CDate(TxtHasta.Text), "dd/MM/yyyy")
          DTPHasta.Text = TxtHasta.Text
          If Format(CDate(TxtHasta.Text), "dd/MM/yyyy") <> Format(Fecha2, "dd/MM/yyyy") Then
            Fecha2 = CDate(TxtHasta.Text)
          End If
        Else
          MsgBox("La Fecha no es correcta")
          TxtHasta.Focus()
          TxtHasta.SelectionStart = 0
          TxtHasta.SelectionLength = TxtHasta.Text.Length
        End If
      Else
        If Fecha2 <> Date.Parse("01/01/0001") Then
          Fecha2 = Date.Parse("01/01/0001")
        End If
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message(), "Welnerio")
    End Try
  End Sub


  Private Sub Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salir.Click
    ' Pressing exit while the report is showing only hides the viewer and restores the window
    ' size. A second press closes the form.
    If crv.Visible Then
      crv.Visible = False
      Me.WindowState = FormWindowState.Normal
    Else
      Me.Close()
    End If
  End Sub

  Private Sub Visualizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Visualizar.Click
    MostrarDatos()
  End Sub

  Private Sub MostrarDatos()
    Try
      ' Groups the invoices per client. PorcentajeConsumido is
      ' max(kWhConsumidosTotales)*100/avg(kWhContratados), forced to 0 when the average contracted
      ' amount is 0. Example: 1200 consumed against 1000 contracted gives 120, with SaldokWh 200.
      ' The joins keep only invoices whose client's plan type has a non-zero kwhControl, with null
      ' counted as 0.
      sql = "SELECT TarifaPlanaFacturas.Cliente, TarifaPlanaFacturas.NombreCliente, " & _
            "SUM(TarifaPlanaFacturas.BaseImponibleReal) AS BaseImponibleReal, SUM(TarifaPlanaFacturas.ImporteIVAOrigen) AS ImporteIVAOrigen, " & _
            "SUM(TarifaPlanaFacturas.BaseImponibleFacturada) AS BaseImponibleFacturada, SUM(TarifaPlanaFacturas.ImporteIVA) AS ImporteIVA, " & _
            "SUM(TarifaPlanaFacturas.ImporteFactura) AS ImporteFactura, " & _
            "SUM(TarifaPlanaFacturas.ImporteReciboOrigen) AS ImporteReciboOrigen, " & _
            "SUM(TarifaPlanaFacturas.ImporteReciboActual) AS ImporteReciboActual,SUM(TarifaPlanaFacturas.kWhConsumido) AS kWhConsumido, " & _
            " Count(*) AS Fac,max(TarifaPlanaFacturas.Aplicacion) as Aplicacion,avg(TarifaPlanaFacturas.kWhContratados) as kWhContratados,max(TarifaPlanaFacturas.kWhConsumidosTotales) as kWhConsumidosTotales,max(TarifaPlanaFacturas.kWhConsumidosTotales)-avg(TarifaPlanaFacturas.kWhContratados) as SaldokWh, ( case avg(TarifaPlanaFacturas.kWhContratados) when 0 then 0 else  max(TarifaPlanaFacturas.kWhConsumidosTotales) *100/avg(TarifaPlanaFacturas.kWhContratados) end) as PorcentajeConsumido " & _
            "FROM TarifaPlanaFacturas inner join TarifaPlanaClientes on Tarifaplanafacturas.empresa=tarifaplanaclientes.empresa and tarifaplanafacturas.cliente=tarifaplanaclientes.cliente INNER JOIN TarifaPlanaTipos on TarifaPlanaClientes.empresa=TarifaPlanaTipos.empresa and TarifaPlanaClientes.CodigoTarifaPlana=TarifaPlanaTipos.CodigoTarifaPlana WHERE TarifaPlanaFacturas.Empresa=@Empresa and isnull(TarifaPlanaTipos.kwhControl,0)<>0"

      ' Each date filter is added only when its box holds a valid date, and the matching parameter
      ' is added under the same test below. The query text and the parameter list must stay in
      ' step.
      If IsDate(TxtDesde.Text) Then
        sql += "AND TarifaPlanaFacturas.FechaFactura>=@FechaInicial"
      End If
      If IsDate(TxtHasta.Text) Then
        sql += " AND TarifaPlanaFacturas.FechaFactura<=@FechaFinal"
      End If
      DesdeConsulta = If(IsDate(TxtDesde.Text), TxtDesde.Text, "")
      HastaConsulta = If(IsDate(TxtHasta.Text), TxtHasta.Text, "")
      If CodCli <> 0 Then
        sql += " AND TarifaPlanaFacturas.Cliente=@CodigoCliente"
      End If

      ' Grouping also covers DNI and CUPS, which are not selected. A client with several of these
      ' values therefore gets one row for each.
      sql += " GROUP BY TarifaPlanaFacturas.Cliente, TarifaPlanaFacturas.NombreCliente, TarifaPlanaFacturas.DNI, TarifaPlanaFacturas.CUPS "


      ' HAVING repeats the percentage expression instead of its alias. If both limits are set, the
      ' upper one is joined with "and". If only the upper limit is set, it opens the HAVING clause
      ' itself.
      If TxtPorDesde.Text <> "" Then
        sql += " having ( case avg(TarifaPlanaFacturas.kWhContratados) when 0 then 0 else  max(TarifaPlanaFacturas.kWhConsumidosTotales) *100/avg(TarifaPlanaFacturas.kWhContratados) end)>=@Desde "
      End If

      If TxtPorHasta.Text <> "" Then
        If TxtPorDesde.Text = "" Then
          sql += " having ( case avg(TarifaPlanaFacturas.kWhContratados) when 0 then 0 else  max(TarifaPlanaFacturas.kWhConsumidosTotales) *100/avg(TarifaPlanaFacturas.kWhContratados) end)<=@Hasta "
        Else
          sql += " and ( case avg(TarifaPlanaFacturas.kWhContratados) when 0 then 0 else  max(TarifaPlanaFacturas.kWhConsumidosTotales) *100/avg(TarifaPlanaFacturas.kWhContratados) end)<=@Hasta "
        End If
      End If


      sql += "  ORDER BY TarifaPlanaFacturas.Cliente ASC"

      cmd = New SqlCommand(sql, db)
      cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
      If IsDate(TxtDesde.Text) Then
        cmd.Parameters.Add("@FechaInicial", SqlDbType.Date).Value = Date.Parse(TxtDesde.Text)
      End If
      If IsDate(TxtHasta.Text) Then
        cmd.Parameters.Add("@FechaFinal", SqlDbType.Date).Value = Date.Parse(TxtHasta.Text)
      End If
      If CodCli <> 0 Then
        cmd.Parameters.Add("@CodigoCliente", SqlDbType.Int).Value = CodCli
      End If

      If TxtPorDesde.Text <> "" Then
        ' The percentage limits are parsed with the current culture. The Leave handlers format
        ' them with the same culture, so the round trip matches.
        cmd.Parameters.Add("@Desde", SqlDbType.Float).Value = Double.Parse(TxtPorDesde.Text)
      End If
      If TxtPorHasta.Text <> "" Then
        cmd.Parameters.Add("@Hasta", SqlDbType.Float).Value = Double.Parse(TxtPorHasta.Text)
      End If

      da = New SqlDataAdapter(cmd)

      dtDatos = New DataTable
      da.Fill(dtDatos)

      Dim totalbaserec As Double = 0
      Dim totalivaorig As Double = 0
      Dim importeorig As Double = 0
      Dim totalbasef As Double = 0
      Dim totaliva As Double = 0
      Dim totalfac As Double = 0
      Dim totaldesviotp As Double = 0
      Dim totalrecorig As Double = 0
      Dim totalreca As Double = 0
      Dim totaltotfac As Double = 0
      Dim totalconsumido As Double = 0
      Dim totalcont As Integer = 0

      ' Columns are added after Fill, so they start empty and are filled row by row below.
      dtDatos.Columns.Add("ImporteOrigen", Type.GetType("System.Double"))
      dtDatos.Columns.Add("DesvioTP", Type.GetType("System.Double"))
      dtDatos.Columns.Add("DesvioRecibo", Type.GetType("System.Double"))

      Dim alguno_sr As Boolean = False
      Dim tot_recorig_sr As Double = 0.0

      For Each dr As Object In dtDatos.Rows
        ' Per row, ImporteOrigen is the original base plus original VAT, and DesvioTP is the
        ' flat-rate invoice amount minus it. Example: base 100 and VAT 21 give 121; an invoice of
        ' 110 gives DesvioTP -11. Passing 0.1 selects the Double overload of ParseBD.
        dr("ImporteOrigen") = ParseBD(dr("BaseImponibleReal"), 0.1) + ParseBD(dr("ImporteIVAOrigen"), 0.1)
        dr("DesvioTP") = ParseBD(dr("ImporteFactura"), 0.1) - ParseBD(dr("ImporteOrigen"), 0.1)

        'Aplicacion SR. 
        If dr("Aplicacion") = "SR" Then
          alguno_sr = True
          ' For rows with Aplicacion "SR", DesvioRecibo holds a running sum of ImporteReciboOrigen
          ' across SR rows in client order. Example: SR rows of 10 and then 20 get 10 and 30.
          ' Other rows get the current receipt minus the original receipt.
          dr("DesvioRecibo") = ParseBD(dr("ImporteReciboOrigen"), 0.1) + tot_recorig_sr
          tot_recorig_sr += ParseBD(dr("ImporteReciboOrigen"), 0.1)
        Else
          dr("DesvioRecibo") = ParseBD(dr("ImporteReciboActual"), 0.1) - ParseBD(dr("ImporteReciboOrigen"), 0.1)
        End If
        ' This runs after DesvioTP has used ImporteFactura. If a client has neither an invoiced
        ' base nor VAT, the invoice amount is then blanked for display only.
        If dr("BaseImponibleFacturada") Is DBNull.Value AndAlso dr("ImporteIVA") Is DBNull.Value Then
          dr("ImporteFactura") = DBNull.Value
        End If


        totalbaserec += ParseBD(dr("BaseImponibleReal"), 0.1)
        totalivaorig += ParseBD(dr("ImporteIVAOrigen"), 0.1)
        importeorig += ParseBD(dr("ImporteOrigen"), 0.1)
        totalbasef += ParseBD(dr("BaseImponibleFacturada"), 0.1)
        totaliva += ParseBD(dr("ImporteIVA"), 0.1)
        totalfac += ParseBD(dr("ImporteFactura"), 0.1)
        totaldesviotp += ParseBD(dr("DesvioTP"), 0.1)
        totalrecorig += ParseBD(dr("ImporteReciboOrigen"), 0.1)
        totalreca += ParseBD(dr("ImporteReciboActual"), 0.1)
        totaltotfac += ParseBD(dr("DesvioRecibo"), 0.1)
        totalconsumido += ParseBD(dr("kWhConsumido"), 0.1)
        ' Passing 1 selects the Integer overload, since Fac is a row count.
        totalcont += ParseBD(dr("Fac"), 1)

      Next dr

      ' A grand total of zero is shown as blank. Imprimir_Click copies these boxes straight into
      ' the report's total fields.
      txtSumaBaseO.Text = IIf(totalbaserec <> 0, totalbaserec.ToString("N"), " ")
      txtSumaIVAO.Text = IIf(totalivaorig <> 0, totalivaorig.ToString("N"), "")
      txtTotalO.Text = IIf(importeorig <> 0, importeorig.ToString("N"), "")
      txtSumaBaseTP.Text = IIf(totalbasef <> 0, totalbasef.ToString("N"), " ")
      txtSumaIVATP.Text = IIf(totaliva <> 0, totaliva.ToString("N"), " ")
      txtTotalTP.Text = IIf(totalfac <> 0, totalfac.ToString("N"), " ")
      txtSumaDesvioTP.Text = IIf(totaldesviotp <> 0, totaldesviotp.ToString("N"), " ")

      txtContFac.Text = IIf(totalcont <> 0, totalcont.ToString("N0"), " ")

      ' The grid is bound only after every derived column and total is set.
      GridDatos.SetDataBinding(dtDatos, "", True)

      Dim impdevengono As Double = 0
      Dim impdevengotp As Double = 0

    Catch ex As Exception
      MessageBox.Show(ex.Message(), "Welnerio")
    End Try
  End Sub

  ''' <summary>
  ''' Three overloads share this name. The type of muestra picks the overload, and its value is
  ''' never read. Nothing, DBNull or a value that cannot be converted yields 0, so one empty
  ''' aggregate does not break a total.
  ''' </summary>
  Private Function ParseBD(ByVal entrada As Object, ByVal muestra As Integer) As Integer
    Try
      If Not entrada Is Nothing AndAlso Not entrada Is DBNull.Value Then
        Return Convert.ToInt32(entrada)
      Else
        Return 0
      End If
    Catch ex As Exception
      Return 0
    End Try
  End Function

  ''' <summary>
  ''' Same rules as the Integer overload, returning 0.0 for null, DBNull or values that cannot be
  ''' converted.
  ''' </summary>
  Private Function ParseBD(ByVal entrada As Object, ByVal muestra As Double) As Double
    Try
      If Not entrada Is Nothing AndAlso Not entrada Is DBNull.Value Then
        Return Convert.ToDouble(entrada)
      Else
        Return 0.0
      End If
    Catch ex As Exception
      Return 0.0
    End Try
  End Function

  Private Function ParseBD(ByVal entrada As Object, ByVal muestra As String) As String
    Try
      If Not entrada Is Nothing AndAlso Not entrada Is DBNull.Value Then
        Return Convert.ToString(entrada)
      Else
        Return ""
      End If
    Catch ex As Exception
      Return ""
    End Try
  End Function

  Private Sub Imprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Imprimir.Click
    Try
      ' Printing relies on the rows and totals from the last Visualizar, so it needs that step
      ' first.
      If dtDatos Is Nothing OrElse dtDatos.Rows.Count = 0 Then
        Exit Sub
      End If

      Dim Desde As Boolean
      Dim Hasta As Boolean

      If TxtDesde.Text = "" Then
        Desde = False
      Else
        Desde = True
      End If

      If TxtHasta.Text = "" Then
        Hasta = False
      Else
        Hasta = True
      End If


      ' The working table is cleared first because SELECT INTO creates its target table. It is
      ' then rebuilt with the same date and percentage filters as MostrarDatos, without the client
      ' filter.
      BorrarTabla("tmpcrTPResumida")

      sql = "SELECT TarifaPlanaFacturas.Cliente, TarifaPlanaFacturas.NombreCliente, " & _
            "SUM(TarifaPlanaFacturas.BaseImponibleReal) AS BaseImponibleReal, SUM(TarifaPlanaFacturas.ImporteIVAOrigen) AS ImporteIVAOrigen, " & _
            "SUM(TarifaPlanaFacturas.BaseImponibleFacturada) AS BaseImponibleFacturada, SUM(TarifaPlanaFacturas.ImporteIVA) AS ImporteIVA, " & _
            "SUM(TarifaPlanaFacturas.ImporteFactura) AS ImporteFactura, " & _
            "SUM(TarifaPlanaFacturas.ImporteReciboOrigen) AS ImporteReciboOrigen, " & _
            "SUM(TarifaPlanaFacturas.ImporteReciboActual) AS ImporteReciboActual, SUM(TarifaPlanaFacturas.kWhConsumido) AS kWhConsumido, " & _
            "Count(*) AS Fac,avg(TarifaPlanaFacturas.kWhContratados) as kWhContratados,max(TarifaPlanaFacturas.kWhConsumidosTotales) as kWhConsumidosTotales,max(TarifaPlanaFacturas.kWhConsumidosTotales)-avg(TarifaPlanaFacturas.kWhContratados) as SaldokWh, ( case avg(TarifaPlanaFacturas.kWhContratados) when 0 then 0 else  max(TarifaPlanaFacturas.kWhConsumidosTotales) *100/avg(TarifaPlanaFacturas.kWhContratados) end) as PorcentajeConsumido " & _
            "INTO tmpcrTPResumida FROM TarifaPlanaFacturas inner join TarifaPlanaClientes on Tarifaplanafacturas.empresa=tarifaplanaclientes.empresa and tarifaplanafacturas.cliente=tarifaplanaclientes.cliente INNER JOIN TarifaPlanaTipos on TarifaPlanaClientes.empresa=TarifaPlanaTipos.empresa and TarifaPlanaClientes.CodigoTarifaPlana=TarifaPlanaTipos.CodigoTarifaPlana WHERE TarifaPlanaFacturas.Empresa=@Empresa and isnull(TarifaPlanaTipos.kwhControl,0)<>0 " & _
            IIf(Desde = True, " AND TarifaPlanaFacturas.FechaFactura>=@FechaInicial", "") & IIf(Hasta = True, " AND TarifaPlanaFacturas.FechaFactura<=@FechaFinal", "")

      sql += " GROUP BY TarifaPlanaFacturas.Cliente, TarifaPlanaFacturas.NombreCliente, TarifaPlanaFacturas.DNI, TarifaPlanaFacturas.CUPS "
      If TxtPorDesde.Text <> "" Then
        sql += " having ( case avg(TarifaPlanaFacturas.kWhContratados) when 0 then 0 else  max(TarifaPlanaFacturas.kWhConsumidosTotales) *100/avg(TarifaPlanaFacturas.kWhContratados) end)>=@Desde "
      End If

      If TxtPorHasta.Text <> "" Then
        If TxtPorDesde.Text = "" Then
          sql += " having ( case avg(TarifaPlanaFacturas.kWhContratados) when 0 then 0 else  max(TarifaPlanaFacturas.kWhConsumidosTotales) *100/avg(TarifaPlanaFacturas.kWhContratados) end)<=@Hasta "
        Else
          sql += " and ( case avg(TarifaPlanaFacturas.kWhContratados) when 0 then 0 else  max(TarifaPlanaFacturas.kWhConsumidosTotales) *100/avg(TarifaPlanaFacturas.kWhContratados) end)<=@Hasta "
        End If
      End If

      sql += " ORDER BY TarifaPlanaFacturas.Cliente ASC"

      cmd = New SqlCommand(sql, db)
      cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
      If Desde = True Then
        cmd.Parameters.Add("@FechaInicial", SqlDbType.Date).Value = Date.Parse(TxtDesde.Text)
      End If
      If Hasta = True Then
        cmd.Parameters.Add("@FechaFinal", SqlDbType.Date).Value = Date.Parse(TxtHasta.Text)
      End If

      If TxtPorDesde.Text <> "" Then
        cmd.Parameters.Add("@Desde", SqlDbType.Float).Value = Double.Parse(TxtPorDesde.Text)
      End If
      If TxtPorHasta.Text <> "" Then
        cmd.Parameters.Add("@Hasta", SqlDbType.Float).Value = Double.Parse(TxtPorHasta.Text)
      End If

      cmd.ExecuteNonQuery()

      ' Adds the three derived columns to the working table as floats. The report below is still
      ' fed from dtDatos.
      sql = "ALTER TABLE tmpcrTPResumida ADD ImporteOrigen float, DesvioTP float, DesvioRecibo float "
      cmd = New SqlCommand(sql, db)
      cmd.ExecuteNonQuery()

      If dtDatos.Rows.Count = 0 Then Exit Sub
      Dim cr As New crTPResumidaControl
      cr.SetDataSource(dtDatos)

      ' Each value is wrapped in single quotes so the report formula receives it as a string
      ' literal.
      cr.DataDefinition.FormulaFields("Empresa").Text = "'" & NombreEmpresa & "'"
      cr.DataDefinition.FormulaFields("FDesde").Text = "'" & DesdeConsulta & "'"
      cr.DataDefinition.FormulaFields("FHasta").Text = "'" & HastaConsulta & "'"
      cr.DataDefinition.FormulaFields("TBaseO").Text = "'" & txtSumaBaseO.Text & "'"
      cr.DataDefinition.FormulaFields("TIVAO").Text = "'" & txtSumaIVAO.Text & "'"
      cr.DataDefinition.FormulaFields("TImporteO").Text = "'" & txtTotalO.Text & "'"
      cr.DataDefinition.FormulaFields("TBaseTP").Text = "'" & txtSumaBaseTP.Text & "'"
      cr.DataDefinition.FormulaFields("TIVATP").Text = "'" & txtSumaIVATP.Text & "'"
      cr.DataDefinition.FormulaFields("TImporteTP").Text = "'" & txtTotalTP.Text & "'"
      cr.DataDefinition.FormulaFields("TDesviosTP").Text = "'" & txtSumaDesvioTP.Text & "'"

      ' A previous report in the viewer is closed and disposed before it is replaced, so reopening
      ' the preview does not keep old report objects alive.
      If TypeOf crv.ReportSource Is crTPResumidaControl Then
        CType(crv.ReportSource, crTPResumidaControl).Close()
        CType(crv.ReportSource, crTPResumidaControl).Dispose()
      End If
      crv.ReportSource = cr
      crv.Visible = True
      crv.BringToFront()
      Me.WindowState = FormWindowState.Maximized

    Catch ex As Exception
      MessageBox.Show(ex.Message(), "Welnerio")
    End Try
  End Sub

  Private Sub GridDatos_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles GridDatos.FormatText
    ' Zero shows as blank. Columns 12 to 15 get thousand separators and no decimals. The order
    ' matters: those columns are tested before the small-value rules, so 0.004 there shows as "0".
    ' In other columns, a non-zero value smaller than a cent shows as 0,01 or -0,01 so it never
    ' looks like zero. Column 17 drops its decimals; other columns show two.
    If IsNumeric(e.Value) Then
      Dim numero As Double = Double.Parse(e.Value)
      If numero = 0 Then
        e.Value = ""
      ElseIf e.ColIndex = 12 Or e.ColIndex = 13 Or e.ColIndex = 14 Or e.ColIndex = 15 Then
        e.Value = Format(Double.Parse(e.Value), "###,##0")
      ElseIf numero > 0 AndAlso numero < 0.01 Then
        e.Value = "0,01"
      ElseIf numero < 0 AndAlso numero > -0.01 Then
        e.Value = "-0,01"
      Else
        If e.ColIndex = 17 Then
          e.Value = numero.ToString("N0")
        Else
          e.Value = numero.ToString("N")
        End If
      End If
    End If
  End Sub

  Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
    Try
      ' Toggles the percentage panel. When opened, it goes to a fixed position on top of the form
      ' with the cursor in the lower limit.
      If pnlporcentaje.Visible = True Then
        pnlporcentaje.Visible = False
      Else
        pnlporcentaje.Location = New Point(367, 192)
        pnlporcentaje.Visible = True
        pnlporcentaje.BringToFront()
        TxtPorDesde.Focus()
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message(), "Welnerio")
    End Try
  End Sub

  Private Sub TxtPorDesde_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtPorDesde.KeyPress
    Try
      ' Enter moves on to the upper limit with its text selected. Unlike the date boxes, no slash
      ' is allowed, so only keys accepted by compruebaNumero remain.
      If Asc(e.KeyChar) = 13 Then
        TxtPorHasta.Focus()
        TxtPorHasta.SelectionStart = 0
        TxtPorHasta.SelectionLength = TxtPorHasta.Text.Length
        e.Handled = True
        Exit Sub
      End If

      If compruebaNumero((Asc(e.KeyChar))) = 0 Then
        e.Handled = True
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message(), "Welnerio")
    End Try
  End Sub

  Private Sub TxtPorHasta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtPorHasta.KeyPress
    Try
      If Asc(e.KeyChar) = 13 Then
        ' Enter here moves to the accept button instead of running the query directly.
        btnAceptar.Focus()
        e.Handled = True
        Exit Sub
      End If

      If compruebaNumero((Asc(e.KeyChar))) = 0 Then
        e.Handled = True
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message(), "Welnerio")
    End Try
  End Sub

  Private Sub TxtPorDesde_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtPorDesde.Leave
    Try
      If TxtPorDesde.Text <> "" Then
        ' Reformats the limit with grouping and two decimals. Text that cannot be parsed raises an
        ' exception, which is shown in a message box.
        TxtPorDesde.Text = Format(Double.Parse(TxtPorDesde.Text), "###,##0.00")
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message(), "Welnerio")
    End Try
  End Sub

  Private Sub TxtPorHasta_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtPorHasta.Leave
    Try
      If TxtPorHasta.Text <> "" Then
        TxtPorHasta.Text = Format(Double.Parse(TxtPorHasta.Text), "###,##0.00")
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message(), "Welnerio")
    End Try
  End Sub

  Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
    Try
      ' Runs the query through the visualise button so it follows the same path as a toolbar
      ' click, then hides the panel.
      Visualizar.PerformClick()
      pnlporcentaje.Visible = False

    Catch ex As Exception
      MessageBox.Show(ex.Message(), "Welnerio")
    End Try
  End Sub

  Private Sub frmTPConsulTarifaPlanaResumidaControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

  End Sub

End Class

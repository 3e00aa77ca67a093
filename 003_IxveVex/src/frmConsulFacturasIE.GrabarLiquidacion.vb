' Saves a period's excise settlement built from the invoice lines in dtDatos, and holds the small
' helpers and event handlers of the same form. The save button checks the year, period and NRC
' boxes and normalises the period. It then clears any settlement and breakdown stored for that
' company, year, period and community. Each invoice line is folded into an IEDesgloseCuotas row
' grouped by CIE, concept, tariff and reduction flag. Those rows are then read back once per flag
' value to write up to two IELiquidaciones rows, with every query going through db and the reused
' sql, cmd and da variables. RedondeoLegal rounds the settlement totals, and Checktrimestre turns
' a date range into quarter conditions.
Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid

Partial Public Class frmConsulFacturasIE
    Inherits System.Windows.Forms.Form

    'Variables

    Private Sub btnGrabar_Click(sender As Object, e As EventArgs) Handles btnGrabar.Click
        ' Holds the percentage of the last invoice line not flagged for the reduction. The second
        ' phase uses it as the rate for flag 0 breakdown rows, and it stays 0 if every line is
        ' flagged.
        Dim TipoImpositivo4 As Double
        Try
            'Grabar la Consulta
            'Comprobamos que los datos necesarios esten rellenos
            '================================================================
            If txtEjer.Text = "" Then
                ' Each required box is checked in turn; the first empty one gets a message and the
                ' focus, and nothing is written.
                MessageBox.Show("Debe introducir un Ejercicio", "Welnerio")
                txtEjer.Focus()
                Exit Sub
            End If
            If txtPer.Text = "" Then
                MessageBox.Show("Debe seleccionar un Periodo", "Welnerio")
                txtPer.Focus()
                Exit Sub
            End If
            If txtNRC.Text = "" Then
                MessageBox.Show("Debe seleccionar NRC", "Welnerio")
                txtNRC.Focus()
                Exit Sub
            End If
            '================================================================
            'Variables para insertar los datos
            '================================================================
            Dim Ejercicio As Double = Double.Parse(txtEjer.Text)
            Dim Periodo As String = txtPer.Text.ToUpper
            ' The year and the community are parsed without an earlier check. A missing combo
            ' selection or a non-numeric year raises an exception that ends the save in the Catch
            ' below, before anything is deleted.
            Dim Comunidad As Integer = Integer.Parse(cbCom.SelectedValue)
            Dim NRC As String = txtNRC.Text.ToUpper
            '================================================================
            'Obtenemos la Codificacion de la Entidad
            '================================================================
            Dim dtCod As New DataTable
            ' Only the first codification row of the company is used later (CIE, NIF, CAE and the
            ' rest); with no row at all nothing is saved.
            sql = "SELECT * FROM IECodificaciones where Empresa=@Empresa "
            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCod)
            If dtCod.Rows.Count = 0 Then
                MessageBox.Show("Debe cumplimentar el mantenimiento de codificaciones para poder grabar las liquidaciones.", "Welnerio")
                Exit Sub
            End If
            '================================================================
            Dim dt As DataTable
            ' Quarter entries are accepted in either order and stored as "1T".."4T". Any other
            ' entry must be an integer and is stored with two digits, so "3" becomes "03" and "12"
            ' stays "12".
            Select Case Periodo
                Case "1T", "T1"
                    Periodo = "1T"
                Case "2T", "T2"
                    Periodo = "2T"
                Case "3T", "T3"
                    Periodo = "3T"
                Case "4T", "T4"
                    Periodo = "4T"
                Case Else
                    ' A period that is neither a quarter nor an integer clears the box and returns
                    ' without any message.
                    If Integer.TryParse(Periodo, 0) = False Then
                        txtPer.Text = ""
                        txtPer.Focus()
                        Exit Sub
                    End If
                    Dim P As Integer = Integer.Parse(Periodo)
                    Periodo = P.ToString("00")
            End Select
            'Comprobamos si existe para este periodo el ejercicio y la comunidad
            '================================================================================================
            sql = "SELECT * FROM IELiquidaciones where Empresa=@Empresa AND Ejercicio=@Ejercicio AND Periodo=@Periodo AND Comunidad=@Comunidad"
            ' The check and the delete match on company, year, period and community only. Both
            ' settlement rows written below, one per reduction flag, are therefore found and
            ' removed together.
            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Ejercicio", SqlDbType.Int).Value = Ejercicio
            cmd.Parameters.Add("@Periodo", SqlDbType.NVarChar).Value = Periodo
            cmd.Parameters.Add("@Comunidad", SqlDbType.Int).Value = Comunidad
            dt = New DataTable
            da = New SqlDataAdapter(cmd)
            da.Fill(dt)
            ' The breakdown rows are deleted along with the settlement, and also without one (left
            ' by an earlier save that did not finish), because the line loop adds onto whatever
            ' amounts it finds. Old rows left in place would have the new totals added on top.
            ' Answering No leaves both tables untouched.
            If dt.Rows.Count > 0 Then
                If MessageBox.Show("Ya existe un registro para este período. ¿Sobreescribir?", "Sobreescribir periodo", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    sql = "DELETE FROM IELiquidaciones where Empresa=@Empresa AND Ejercicio=@Ejercicio AND Periodo=@Periodo AND Comunidad=@Comunidad"
                    cmd = New SqlCommand(sql, db)
                    cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmd.Parameters.Add("@Ejercicio", SqlDbType.Int).Value = Ejercicio
                    cmd.Parameters.Add("@Periodo", SqlDbType.NVarChar).Value = Periodo
                    cmd.Parameters.Add("@Comunidad", SqlDbType.Int).Value = Comunidad
                    ' ExecuteNonQuery needs db to be open already, whereas Fill opens and closes a
                    ' closed connection by itself.
                    cmd.ExecuteNonQuery()
                Else
                    Exit Sub
                End If
            End If
            sql = "DELETE FROM IEDesgloseCuotas where Empresa=@Empresa AND Ejercicio=@Ejercicio AND Periodo=@Periodo AND Comunidad=@Comunidad"
            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Ejercicio", SqlDbType.Int).Value = Ejercicio
            cmd.Parameters.Add("@Periodo", SqlDbType.NVarChar).Value = Periodo
            cmd.Parameters.Add("@Comunidad", SqlDbType.Int).Value = Comunidad
            cmd.ExecuteNonQuery()

            Dim CmdMin As New SqlCommand("SELECT ISNULL(MINIMOIE,0) AS MINIMO FROM ABONADOS WHERE EMPRESA=@EMPRESA AND CODABONADO=@CODABONADO", db)
            CmdMin.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            CmdMin.Parameters.Add("@CODABONADO", SqlDbType.Int)

            ' Each invoice line looks up the breakdown row matching its CIE, concept, tariff and
            ' reduction flag. The parameter values set below must equal what a new row receives,
            ' or a second line with the same values would add a new row instead of adding to the
            ' first.
            Dim cmdDesCuo As New SqlCommand("Select * from IEDesgloseCuotas where Empresa=@Empresa and Ejercicio=@Ejercicio and Periodo=@Periodo and Comunidad=@Comunidad and CIE=@Cie and Concepto=@Concepto and Tarifa=@Tarifa and ReduccionRD2021=@ReduccionRd2021", db)
            cmdDesCuo.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
            cmdDesCuo.Parameters.Add("@Ejercicio", SqlDbType.Int).Value = Ejercicio
            cmdDesCuo.Parameters.Add("@Periodo", SqlDbType.NVarChar).Value = Periodo
            cmdDesCuo.Parameters.Add("@Comunidad", SqlDbType.Int).Value = Comunidad
            cmdDesCuo.Parameters.Add("@CIE", SqlDbType.NVarChar)
            cmdDesCuo.Parameters.Add("@Concepto", SqlDbType.NVarChar)
            cmdDesCuo.Parameters.Add("@Tarifa", SqlDbType.Int)
            cmdDesCuo.Parameters.Add("@ReduccionRd2021", SqlDbType.Int)

            ' Each invoice line in dtDatos is added to exactly one breakdown row.
            For Row As Integer = 0 To dtDatos.Rows.Count - 1
                Dim RDLey As Boolean = False
                Dim FechaRDLey As Date = "01/01/2024"
                ' Lines with Porcentaje under 5 and an invoice date before FechaRDLey set RDLey,
                ' which stores reduction flag 1. Every other line stores flag 0 and overwrites
                ' TipoImpositivo4 with its percentage.
                If dtDatos.Rows(Row).Item("Porcentaje") < 5 And dtDatos.Rows(Row).Item("fechafactura") < Format(FechaRDLey, "dd/MM/yyyy") Then
                    RDLey = True
                Else
                    RDLey = False
                    TipoImpositivo4 = dtDatos.Rows(Row).Item("Porcentaje")
                End If

                ' The CIE comes from the first codification row, so it is the same for every line.
                ' A null or empty value becomes a single space, the same value a new row receives
                ' below.
                If dtCod.AsEnumerable()(0).Item("Cie") Is System.DBNull.Value Then
                    cmdDesCuo.Parameters("@Cie").Value = " "
                Else
                    If dtCod.AsEnumerable()(0).Item("Cie") <> "" Then
                        cmdDesCuo.Parameters("@Cie").Value = dtCod.AsEnumerable()(0).Item("Cie")
                    Else
                        cmdDesCuo.Parameters("@Cie").Value = " "
                    End If
                End If

                ' A null or empty concept also becomes a single space, keeping the lookup and the
                ' new row in step.
                If dtDatos.Rows(Row).Item("Concepto") Is System.DBNull.Value Then
                    cmdDesCuo.Parameters("@Concepto").Value = " "
                Else
                    If dtDatos.Rows(Row).Item("Concepto") <> "" Then
                        cmdDesCuo.Parameters("@Concepto").Value = dtDatos.Rows(Row).Item("Concepto")
                    Else
                        cmdDesCuo.Parameters("@Concepto").Value = " "
                    End If
                End If

                ' A line without a tariff is grouped under tariff 1, both in the lookup and in a
                ' new row.
                If dtDatos.Rows(Row).Item("Tarifa") Is DBNull.Value Then
                    cmdDesCuo.Parameters("@Tarifa").Value = 1
                Else
                    cmdDesCuo.Parameters("@Tarifa").Value = dtDatos.Rows(Row).Item("Tarifa")

                End If

                cmdDesCuo.Parameters("@ReduccionRd2021").Value = IIf(RDLey = True, 1, 0)

                ' The adapter and builder are rebuilt for each line because the SELECT runs with
                ' that line's key values. SqlCommandBuilder derives the INSERT and UPDATE from
                ' this SELECT, and needs the table's key columns in its result to build the
                ' UPDATE.
                Dim daDesCuo As New SqlDataAdapter(cmdDesCuo)
                Dim cbDesCuo As New SqlCommandBuilder(daDesCuo)
                daDesCuo.InsertCommand = cbDesCuo.GetInsertCommand()
                daDesCuo.UpdateCommand = cbDesCuo.GetUpdateCommand()
                Dim dtDesCuo As New DataTable
                daDesCuo.Fill(dtDesCuo)

                ' When no row matches yet, a new one gets the same key values as the SELECT
                ' parameters, so later lines with equal values find it once it is saved.
                If dtDesCuo.Rows.Count = 0 Then
                    Dim rDesCuo As DataRow = dtDesCuo.NewRow
                    rDesCuo.Item("Empresa") = CodigoEmpresa.Trim
                    rDesCuo.Item("Ejercicio") = Ejercicio
                    rDesCuo.Item("Periodo") = Periodo
                    rDesCuo.Item("Comunidad") = Comunidad


                    'CIE
                    If dtCod.AsEnumerable()(0).Item("Cie") Is System.DBNull.Value Then
                        rDesCuo.Item("Cie") = " "
                    Else
                        If dtCod.AsEnumerable()(0).Item("Cie") <> "" Then
                            rDesCuo.Item("Cie") = dtCod.AsEnumerable()(0).Item("Cie")
                        Else
                            rDesCuo.Item("Cie") = " "
                        End If
                    End If
                    'Concepto
                    If dtDatos.Rows(Row).Item("Concepto") Is System.DBNull.Value Then
                        rDesCuo.Item("Concepto") = " "
                    Else
                        If dtDatos.Rows(Row).Item("Concepto") <> "" Then
                            rDesCuo.Item("Concepto") = dtDatos.Rows(Row).Item("Concepto")
                        Else
                            rDesCuo.Item("Concepto") = " "
                        End If
                    End If

                    If dtDatos.Rows(Row).Item("Tarifa") Is DBNull.Value Then
                        rDesCuo.Item("Tarifa") = 1

                    Else
                        rDesCuo.Item("Tarifa") = dtDatos.Rows(Row).Item("Tarifa")
                    End If

                    rDesCuo.Item("ReduccionRD2021") = IIf(RDLey = True, 1, 0)

                    dtDesCuo.Rows.Add(rDesCuo)
                End If

                ' Amount columns start at 0 in a new row, or where an existing row has null, so
                ' the additions below never meet DBNull.
                If dtDesCuo.Rows(0).Item("Cantidad") Is System.DBNull.Value Then
                    dtDesCuo.Rows(0).Item("Cantidad") = 0
                End If
                If dtDesCuo.Rows(0).Item("BaseImponible") Is System.DBNull.Value Then
                    dtDesCuo.Rows(0).Item("BaseImponible") = 0
                End If
                If dtDesCuo.Rows(0).Item("BaseLiquidable") Is System.DBNull.Value Then
                    dtDesCuo.Rows(0).Item("BaseLiquidable") = 0
                End If
                If dtDesCuo.Rows(0).Item("Cuota") Is System.DBNull.Value Then
                    dtDesCuo.Rows(0).Item("Cuota") = 0
                End If
                If dtDesCuo.Rows(0).Item("BaseImponible") Is System.DBNull.Value Then
                    dtDesCuo.Rows(0).Item("BaseImponible") = 0
                End If

                ' Null source amounts are skipped and non-null ones are added to the group's
                ' running totals. kWh go in divided by 1000, each passed through RoundSys with 2
                ' digits: two lines in one group with 1500 and 2500 kWh give a Cantidad of 4.
                If dtDatos.Rows(Row).Item("kWh") Is System.DBNull.Value Then

                Else
                    dtDesCuo.Rows(0).Item("Cantidad") = RoundSys(Double.Parse(dtDatos.Rows(Row).Item("kWh")) / 1000, 2) + dtDesCuo.Rows(0).Item("Cantidad")
                End If
                If dtDatos.Rows(Row).Item("BaseIE") Is System.DBNull.Value Then
                Else
                    dtDesCuo.Rows(0).Item("BaseImponible") = Double.Parse(dtDatos.Rows(Row).Item("BaseIE")) + dtDesCuo.Rows(0).Item("BaseImponible")
                End If

                If dtDatos.Rows(Row).Item("BaseLiquidable") Is System.DBNull.Value Then
                Else
                    dtDesCuo.Rows(0).Item("BaseLiquidable") = Double.Parse(dtDatos.Rows(Row).Item("BaseLiquidable")) + dtDesCuo.Rows(0).Item("BaseLiquidable")
                End If

                If dtDatos.Rows(Row).Item("ImporteIE") Is System.DBNull.Value Then
                Else
                    dtDesCuo.Rows(0).Item("Cuota") = Double.Parse(dtDatos.Rows(Row).Item("ImporteIE")) + dtDesCuo.Rows(0).Item("Cuota")
                End If
                ' Update sends the builder's INSERT for a new row or its UPDATE for an existing
                ' one. The next line with the same key values then reads the stored totals.
                daDesCuo.Update(dtDesCuo)
            Next

            ' The loop runs twice, first for rows with reduction flag 0 and then for flag 1. Each
            ' pass writes at most one settlement row.
            Dim Reduccion2021 As Integer = 0
            Do
                Dim cmdDesglose As New SqlCommand("Select * from IEDesgloseCuotas where Empresa=@Empresa and Ejercicio=@Ejercicio and Periodo=@Periodo AND Comunidad=@Comunidad and ReduccionRD2021=@ReduccionRD2021", db)
                cmdDesglose.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                cmdDesglose.Parameters.Add("@Ejercicio", SqlDbType.Int).Value = Ejercicio
                cmdDesglose.Parameters.Add("@Periodo", SqlDbType.NVarChar).Value = Periodo
                cmdDesglose.Parameters.Add("@Comunidad", SqlDbType.Int).Value = Comunidad
                cmdDesglose.Parameters.Add("@ReduccionRD2021", SqlDbType.Int).Value = Reduccion2021
                Dim daDesCuo As New SqlDataAdapter(cmdDesglose)
                Dim cbDesCuo As New SqlCommandBuilder(daDesCuo)
                daDesCuo.InsertCommand = cbDesCuo.GetInsertCommand()
                daDesCuo.UpdateCommand = cbDesCuo.GetUpdateCommand()
                Dim dtDesCuo As New DataTable
                daDesCuo.Fill(dtDesCuo)

                Dim ModificadoBase As Boolean = False
                Dim ModificadoLiquidable As Boolean = False
                Dim Liquidable As Boolean = False
                Dim BaseTotal, BaseLiquidableF, BaseLiquidableUnidad, importeDeclarado, BaseTotalCuota As Double
                Dim TipoImpositivo As Double = 0
                ' The declared amount comes from the form's total boxes rather than from the
                ' breakdown rows. Flag 0 uses txtSumaImporte; flag 1 uses txtSumaImporteRD2021
                ' plus txtSumaImporteRD2021Min. Each is rounded by RedondeoLegal, and an empty box
                ' counts as 0.
                If Reduccion2021 = 0 Then
                    If txtSumaImporte.Text <> "" Then
                        importeDeclarado = RedondeoLegal(Double.Parse(txtSumaImporte.Text))
                    Else
                        importeDeclarado = RedondeoLegal(0)
                    End If
                Else
                    If txtSumaImporteRD2021.Text <> "" Then
                        importeDeclarado = RedondeoLegal(Double.Parse(txtSumaImporteRD2021.Text))
                    Else
                        importeDeclarado = RedondeoLegal(0)
                    End If
                    If txtSumaImporteRD2021Min.Text <> "" Then
                        importeDeclarado += RedondeoLegal(Double.Parse(txtSumaImporteRD2021Min.Text))
                    End If
                End If
                ' These six values are not changed below, so the settlement stores zeros in their
                ' columns.
                Dim BaseImponible6UI As Double = 0
                Dim BaseImponible6OU As Double = 0
                Dim TipoImpositivo7UI As Double = 0
                Dim TipoImpositivo7OU As Double = 0
                Dim CuotaIntegra8UI As Double = 0
                Dim CuotaIntegra8OU As Double = 0
                Dim BaseImponible1 As Double = 0
                Dim BaseLiquidable3 As Double
                Dim BaseLiquidableUnida As Double = 0
                For Row As Integer = 0 To dtDesCuo.Rows.Count - 1
                    ' The SELECT filters on the pass value, so rows here carry flag 0 or 1. Flag 0
                    ' rows use TipoImpositivo4 and flag 1 rows use 0.5.
                    If dtDesCuo.Rows(Row).Item("ReduccionRD2021") = 0 Then
                        TipoImpositivo = TipoImpositivo4
                    ElseIf dtDesCuo.Rows(Row).Item("ReduccionRD2021") = 2 Then
                        TipoImpositivo = 1
                    Else
                        TipoImpositivo = 0.5
                    End If

                    ' For concept "P" the liquidable base is recomputed from the quota at the
                    ' rate: a quota of 12.34 at 0.5 gives 12.34 × 100 / 0.5 = 2468. Other concepts
                    ' keep their stored BaseLiquidable.
                    If dtDesCuo.Rows(Row).Item("Concepto") = "P" Then
                        BaseLiquidable3 = RoundSys(RoundSys(Double.Parse((dtDesCuo.Rows(Row).Item("Cuota"))), 2) * 100 / TipoImpositivo, 2)
                    Else
                        BaseLiquidable3 = Double.Parse(dtDesCuo.Rows(Row).Item("BaseLiquidable"))
                    End If

                    ' The stored bases are compared before BaseLiquidable is overwritten. If they
                    ' are equal, both columns get the recomputed value. Otherwise only the
                    ' liquidable base changes, and BaseImponible1 adds the stored taxable base.
                    If Double.Parse((dtDesCuo.Rows(Row).Item("BaseImponible"))) = Double.Parse((dtDesCuo.Rows(Row).Item("BaseLiquidable"))) Then
                        dtDesCuo.Rows(Row).Item("BaseLiquidable") = BaseLiquidable3
                        dtDesCuo.Rows(Row).Item("BaseImponible") = BaseLiquidable3
                        BaseImponible1 += BaseLiquidable3
                        BaseLiquidableUnida += BaseLiquidable3
                    Else
                        dtDesCuo.Rows(Row).Item("BaseLiquidable") = BaseLiquidable3
                        BaseImponible1 = BaseImponible1 + dtDesCuo.Rows(Row).Item("BaseImponible")
                        BaseLiquidableUnida += BaseLiquidable3
                    End If

                    ' Saving inside the loop writes each changed row. Rows already saved carry no
                    ' pending change, so each call sends only the row just edited.
                    daDesCuo.Update(dtDesCuo)
                Next
                ' A pass with no breakdown rows writes no settlement, so a period can end with
                ' zero, one or two IELiquidaciones rows.
                If dtDesCuo.Rows.Count = 0 Then
                Else
                    ' Reductions are the taxable base minus the liquidable base: totals of 1000
                    ' and 150 store 850 in Reducciones2.
                    BaseTotalCuota = RedondeoLegal(BaseImponible1 - BaseLiquidableUnida)
                    BaseImponible1 = RedondeoLegal(BaseImponible1)
                    BaseLiquidableUnida = RedondeoLegal(BaseLiquidableUnida)
                    'PERIODOS LIQUIDACION
                    sql = "INSERT INTO IELiquidaciones VALUES(@Empresa,@Ejercicio,@Periodo,@Comunidad,@CodigoOficinaGestora, @NRC, @NIF, @CAE,@CIE, @RazonSocial, @Domicilio, @BaseImponible1, @Reducciones2, @BaseLiquidable3, @TipoImpositivo4, @CuotaIntegra5, @BaseImponible6UI, @BaseImponible6OU, @TipoImpositivo7UI, @TipoImpositivo7OU, @CuotaIntegra8UI, @CuotaIntegra8OU, @CuotaIntegraTotal9,@ImporteIngresado,@ReduccionRD2021)"
                    cmd = New SqlCommand(sql, db)
                    'PK 
                    cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmd.Parameters.Add("@Ejercicio", SqlDbType.Int).Value = Ejercicio
                    cmd.Parameters.Add("@Periodo", SqlDbType.NVarChar).Value = Periodo
                    cmd.Parameters.Add("@Comunidad", SqlDbType.Int).Value = Comunidad

                    ' Identity fields come from the first codification row as stored. A null CIE
                    ' is written here as NULL, unlike the breakdown rows, which use a space.
                    cmd.Parameters.Add("@CodigoOficinaGestora", SqlDbType.NVarChar).Value = dtCod.Rows(0).Item("CodigoOficinaGestora")
                    cmd.Parameters.Add("@NRC", SqlDbType.NVarChar).Value = NRC
                    cmd.Parameters.Add("@NIF", SqlDbType.NVarChar).Value = dtCod.Rows(0).Item("NIF")
                    cmd.Parameters.Add("@CAE", SqlDbType.NVarChar).Value = dtCod.Rows(0).Item("CAE")
                    cmd.Parameters.Add("@CIE", SqlDbType.NVarChar).Value = dtCod.Rows(0).Item("CIE")
                    cmd.Parameters.Add("@RazonSocial", SqlDbType.NVarChar).Value = dtCod.Rows(0).Item("RazonSocial")
                    cmd.Parameters.Add("@Domicilio", SqlDbType.NVarChar).Value = dtCod.Rows(0).Item("Domicilio")
                    cmd.Parameters.Add("@BaseImponible1", SqlDbType.Float).Value = BaseImponible1
                    cmd.Parameters.Add("@Reducciones2", SqlDbType.Float).Value = BaseTotalCuota
                    cmd.Parameters.Add("@BaseLiquidable3", SqlDbType.Float).Value = BaseLiquidableUnida
                    ' TipoImpositivo holds the rate of the last row in this pass. Every row in a
                    ' pass gets the same rate: 0.5 for flag 1 and TipoImpositivo4 for flag 0.
                    cmd.Parameters.Add("@TipoImpositivo4", SqlDbType.Float).Value = TipoImpositivo
                    ' The same declared amount fills CuotaIntegra5, CuotaIntegraTotal9 and
                    ' ImporteIngresado.
                    cmd.Parameters.Add("@CuotaIntegra5", SqlDbType.Float).Value = importeDeclarado
                    cmd.Parameters.Add("@BaseImponible6UI", SqlDbType.Float).Value = BaseImponible6UI
                    cmd.Parameters.Add("@BaseImponible6OU", SqlDbType.Float).Value = BaseImponible6OU
                    cmd.Parameters.Add("@TipoImpositivo7UI", SqlDbType.Float).Value = TipoImpositivo7UI
                    cmd.Parameters.Add("@TipoImpositivo7OU", SqlDbType.Float).Value = TipoImpositivo7OU
                    cmd.Parameters.Add("@CuotaIntegra8UI", SqlDbType.Float).Value = CuotaIntegra8UI
                    cmd.Parameters.Add("@CuotaIntegra8OU", SqlDbType.Float).Value = CuotaIntegra8OU
                    cmd.Parameters.Add("@CuotaIntegraTotal9", SqlDbType.Float).Value = importeDeclarado
                    cmd.Parameters.Add("@ImporteIngresado", SqlDbType.Float).Value = importeDeclarado
                    ' The stored flag comes from the rate: below 1 gives 1, exactly 1 gives 2,
                    ' anything higher gives 0. Pass 1, at rate 0.5, stores 1, and pass 0 stores 0
                    ' whenever TipoImpositivo4 is above 1.
                    cmd.Parameters.Add("@ReduccionRD2021", SqlDbType.Int).Value =
                    IIf(TipoImpositivo < 1,
                        1,
                        IIf(TipoImpositivo = 1, 2, 0))
                    cmd.ExecuteNonQuery()
                End If

                Reduccion2021 += 1
            Loop While Reduccion2021 <= 1

            ' Reached only after both passes finish, so the panel is hidden only when the whole
            ' save succeeds.
            MessageBox.Show("Datos Creados", "Welnerio")
            pnlGuardar1.Visible = False

        Catch ex As Exception
            ' Any exception ends the save and shows its message. Statements already executed
            ' remain in the database, since no transaction wraps them.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Rounds to the decimals of the current culture's "N" format (commonly two) and makes a 5 in
    ''' the next decimal round up. Double.Parse under the same culture reads back the group
    ''' separators "N" adds. The gap between input and formatted value is measured in thousandths,
    ''' and Convert.ToInt16 rounds it, so 4.9999 still counts as 5. For 2.345 formatted as 2.34 the
    ''' gap is 5 and 0.01 is added, giving 2.35; formatted as 2.35 the gap is -5 and nothing
    ''' changes.
    ''' </summary>
    Private Function RedondeoLegal(ByVal Numero As Double) As Double
        Dim cadena As String
        Dim CalculoFinal As Double
        Dim resultado As Integer
        cadena = Numero.ToString("N")
        CalculoFinal = Double.Parse(cadena)

        resultado = Convert.ToInt16(Numero * 1000 - CalculoFinal * 1000)
        If resultado = 5 Then
            CalculoFinal += 0.01
        End If

        Return CalculoFinal
    End Function

    ''' <summary>
    ''' Builds a SQL fragment of " OR Periodo = 'nT'" terms for the whole quarters a date range
    ''' covers, looking only at months. Each term starts with OR, so the caller must put a condition
    ''' before it. An empty string means no quarter, which is also the result when the start year is
    ''' after the end year.
    ''' </summary>
    Private Function Checktrimestre(ByVal FechaI As DateTime, ByVal fechaF As DateTime) As String
        Dim t1 As Boolean = False
        Dim t2 As Boolean = False
        Dim t3 As Boolean = False
        Dim t4 As Boolean = False

        ' Across years, a gap of more than one year marks all four quarters. The start month marks
        ' the whole quarters from it to the year's end, and the end month marks those from the
        ' year's start to it. Both feed the same four flags, since the quarter labels carry no
        ' year. A start in February and an end in July of the next year give 2T–4T and 1T–2T, so
        ' all four.
        If FechaI.Year < fechaF.Year Then
            If fechaF.Year - FechaI.Year > 1 Then
                t1 = True
                t2 = True
                t3 = True
                t4 = True
            End If
            Select Case FechaI.Month
                Case 1
                    t1 = True
                    t2 = True
                    t3 = True
                    t4 = True
                Case 2, 3, 4
                    t2 = True
                    t3 = True
                    t4 = True
                Case 5, 6, 7
                    t3 = True
                    t4 = True
                Case 8, 9, 10
                    t4 = True
            End Select
            Select Case fechaF.Month
                Case 12
                    t1 = True
                    t2 = True
                    t3 = True
                    t4 = True
                Case 9, 10, 11
                    t1 = True
                    t2 = True
                    t3 = True
                Case 6, 7, 8
                    t1 = True
                    t2 = True
                Case 3, 4, 5
                    t1 = True
            End Select
        ElseIf FechaI.Year = fechaF.Year Then
            ' Within one year, a quarter counts when the start month is no later than its first
            ' month and the end month is at least its last. April to September gives 2T and 3T.
            If FechaI.Month = 1 Then
                If fechaF.Month >= 3 Then
                    t1 = True
                End If
            End If
            If FechaI.Month <= 4 Then
                If fechaF.Month >= 6 Then
                    t2 = True
                End If
            End If
            If FechaI.Month <= 7 Then
                If fechaF.Month >= 9 Then
                    t3 = True
                End If
            End If
            If FechaI.Month <= 10 Then
                If fechaF.Month = 12 Then
                    t4 = True
                End If
            End If
        End If

        Dim resultado As String = ""
        If t1 = True Then
            resultado &= " OR Periodo = '1T'"
        End If
        If t2 = True Then
            resultado &= " OR Periodo = '2T'"
        End If
        If t3 = True Then
            resultado &= " OR Periodo = '3T'"
        End If
        If t4 = True Then
            resultado &= " OR Periodo = '4T'"
        End If
        Return resultado
    End Function

    ''' <summary>
    ''' Closes the save panel without writing anything.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        pnlGuardar1.Visible = False
    End Sub

    ''' <summary>
    ''' Toggles the search grid. Each time it opens, it is resized to 308 × 230 and brought above
    ''' the other controls.
    ''' </summary>
    Private Sub btnCom_Click(sender As Object, e As EventArgs) Handles btnCom.Click
        Try
            If GridBuscar.Visible = True Then
                GridBuscar.Visible = False
            Else
                GridBuscar.Size = New Size(308, 230)
                GridBuscar.Visible = True
                GridBuscar.BringToFront()
            End If
        Catch EX As Exception
            MessageBox.Show(EX.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtEjer_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtEjer.KeyPress
        ' Any error shows its description, and Resume Next carries on with the statement after the
        ' one that failed.
        On Error GoTo Err_txtAño_KeyPress
        ' Enter moves to the period box. Backspace (8) and Delete (127) pass through, and digits
        ' are accepted only while the text is shorter than 4 characters.
        Select Case Asc(e.KeyChar)
            Case 13
                e.Handled = True
                txtPer.Focus()
            Case 127, 8
                e.Handled = False
            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                Else
                    ' The length check ignores selected text, so with four characters present a
                    ' digit is refused even when it would replace a selection.
                    If txtEjer.Text.Length < 4 Then
                        e.Handled = False
                    Else
                        e.Handled = True
                    End If
                End If
        End Select
        Exit Sub

Err_txtAño_KeyPress:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

End Class

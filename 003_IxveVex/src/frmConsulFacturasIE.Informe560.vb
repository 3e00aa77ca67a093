' Builds a printable report from stored liquidation records for the date range typed on the form,
' and shows or hides the save panel. When the report option is checked, the handler turns the
' dates into a year/period SQL filter. That filter is narrowed to a community only when the
' description search finds one. It then reads the liquidation rows, widens them with twelve detail
' slots filled from the matching quota breakdown rows, and passes the coding table and the widened
' table to the report viewer. The shared fields sql, cmd, da and db are reused throughout, and db
' must already be open because commands execute directly on it.
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports APIVerifactu
Imports DataDis
Partial Public Class frmConsulFacturasIE
    Inherits System.Windows.Forms.Form

    Private Sub rb560_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb560.CheckedChanged
        ' Returns at once while limpieza is set, so no report is built while that flag is on.
        If limpieza Then Return
        Try
        If rb560.Checked Then
            ' Both dates must parse. On failure the print panel is closed, focus goes to the start
            ' date and nothing is queried.
            If Not Date.TryParse(TxtDesde.Text, Nothing) Or Not Date.TryParse(TxtHasta.Text, Nothing) Then
                MessageBox.Show("Debe especificar el intervalo de fechas para imprimir los informes")
                QuitarPanelImprimir()
                TxtDesde.Focus()
                Exit Sub
            End If
            Dim BetweenTrimestre As String = ""
            Dim dDia1 As Date = Date.Parse(TxtDesde.Text)
            Dim dDia2 As Date = Date.Parse(TxtHasta.Text)

            ' A quarter clause from Checktrimestre is added only when the end date is at least two
            ' months after the start. For example, 1 Jan to 28 Feb is short of 1 Mar and gets no
            ' clause, while 1 Jan to 31 Mar gets one. The text is appended inside the
            ' parenthesised period condition below.
            If Not dDia2 < dDia1.AddMonths(2) Then BetweenTrimestre = Checktrimestre(dDia1, dDia2)


            Dim EjerA As Integer = dDia1.Year
            Dim Ejerb As Integer = dDia2.Year
            Dim periodoA As Integer = dDia1.Month
            Dim PeriodoB As Integer = dDia2.Month
            ' Single quotes are doubled and wildcard characters bracketed so the text cannot break
            ' the DataTable.Select expression. The asterisks make this a substring match.
            Dim sel As String = "Descripcion LIKE '*" & EscaparLike(TxtCom.Text) & "*'"
            ' Matching rows are copied into a clone of dtBuscar so that the first match can be
            ' read by index.
            Dim dr() As DataRow = dtBuscar.Select(sel)
            Dim dt1 As New DataTable
            dt1 = dtBuscar.Clone
            For Each dr1 As DataRow In dr
                dt1.ImportRow(dr1)
            Next
            Dim filtrocomunidad As String = ""
            Dim codigoComunidad As Object = Nothing
            ' With no match, the community and reduction conditions are left out entirely, so
            ' every community is reported. With several matches, only the first code is used. The
            ' checkbox is inlined as 1 or 0 into both queries that reuse this fragment.
            If dt1.Rows.Count > 0 Then
                codigoComunidad = dt1.Rows(0).Item("cODIGO")
                filtrocomunidad = " AND COMUNIDAD=@Comunidad AND ReduccionRD2021 = " & IIf(chkReducido05.Checked, 1, 0) & " "
            End If
            ' Periods are compared as two-digit strings, and the zero padding keeps '02' below
            ' '11'. The lower period bound applies only in the first year and the upper bound only
            ' in the last. For 15 Nov 2023 to 20 Feb 2024, a 2023 row needs Periodo >= '11', a
            ' 2024 row needs Periodo <= '02', and any period of a year in between passes.
            Dim filtro As String = " WHERE Ejercicio >= " & EjerA & " And Ejercicio <= " & Ejerb & " AND ((Ejercicio > " & EjerA & " OR Periodo>= '" & periodoA.ToString("00") & "') AND (Ejercicio < " & Ejerb & " OR Periodo <='" & PeriodoB.ToString("00") & "')" & BetweenTrimestre & ") " & filtrocomunidad

            ' Obtenemos el primer registro 
            Dim dTCabeceraF01 As New DataTable
            ' The whole coding table is loaded. Its first row later supplies the NoIncluirExentos
            ' setting.
            sql = "SELECT * FROM IECodificaciones"
            cmd = New SqlCommand(sql, db)
            da = New SqlDataAdapter(cmd)
            da.Fill(dTCabeceraF01)
            dTCabeceraF01.TableName = "IECodificaciones"

            ' The scratch table is dropped if present and recreated, so each run starts from an
            ' empty tmpCR560 keyed by company, year and period.
            If ExisteTabla("tmpCR560") Then
                sql = "DROP TABLE tmpCR560"
                cmd = New SqlCommand(sql, db)
                cmd.ExecuteNonQuery()
            End If

            sql = "create table tmpCR560 (Empresa Int, NRC nvarchar(30), Ejercicio int, Periodo nvarchar(2),[BaseImponible1] float,[Reducciones2] float,BaseLiquidable3 float,[TipoImpositivo4] float,[CuotaIntegra5] float,BaseImponible6UI float,[BaseImponible6OU] float,[TipoImpositivo7UI] float,TipoImpositivo7OU float,CuotaIntegra8UI float,CuotaIntegra8OU float,CuotaIntegraTotal9 float,ImporteIngresado float,DCIE1 nvarchar(50),DConcepto1 nvarchar(50),DTarifa1 nvarchar(50),DCantidad1 float,DBaseImponible1 float,DBaseLiquidable1 float,DCuota1 float ,DCIE2 nvarchar(50),DConcepto2 nvarchar(50),DTarifa2 nvarchar(50),DCantidad2 float,DBaseImponible2 float,DBaseLiquidable2 float,DCuota2 float ,DCIE3 nvarchar(50),DConcepto3 nvarchar(50),DTarifa3 nvarchar(50),DCantidad3 float,DBaseImponible3 float,DBaseLiquidable3 float,DCuota3 float ,DCIE4 nvarchar(50),DConcepto4 nvarchar(50),DTarifa4 nvarchar(50),DCantidad4 float,DBaseImponible4 float,DBaseLiquidable4 float,DCuota4 float ,DCIE5 nvarchar(50),DConcepto5 nvarchar(50),DTarifa5 nvarchar(50),DCantidad5 float,DBaseImponible5 float,DBaseLiquidable5 float,DCuota5 float ,DCIE6 nvarchar(50),DConcepto6 nvarchar(50),DTarifa6 nvarchar(50),DCantidad6 float,DBaseImponible6 float,DBaseLiquidable6 float,DCuota6 float ,DCIE7 nvarchar(50),DConcepto7 nvarchar(50),DTarifa7 nvarchar(50),DCantidad7 float,DBaseImponible7 float,DBaseLiquidable7 float,DCuota7 float ,DCIE8 nvarchar(50),DConcepto8 nvarchar(50),DTarifa8 nvarchar(50),DCantidad8 float,DBaseImponible8 float,DBaseLiquidable8 float,DCuota8 float ,DCIE9 nvarchar(50),DConcepto9 nvarchar(50),DTarifa9 nvarchar(50),DCantidad9 float,DBaseImponible9 float,DBaseLiquidable9 float,DCuota9 float ,DCIE10 nvarchar(50),DConcepto10 nvarchar(50),DTarifa10 nvarchar(50),DCantidad10 float,DBaseImponible10 float,DBaseLiquidable10 float,DCuota10 float ,DCIE11 nvarchar(50),DConcepto11 nvarchar(50),DTarifa11 nvarchar(50),DCantidad11 float,DBaseImponible11 float,DBaseLiquidable11 float,DCuota11 float ,DCIE12 nvarchar(50),DConcepto12 nvarchar(50),DTarifa12 nvarchar(50),DCantidad12 float,DBaseImponible12 float,DBaseLiquidable12 float,DCuota12 float ,CONSTRAINT PK_id PRIMARY KEY(Empresa,Ejercicio,Periodo))"
            cmd = New SqlCommand(sql, db)
            cmd.ExecuteNonQuery()

            Dim enc01 As Boolean = False
            Dim enc02 As Boolean = False
            Dim enc03 As Boolean = False


            Dim i As Long

            Dim dtLiquidaciones560 As New DataTable
            ' Columns whose names contain dots are aliased to plain names that match tmpCR560 and
            ' the later arithmetic on BaseImponible1, Reducciones2 and BaseLiquidable3.
            sql = "SELECT NRC, Ejercicio, Periodo, [BaseImponible5.1] AS BaseImponible1, [Reducciones5.2] AS Reducciones2 ,[BaseLiquidable5.3] as BaseLiquidable3,[TipoImpositivo5.4] AS TipoImpositivo4,[CuotaIntegra5.5] AS CuotaIntegra5,[BaseImponible5.6UI] as BaseImponible6UI,[BaseImponible5.6OU] AS BaseImponible6OU,[TipoImpositivo5.7UI] AS TipoImpositivo7UI,[TipoImpositivo5.7OU] as TipoImpositivo7OU,[CuotaIntegra5.8UI] as CuotaIntegra8UI,[CuotaIntegra5.8OU] as Cuotaintegra8OU,[CuotaIntegraTotal5.9] as CuotaIntegraTotal9,ImporteIngresado FROM IELiquidaciones " & filtro
            cmd = New SqlCommand(sql, db)
            ' @Comunidad is bound only when a community was found, which is exactly when filtro
            ' refers to it.
            If codigoComunidad IsNot Nothing Then cmd.Parameters.AddWithValue("@Comunidad", codigoComunidad)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtLiquidaciones560)

            ' Twelve slots of seven columns each, numbered 1 to 12, hold the breakdown lines of
            ' each liquidation in one flat row for the report.
            For i = 1 To 12
                dtLiquidaciones560.Columns.Add("DCIE" & i, Type.GetType("System.String"))
                dtLiquidaciones560.Columns.Add("DConcepto" & i, Type.GetType("System.String"))
                dtLiquidaciones560.Columns.Add("DTarifa" & i, Type.GetType("System.String"))
                dtLiquidaciones560.Columns.Add("DCantidad" & i, Type.GetType("System.Double"))
                dtLiquidaciones560.Columns.Add("DBaseImponible" & i, Type.GetType("System.Double"))
                dtLiquidaciones560.Columns.Add("DBaseLiquidable" & i, Type.GetType("System.Double"))
                dtLiquidaciones560.Columns.Add("DCuota" & i, Type.GetType("System.Double"))
            Next


            Dim j As Long

            For i = 0 To dtLiquidaciones560.Rows.Count - 1
                ' TOP 12 caps the breakdown rows at the number of slot groups, so contador + 1
                ' never exceeds 12. With no ORDER BY, slot order follows whatever order the server
                ' returns.
                Dim cmd As New SqlCommand("Select top 12 * from IeDesgloseCuotas where empresa=@Empresa and Ejercicio=@Ejercicio and Periodo=@Periodo " & filtrocomunidad, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                cmd.Parameters.Add("@Ejercicio", SqlDbType.Int).Value = dtLiquidaciones560.Rows(i)("Ejercicio").ToString
                cmd.Parameters.Add("@Periodo", SqlDbType.NVarChar).Value = dtLiquidaciones560.Rows(i)("Periodo").ToString
                If codigoComunidad IsNot Nothing Then cmd.Parameters.AddWithValue("@Comunidad", codigoComunidad)
                Dim dta As New SqlDataAdapter(cmd)
                Dim dt As New DataTable
                dta.Fill(dt)

                Dim contador As Integer = 0
                For j = 0 To dt.Rows.Count - 1

                    Dim agregar = True
                    'Cuando es distinto de NULL
                    If Not dtCabeceraF01.Rows(0)("NoIncluirExentos") Is DBNull.Value Then
                        ' Exempt lines (Concepto 'E') are marked for exclusion only when the first
                        ' coding row has NoIncluirExentos = 'S'.
                        If dtCabeceraF01.Rows(0)("NoIncluirExentos") = "S" Then
                            If dt.Rows(j).Item("Concepto") = "E" Then agregar = False
                        End If
                    End If

                    ' Identifying columns are filled for every line, excluded or not, and contador
                    ' advances for each one, so slot n always holds the n-th returned line.
                    dtLiquidaciones560.Rows(i)("DCIE" & contador + 1) = dt.Rows(j).Item("CIE")
                    dtLiquidaciones560.Rows(i)("DConcepto" & contador + 1) = dt.Rows(j).Item("Concepto")
                    dtLiquidaciones560.Rows(i)("DTarifa" & contador + 1) = dt.Rows(j).Item("Tarifa")
                    dtLiquidaciones560.Rows(i)("DCantidad" & contador + 1) = dt.Rows(j).Item("Cantidad")

                    If agregar Then
                        dtLiquidaciones560.Rows(i)("DBaseImponible" & contador + 1) = dt.Rows(j).Item("BaseImponible")
                        dtLiquidaciones560.Rows(i)("DBaseLiquidable" & contador + 1) = dt.Rows(j).Item("BaseLiquidable")
                        dtLiquidaciones560.Rows(i)("DCuota" & contador + 1) = dt.Rows(j).Item("Cuota")
                    Else
                        ' For an excluded line the amount slots stay empty and its base is removed
                        ' from the totals instead. For example, BaseImponible1 1000, an excluded
                        ' base of 200 and BaseLiquidable3 700 give BaseImponible1 800 and
                        ' Reducciones2 100. A zero base leaves the totals untouched.
                        If dt.Rows(j).Item("BaseImponible") <> 0 Then
                            dtLiquidaciones560.Rows(i)("BaseImponible1") -= dt.Rows(j).Item("BaseImponible")
                            dtLiquidaciones560.Rows(i)("Reducciones2") = dtLiquidaciones560.Rows(i)("BaseImponible1") - dtLiquidaciones560.Rows(i)("BaseLiquidable3")
                        End If
                    End If

                    contador += 1
                Next
            Next

            ' The table names set here are the names under which the report receives the two
            ' tables.
            dtLiquidaciones560.TableName = "tmpCR560"

            Dim dsCriteriosAgrupacion As New DataSet
            dsCriteriosAgrupacion.Tables.Add(dTCabeceraF01)
            dsCriteriosAgrupacion.Tables.Add(dtLiquidaciones560)
            ' The previous report is kept until the new one is assigned, then closed and disposed.
            ' This way the viewer never points at a disposed document.
            Dim crAnterior As ReportDocument = TryCast(crv.ReportSource, ReportDocument)
            Dim crForm As New crConsulFacturas560
            crForm.SetDataSource(dsCriteriosAgrupacion)
            crv.ReportSource = crForm
            If crAnterior IsNot Nothing Then
                crAnterior.Close()
                crAnterior.Dispose()
            End If
            crv.Visible = True
            crv.BringToFront()

        Else
            Exit Sub
        End If
        ' The print panel is closed only after a report was shown; an unchecked option exits
        ' earlier.
        QuitarPanelImprimir()
        Catch ex As Exception
            ' Any failure while querying or building the report is shown as a message instead of
            ' being propagated.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Hides a visible save panel; otherwise resizes it, brings it to the front and moves focus to
    ''' the year box.
    ''' </summary>
    Private Sub Guardar_Click(sender As System.Object, e As System.EventArgs) Handles Guardar.Click
        If pnlGuardar1.Visible = True Then
            pnlGuardar1.Visible = False
        Else
            pnlGuardar1.Size = New Size(493, 259)
            pnlGuardar1.Visible = True
            pnlGuardar1.BringToFront()
            txtEjer.Focus()
        End If
    End Sub
End Class

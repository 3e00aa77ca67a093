Imports System.IO.StreamWriter
Imports System.Data.SqlClient
Imports System.Object
Imports System.Math
Imports System.Data.Sql
Imports System.Text
Imports System
Imports System.IO

Partial Public Class frmConsulFacturasIE
    Inherits System.Windows.Forms.Form

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The single Try spans the whole handler. Any failure, such as Date.Parse rejecting the
        ' text in a date box or a SQL error, ends in the message box at the bottom instead of
        ' crashing the form.
        Try
            ' Choosing Cancel leaves before validation or any database work, so nothing is queried
            ' or written.
            If MessageBox.Show("¿Desea crear ahora el fichero txt para el modelo 560?", "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Cancel Then Exit Sub
            ' Only emptiness is checked here. Text that cannot be parsed as a date throws later at
            ' Date.Parse and reaches the outer Catch.
            If TxtDesde.Text = "" Then
                MessageBox.Show("Debe seleccionar una Fecha Inicial")
                Exit Sub

            End If
            If TxtHasta.Text = "" Then
                MessageBox.Show("Debe seleccionar una Fecha Final")
                Exit Sub

            End If
            Dim CadCom As String = ""
            Dim CadIE As String = ""
            ' The community filter is added only when the box has text. The @CodigoComunidad
            ' parameter is still added below, but the query refers to it only when CadCom is
            ' appended.
            If TxtCom.Text <> "" Then
                CadCom = " AND IEF.Comunidad=@CodigoComunidad"
            End If
            ' With RbEx checked, only rows with a stored annex remain, so the CASE that defaults
            ' empty annexes to SBFI or SBFO never applies.
            If RbEx.Checked = True Then
                CadIE = " and isnull(IEF.Anexo,'')<>''"
            End If
            If ChkExcluir.Checked = True Then
                ' Drops every row that meets the same "minimum" predicate used to split
                ' CuotaIntegra from CuotaIntegraMinima. With this box checked, CuotaIntegraMinima
                ' therefore sums to 0 in every group. Example: minimoie null counts as 0.5, so
                ' 2000 kWh gives 0.5*2000/1000 = 1.00, and an importeie of 1.00 makes the row
                ' excluded.
                CadIE = CadIE & " and not (IEF.Porcentaje = 0.5 And IEF.porcentajeFactura <> 0.5 And IEF.porcentajeFactura <> 0 and (IEF.PorcentajeExencion=0 or round((case isnull(abonados.minimoie,0) when 0 then 0.5 else abonados.minimoie end)*iEF.kwh/1000,2)=round(isnull(ief.importeie,0),2)))"
            End If
            ' Groups by the company's four territory CIE codes, the annex (empty annex becomes
            ' SBFI when minimoie is 0.5, else SBFO), DNI, CIE, tension ('A' when Tarifa > 3) and
            ' Rectificativa. Each invoice row adds its rounded BaseIE to exactly one of
            ' CuotaIntegra or CuotaIntegraMinima. Their total can differ from BaseImponible, which
            ' rounds the sum instead: two rows of 0.004 give cuotas of 0 but a BaseImponible of
            ' 0.01.
            Dim SqlFacturas As String = "Select isnull(Empresa.CieNavarra,'') as CIENavarra,isnull(Empresa.CieAlava,'') as CieAlava,isnull(Empresa.CIEGuipuzcoa,'') as CieGuipuzcoa,isnull(Empresa.CIEvizcaya,'') as CIEBizcaya,(case isnull(IEF.Anexo,'') when '' then (Case isnull(abonados.minimoie,0) when 0.5 then 'SBFI' else 'SBFO' end) else IEF.Anexo end) as Anexo,IEF.DNI,IEF.CIE,(case when IEF.Tarifa >3 then 'A' else '' end) as Tension,IEF.Rectificativa as Motivo,round(sum(IEF.BaseIE),2) as BaseImponible,round(sum(IEF.ImporteIE),2) as ImporteReduccion,round(sum(IEF.BaseLiquidable),2) as BaseLiquidable,round(sum(ief.kwh),3) as Cantidad,IECodificaciones.cie as CIE1, sum(CASE WHEN IEF.Porcentaje = 0.5 AND IEF.porcentajeFactura <> 0.5 AND IEF.porcentajeFactura <> 0 AND (IEF.PorcentajeExencion = 0 OR ROUND(CASE WHEN ISNULL(abonados.minimoie, 0) = 0 THEN 0.5 ELSE abonados.minimoie END * IEF.kwh / 1000, 2) = ROUND(ISNULL(IEF.importeie, 0), 2)) THEN 0  ELSE round(IEF.BaseIE,2)  END) AS CuotaIntegra, sum(CASE WHEN IEF.Porcentaje = 0.5 AND IEF.porcentajeFactura <> 0.5 AND IEF.porcentajeFactura <> 0 AND (IEF.PorcentajeExencion = 0 OR ROUND(CASE WHEN ISNULL(abonados.minimoie, 0) = 0 THEN 0.5 ELSE abonados.minimoie END * IEF.kwh / 1000, 2) = ROUND(ISNULL(IEF.importeie, 0), 2)) THEN round(IEF.BaseIE,2)  ELSE 0  END) AS CuotaIntegraMinima  from IEFacturas IEF left join abonados on IeF.empresa=Abonados.empresa and IEF.cliente=Abonados.codabonado left join IECodificaciones on IEF.empresa=IeCodificaciones.empresa left join empresa on ief.empresa=empresa.codigoempresa   WHERE IEF.Empresa=@Empresa  AND IEF.FechaFactura >= @FechaInicial AND IEF.FechaFactura<=@FechaFinal" & CadCom & CadIE & " group by isnull(Empresa.CieNavarra,'') ,isnull(Empresa.CieAlava,'') ,isnull(Empresa.CIEGuipuzcoa,'') ,isnull(Empresa.CIEvizcaya,''),(case isnull(IEF.Anexo,'') when '' then (Case isnull(abonados.minimoie,0) when 0.5 then 'SBFI' else 'SBFO' end) else IEF.Anexo end),IEF.Dni,IEF.Cie,(Case When IEF.Tarifa >3 Then 'A' else '' end) ,IEF.Rectificativa,IECodificaciones.cie "

            Dim cmdFacturas As New SqlCommand(SqlFacturas, db)
            cmdFacturas.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            ' Both bounds are parsed with the current culture and compared inclusively against
            ' FechaFactura.
            cmdFacturas.Parameters.Add("@FechaInicial", SqlDbType.DateTime).Value = Date.Parse(TxtDesde.Text)
            cmdFacturas.Parameters.Add("@FechaFinal", SqlDbType.DateTime).Value = Date.Parse(TxtHasta.Text)
            cmdFacturas.Parameters.Add("@CodigoComunidad", SqlDbType.Int).Value = CodCom
            Dim daFacturas As New SqlDataAdapter(cmdFacturas)
            Dim dt As New DataTable
            daFacturas.Fill(dt)
            'Comprobamos que se puede grabar la liquidacion o no
            Dim trimestresel As String = ""
            Dim desde As Date = Date.Parse(TxtDesde.Text)
            Dim hasta As Date = Date.Parse(TxtHasta.Text)
            ' Checktrimestre is consulted only when the range spans at least two months. Example:
            ' from the 1st of January to the 31st of March calls it, because the end is not before
            ' the 1st of March. A range ending in late February does not, and trimestresel stays
            ' empty.
            If hasta >= desde.AddMonths(2) Then trimestresel = Checktrimestre(desde, hasta)
            Dim añod As Integer = desde.Year
            Dim añoh As Integer = hasta.Year
            Dim mesd As Integer = desde.Month
            Dim mesh As Integer = hasta.Month

            ' Looks up the community whose description contains the typed text. The escaped text
            ' sits between DataTable LIKE wildcards.
            Dim sel As String = "Descripcion Like '*" & EscaparLike(TxtCom.Text) & "*'"
            Dim filas() As DataRow = dtBuscar.Select(sel)
            Dim dtBus As New DataTable
            ' Clone copies only the schema, and ImportRow then copies each matched row into it.
            dtBus = dtBuscar.Clone
            For Each row1 As DataRow In filas
                dtBus.ImportRow(row1)
            Next
            Dim agrupado As String = ""
            ' Only the first matched row's code is used. The checkbox maps to 1 or 0 for
            ' ReduccionRD2021. When nothing matches, the liquidation lookup has no community or
            ' reduction restriction at all.
            If dtBus.Rows.Count > 0 Then agrupado = " AND COMUNIDAD=" & dtBus.Rows(0).Item("cODIGO") & " AND ReduccionRD2021 = " & IIf(ChkReducido05Csv.Checked = True, 1, 0) & " "
            ' Periodo is compared as text, so months are zero-padded: '02' <= '10' holds, while
            ' '2' <= '10' would not. The start month bounds only the first year and the end month
            ' only the last. trimestresel is placed inside the parenthesis so it joins the month test.
            Dim sqlext As String = " WHERE Ejercicio >= " & añod & " And Ejercicio <= " & añoh & " AND ((Ejercicio > " & añod & " OR Periodo>= '" & mesd.ToString("00") & "') AND (Ejercicio < " & añoh & " OR Periodo <='" & mesh.ToString("00") & "')" & trimestresel & ") " & agrupado
            Dim dtliq As New DataTable
            ' Only the number of rows returned matters; the NRC values themselves are not read.
            sql = "SELECT NRC FROM IELiquidaciones " & sqlext
            cmd = New SqlClient.SqlCommand(sql, db)
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtliq)
            ' Exiting here happens before Kill, so a CSV left by an earlier run stays untouched.
            If dtliq.Rows.Count = 0 Then
                MessageBox.Show("No ha grabado la liquidación")
                Exit Sub
            End If

            Dim ES_NAVARRA As Boolean = False
            Dim ES_ALAVA As Boolean = False
            ' Bizkaia is the default and is cleared by any match. Only ES_CANARIAS and ES_ALAVA
            ' change the output; the Navarra, Gipuzkoa and default cases all use the last layout.
            Dim ES_BIZKAIA As Boolean = True
            Dim ES_GIPUZKOA As Boolean = False
            Dim ES_CANARIAS As Boolean = False
            If dt.Rows.Count > 0 Then
                ' Only the first row is examined, so every line of the file uses one layout. The
                ' checks run in order, and the first equal code wins; a match on the Bizcaya code
                ' sets ES_CANARIAS.
                If dt.Rows(0).Item("CIE1") = dt.Rows(0).Item("CIENavarra") Then
                    ES_NAVARRA = True
                    ES_BIZKAIA = False
                ElseIf dt.Rows(0).Item("CIE1") = dt.Rows(0).Item("CIEAlava") Then
                    ES_ALAVA = True
                    ES_BIZKAIA = False
                ElseIf dt.Rows(0).Item("CIE1") = dt.Rows(0).Item("CIEGuipuzcoa") Then
                    ES_GIPUZKOA = True
                    ES_BIZKAIA = False
                ElseIf dt.Rows(0).Item("CIE1") = dt.Rows(0).Item("CIEBizcaya") Then
                    ES_CANARIAS = True
                    ES_BIZKAIA = False
                End If
            End If
            ' An empty invoice result produces no file, but it is reached only when a liquidation
            ' was found above.
            If dt.Rows.Count = 0 Then
                MessageBox.Show("No hay registros que exportar.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                Dim sOutput As Stream = Nothing
                Dim fichero As StreamWriter = Nothing

                Dim LineaCab As String = ""


                LineaCab = "RegimenFiscal;CIE;BaseImponible;ImporteReduccion;BaseLiquidable;Cantidad;DestinatarioNIF;DestinatarioCIE;Tension;Motivo"


                ' The file sits under AppPath(True) with a fixed name, so every export replaces
                ' the previous one.
                Dim nombre As String = AppPath(True) + "Modelo560.csv"
                Try
                    ' Errors from Kill are ignored, which covers the case where the file does not
                    ' exist yet.
                    Kill(nombre)
                Catch ex As Exception

                End Try
                Try

                    ' If the old file could not be removed because it is open, File.Create fails
                    ' here and the export stops with a message.
                    sOutput = File.Create(nombre)
                Catch ex As Exception
                    MessageBox.Show("No se puede sobrescribir el fichero ya que está abierto.", "Welnerio")
                    Exit Sub
                End Try
                ' ASCII encoding writes any non-ASCII character, such as an accented letter, as
                ' '?'.
                fichero = New StreamWriter(sOutput, System.Text.Encoding.ASCII)
                Try

                ' Now write all the rows.

                For n As Int64 = 0 To dt.Rows.Count - 1
                    Dim sqlANX As String = "Select Porcentaje  from IeActividades    WHERE Empresa=@Empresa  AND Anexo = @Anexo and isnull(porcentaje,0)<>0 and isnull(porcentaje,0)<>100 "
                    Dim cmdANX As New SqlCommand(sqlANX, db)
                    cmdANX.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    cmdANX.Parameters.Add("@Anexo", SqlDbType.NVarChar).Value = dt.Rows(n).Item("Anexo")
                    Dim daANX As New SqlDataAdapter(cmdANX)
                    Dim dtANX As New DataTable
                    daANX.Fill(dtANX)
                    ' Every line has the fields annex; CIE1 of the first row; base (preceded by a
                    ' space); reduction; liquidable base; quantity; DNI; CIE; tension; motivo;
                    ' followed by two cuota fields. Numbers take the current culture's decimal
                    ' separator.
                    If ES_CANARIAS = True Then

                        Select Case dt.Rows(n).Item("Anexo")
                            Case "94.1", "94.2", "94.3", "94.4", "94.5", "94.6", "94.7", "94.8", "94.9", "94.1"

                                ' The reduction is computed as BaseImponible minus BaseLiquidable
                                ' rather than taken from ImporteReduccion: a base of 150 and a
                                ' liquidable base of 120 write 30. For the 94.x annexes,
                                ' CuotaIntegra is left empty and the last field is a literal 0.
                                fichero.WriteLine(dt.Rows(n).Item("Anexo") & ";" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";" & dt.Rows(n).Item("DNI").ToString & ";" & dt.Rows(n).Item("CIE").ToString & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";;0")

                            Case "98.1A", "98.1B", "98.1C", "98.1D"
                                ' These annexes write CuotaIntegra and a fixed 0 for the minimum
                                ' cuota.
                                fichero.WriteLine(dt.Rows(n).Item("Anexo") & ";" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";" & dt.Rows(n).Item("DNI").ToString & ";" & dt.Rows(n).Item("CIE").ToString & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";" & dt.Rows(n).Item("CuotaIntegra") & ";0")
                            Case "98.1E", "98.1F"
                                ' These annexes write both CuotaIntegra and CuotaIntegraMinima.
                                fichero.WriteLine(dt.Rows(n).Item("Anexo") & ";" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";" & dt.Rows(n).Item("DNI").ToString & ";" & dt.Rows(n).Item("CIE").ToString & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";" & dt.Rows(n).Item("CuotaIntegra") & ";" & dt.Rows(n).Item("CuotaIntegraMinima"))
                            Case "98.2", "98.3"

                                ' These annexes leave CuotaIntegra empty and write only
                                ' CuotaIntegraMinima.
                                fichero.WriteLine(dt.Rows(n).Item("Anexo") & ";" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";" & dt.Rows(n).Item("DNI").ToString & ";" & dt.Rows(n).Item("CIE").ToString & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";;" & dt.Rows(n).Item("CuotaIntegraMinima"))
                            Case "SBFI", "SBFO"
                                ' In this layout, the default groups are relabelled SBFUI and
                                ' SBFOU. DNI and CIE are written empty, while tension is kept.
                                If dt.Rows(n).Item("Anexo") = "SBFI" Then
                                    fichero.WriteLine("SBFUI;" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";;" & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";" & dt.Rows(n).Item("CuotaIntegra") & ";" & dt.Rows(n).Item("CuotaIntegraMinima"))

                                Else
                                    fichero.WriteLine("SBFOU;" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";;" & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";" & dt.Rows(n).Item("CuotaIntegra") & ";" & dt.Rows(n).Item("CuotaIntegraMinima"))

                                End If

                            Case Else
                                ' Any other annex writes both cuota fields, the same as 98.1E and
                                ' 98.1F.
                                fichero.WriteLine(dt.Rows(n).Item("Anexo") & ";" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";" & dt.Rows(n).Item("DNI").ToString & ";" & dt.Rows(n).Item("CIE").ToString & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";" & dt.Rows(n).Item("CuotaIntegra") & ";" & dt.Rows(n).Item("CuotaIntegraMinima"))

                        End Select
                    ElseIf ES_ALAVA = True Then
                        ' This layout matches the one above except for the labels given to the
                        ' default SBFI and SBFO groups.
                        Select Case dt.Rows(n).Item("Anexo")
                            Case "94.1", "94.2", "94.3", "94.4", "94.5", "94.6", "94.7", "94.8", "94.9", "94.1"

                                fichero.WriteLine(dt.Rows(n).Item("Anexo") & ";" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";" & dt.Rows(n).Item("DNI").ToString & ";" & dt.Rows(n).Item("CIE").ToString & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";;0")

                            Case "98.1A", "98.1B", "98.1C", "98.1D"


                                fichero.WriteLine(dt.Rows(n).Item("Anexo") & ";" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";" & dt.Rows(n).Item("DNI").ToString & ";" & dt.Rows(n).Item("CIE").ToString & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";" & dt.Rows(n).Item("CuotaIntegra") & ";0")
                            Case "98.1E", "98.1F"
                                fichero.WriteLine(dt.Rows(n).Item("Anexo") & ";" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";" & dt.Rows(n).Item("DNI").ToString & ";" & dt.Rows(n).Item("CIE").ToString & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";" & dt.Rows(n).Item("CuotaIntegra") & ";" & dt.Rows(n).Item("CuotaIntegraMinima"))
                            Case "98.2", "98.3"
                                fichero.WriteLine(dt.Rows(n).Item("Anexo") & ";" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";" & dt.Rows(n).Item("DNI").ToString & ";" & dt.Rows(n).Item("CIE").ToString & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";;" & dt.Rows(n).Item("CuotaIntegraMinima"))
                            Case "SBFI", "SBFO"
                                If dt.Rows(n).Item("Anexo") = "SBFI" Then

                                    ' Alava labels the default groups SBI and SBO, again with DNI
                                    ' and CIE left empty and tension kept.
                                    fichero.WriteLine("SBI;" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";;" & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";" & dt.Rows(n).Item("CuotaIntegra") & ";" & dt.Rows(n).Item("CuotaIntegraMinima"))
                                Else
                                    fichero.WriteLine("SBO;" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";;" & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";" & dt.Rows(n).Item("CuotaIntegra") & ";" & dt.Rows(n).Item("CuotaIntegraMinima"))

                                End If

                            Case Else
                                fichero.WriteLine(dt.Rows(n).Item("Anexo") & ";" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";" & dt.Rows(n).Item("DNI").ToString & ";" & dt.Rows(n).Item("CIE").ToString & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";" & dt.Rows(n).Item("CuotaIntegra") & ";" & dt.Rows(n).Item("CuotaIntegraMinima"))

                        End Select
                    Else
                        ' This layout covers the Navarra, Gipuzkoa and default Bizkaia flags.
                        Select Case dt.Rows(n).Item("Anexo")
                            Case "94.1", "94.2", "94.3", "94.4", "94.5", "94.6", "94.7", "94.8", "94.9", "94.1"

                                fichero.WriteLine(dt.Rows(n).Item("Anexo") & ";" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";" & dt.Rows(n).Item("DNI").ToString & ";" & dt.Rows(n).Item("CIE").ToString & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";;0")

                            Case "98.1A", "98.1B", "98.1C", "98.1D"
                                fichero.WriteLine(dt.Rows(n).Item("Anexo") & ";" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";" & dt.Rows(n).Item("DNI").ToString & ";" & dt.Rows(n).Item("CIE").ToString & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";" & dt.Rows(n).Item("CuotaIntegra") & ";0")
                            Case "98.1E", "98.1F"
                                fichero.WriteLine(dt.Rows(n).Item("Anexo") & ";" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";" & dt.Rows(n).Item("DNI").ToString & ";" & dt.Rows(n).Item("CIE").ToString & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";" & dt.Rows(n).Item("CuotaIntegra") & ";" & dt.Rows(n).Item("CuotaIntegraMinima"))
                            Case "98.2", "98.3"
                                fichero.WriteLine(dt.Rows(n).Item("Anexo") & ";" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";" & dt.Rows(n).Item("DNI").ToString & ";" & dt.Rows(n).Item("CIE").ToString & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";;" & dt.Rows(n).Item("CuotaIntegraMinima"))
                            Case "SBFI", "SBFO"
                                ' Here the default groups keep their annex code. The ";;" pairs
                                ' leave DNI, CIE and tension all empty before Motivo.
                                fichero.WriteLine(dt.Rows(n).Item("Anexo") & ";" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";;" & ";;" & dt.Rows(n).Item("Motivo") & ";" & dt.Rows(n).Item("CuotaIntegra") & ";" & dt.Rows(n).Item("CuotaIntegraMinima"))
                            Case Else
                                fichero.WriteLine(dt.Rows(n).Item("Anexo") & ";" & dt.Rows(0).Item("CIE1") & "; " & dt.Rows(n).Item("BaseImponible") & ";" & (dt.Rows(n).Item("BaseImponible") - dt.Rows(n).Item("BaseLiquidable")) & ";" & dt.Rows(n).Item("BaseLiquidable") & ";" & dt.Rows(n).Item("Cantidad") & ";" & dt.Rows(n).Item("DNI").ToString & ";" & dt.Rows(n).Item("CIE").ToString & ";" & dt.Rows(n).Item("Tension").ToString & ";" & dt.Rows(n).Item("Motivo") & ";" & dt.Rows(n).Item("CuotaIntegra") & ";" & dt.Rows(n).Item("CuotaIntegraMinima"))

                        End Select

                    End If
                Next

                Finally
                ' Closing in Finally flushes the buffered lines even when a write throws. Closing
                ' the stream afterwards repeats a close that the writer has already done.
                fichero.Close()

                sOutput.Close()
                End Try

                ' The message is shown only when the loop finishes. If the loop throws, the
                ' Finally closes a partially written file and the outer Catch reports the error
                ' instead.
                MessageBox.Show("Fichero Generado")

            End If


        Catch ex As Exception
            ' Only the exception text is shown, and the handler returns without retrying or
            ' rolling anything back.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

End Class

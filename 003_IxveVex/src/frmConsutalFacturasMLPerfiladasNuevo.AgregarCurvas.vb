' Adds hourly load-curve readings for the month chosen in cmbMes and txtAño into daily aggregate
' rows of ConsumosPerfiladosREE, keyed by company, aggregation code, year, month and day. Readings
' come from TCURVAS (non-TG telemetry) and CCH_FACT (TG telemetry) over dbTM. Each reading's
' client is checked in consumosclientesREE over db to decide whether it qualifies and to build its
' aggregation code through ObtenerAgregacionREE. The reading's hour picks which of the hourly
' columns receives its values. The Barra progress bar follows each pass, and runtime errors are
' shown in a message box without stopping the run.
Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid
Imports ClosedXML
Imports ClosedXML.Excel
Imports Ionic.Zip
Imports WinSCP
Partial Public Class frmConsutalFacturasMLPerfiladasNuevo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs two passes that share the same per-row processing and differ only in the curve query.
    ''' Pass 1 reads the month itself and pass 2 reads the 00:00 readings of the first day of the
    ''' following month.
    ''' </summary>
    Private Sub AgregarCurvas()
        ' Any runtime error shows a message box, and then Resume Next continues at the statement
        ' after the one that failed. A bad row or a failed update therefore does not stop the
        ' loop.
        On Error GoTo Salir

        Dim fec_ini, fec_fin, fec_19 As Date
        Dim dia As Integer
        Dim Hora_txt As String
        Dim CodigoAgregacion As String
        Dim By1, By2, By5 As DataTable
        Dim cmd As SqlCommand
        Dim Ad, Ad2 As SqlDataAdapter

        ' The variable a selects the query. With a = 1 the query covers the selected month except
        ' its day-1 readings at 00:00. With a = 2 the query takes only the 00:00 readings of day 1
        ' of the next month.
        For a = 1 To 2
            If a = 1 Then
                ''primer dia del mes
                fec_ini = CDate("01/" & cmbMes.Text & "/" & txtAño.Text)
                ' fec_19 is day 2 of the month. Days 2 through fec_fin are taken whole, while day
                ' 1 (fec_ini) is taken only for times other than 00:00.
                fec_19 = CDate("02/" & cmbMes.Text & "/" & txtAño.Text)
                ' Adds one month and subtracts one day to reach the last day of the month. For
                ' example, day 1 of a 30-day month goes to day 1 of the next month, then back to
                ' day 30.
                fec_fin = fec_ini.AddMonths(1).AddDays(-1)

                ' The UNION tags its sources: Tipo 1 is TCURVAS rows whose telemetry is not TG,
                ' and Tipo 2 is CCH_FACT rows whose telemetry is TG. CCH_FACT energies are divided
                ' by 1000 and their nulls turned into 0, so both sources reach the loop in the
                ' same units. The dates compare FECHAMED truncated to its day.
                cmd = New SqlCommand("SELECT 1 as Tipo,TCURVAS.empresa,TCURVAS.Fecha,TCURVAS.cliente,TCURVAS.numserie,TCURVAS.periodomedida,TCURVAS.fechamed," &
                                    "TCURVAS.activaeinc,TCURVAS.activasinc,TCURVAS.reactiva1inc,TCURVAS.reactiva2inc,TCURVAS.reactiva3inc,TCURVAS.reactiva4inc," &
                                     "TCURVAS.flags,isnull(TCURVAS.telemedida,'') as Telemedida,TCURVAS.epoca" &
                                    " From TCURVAS WHERE Empresa=@Empresa and isnull(Telemedida,'')<>'TG'" &
                                    " and (" &
                                    " (CONVERT(DATETIME,CONVERT(NVARCHAR(10),FECHAMED,103))>=@Fecha19 AND " &
                                    "CONVERT(DATETIME,CONVERT(NVARCHAR(10),FECHAMED,103))<=@FechaFin) " &
                                    " OR" &
                                    " (CONVERT(DATETIME,CONVERT(NVARCHAR(10),FECHAMED,103))=@FechaIni AND " &
                                    "CONVERT(NVARCHAR(5),FECHAMED,108)<>'00:00')) " &
                                      "union" &
                                    " SELECT 2 as Tipo,CCH_FACT.empresa,CCH_FACT.Fecha,CCH_FACT.cliente,CCH_FACT.numserie," &
                                    "CCH_FACT.periodomedida,CCH_FACT.fechamed,isnull(CCH_FACT.activaeinc,0)/1000 as activaeinc,isnull(CCH_FACT.activasinc,0)/1000 as activasinc," &
                                    "isnull(CCH_FACT.reactiva1inc,0)/1000 as reactiva1inc,isnull(CCH_FACT.reactiva2inc,0)/1000 as reactiva2inc,isnull(CCH_FACT.reactiva3inc,0)/1000 as reactiva3inc,isnull(CCH_FACT.reactiva4inc,0)/1000 as reactiva4inc," &
                                    "CCH_FACT.flags,isnull(CCH_FACT.telemedida,'') as Telemedida,CCH_FACT.epoca" &
                                    " From CCH_FACT WHERE Empresa=@Empresa and isnull(Telemedida,'')='TG'" &
                                    " and ((CONVERT(DATETIME,CONVERT(NVARCHAR(10),FECHAMED,103))>=@Fecha19 AND " &
                                    "CONVERT(DATETIME,CONVERT(NVARCHAR(10),FECHAMED,103))<=@FechaFin) " &
                                    " OR" &
                                    " (CONVERT(DATETIME,CONVERT(NVARCHAR(10),FECHAMED,103))=@FechaIni AND " &
                                    "CONVERT(NVARCHAR(5),FECHAMED,108)<>'00:00')) ", dbTM)
                cmd.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                cmd.Parameters.AddWithValue("@Fecha19", fec_19)
                cmd.Parameters.AddWithValue("@FechaFin", fec_fin)
                cmd.Parameters.AddWithValue("@FechaIni", fec_ini)
            Else
                Dim AñoS As Integer
                Dim MesI As Integer
                AñoS = CInt(txtAño.Text)
                ' cmbMes.Text is converted implicitly to a number. Month 12 rolls over to month 1
                ' of the following year.
                MesI = cmbMes.Text + 1
                If MesI > 12 Then
                    AñoS = AñoS + 1
                    MesI = 1
                End If
                dia = 1
                ' Builds the day-first string "1/M/YYYY" and converts it implicitly to a Date.
                fec_ini = CStr(dia) & "/" & CStr(MesI) & "/" & CStr(AñoS)
                ' Same two sources and columns as pass 1, but limited to readings stamped exactly
                ' at 00:00 on fec_ini.
                cmd = New SqlCommand("SELECT 1 as Tipo,TCURVAS.empresa,TCURVAS.Fecha,TCURVAS.cliente,TCURVAS.numserie,TCURVAS.periodomedida,TCURVAS.fechamed," &
                                     "TCURVAS.activaeinc,TCURVAS.activasinc,TCURVAS.reactiva1inc,TCURVAS.reactiva2inc,TCURVAS.reactiva3inc,TCURVAS.reactiva4inc," &
                                     "TCURVAS.flags,isnull(TCURVAS.telemedida,'') as Telemedida," &
                                     "TCURVAS.epoca from TCurvas where Empresa=@Empresa and isnull(Telemedida,'')<>'TG' " &
                                     "and fechaMed=@FechaIni" &
                                     " AND CONVERT(NVARCHAR(5),FECHAMED,108)='00:00' union " &
                                    "SELECT 2 as Tipo,CCH_FACT.empresa,CCH_FACT.Fecha,CCH_FACT.cliente,CCH_FACT.numserie,CCH_FACT.periodomedida,CCH_FACT.fechamed," &
                                    "isnull(CCH_FACT.activaeinc,0)/1000 as activaeinc,isnull(CCH_FACT.activasinc,0)/1000 as activasinc," &
                                    "isnull(CCH_FACT.reactiva1inc,0)/1000 as reactiva1inc,isnull(CCH_FACT.reactiva2inc,0)/1000 as reactiva2inc,isnull(CCH_FACT.reactiva3inc,0)/1000 as reactiva3inc,isnull(CCH_FACT.reactiva4inc,0)/1000 as reactiva4inc," &
                                     "CCH_FACT.flags,isnull(CCH_FACT.telemedida,'') as Telemedida," &
                                    "CCH_FACT.epoca From CCH_FACT where Empresa=@Empresa and isnull(Telemedida,'')='TG' " &
                                    "and fechaMed=@FechaIni AND CONVERT(NVARCHAR(5),FECHAMED,108)='00:00' ", dbTM)
                cmd.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                cmd.Parameters.AddWithValue("@FechaIni", fec_ini)
            End If
            ' By1 holds the curve rows of the current pass. It is set to Nothing at the end of
            ' each pass.
            Ad = New SqlDataAdapter(cmd)
            By1 = New DataTable
            Ad.Fill(By1)
            Barra.Visible = True
            ' Maximum is set only when rows exist; with no rows, the previous maximum stays. The
            ' counter c starts from 0 on each pass, so the bar restarts for pass 2.
            If By1.Rows.Count <> 0 Then Barra.Maximum = By1.Rows.Count
            Barra.Minimum = 0
            Dim c As Long = 0
            If By1.Rows.Count <> 0 Then
                For b = 0 To By1.Rows.Count - 1
                    ' Only rows whose Cliente is non-empty and numeric are processed. All other
                    ' rows still advance the progress bar.
                    If By1.Rows(b).Item("Cliente") <> "" And IsNumeric(By1.Rows(b).Item("Cliente")) Then
                        By2 = New DataTable
                        Dim cmdcto As SqlCommand = Nothing
                        ' When DistintasProvinciasREE() returns 0, the query omits the Provincia
                        ' column. Any other value adds the last two characters of agregacion as
                        ' Provincia.
                        If DistintasProvinciasREE() = 0 Then
                            cmdcto = New SqlCommand("select Potencia as Pckw_Ab, NivelTension as Nivel, NombreTarifa, Comercializadora as EmpCualificadoPeaje, CurvaCargaTM,isnull(Telegestion,'') as Telegestion" &
                                                   " from consumosclientesREE" &
                                                   " where empresa=@Empresa and Cliente=@Cliente and año=@Anio and Mes=@Mes" &
                                                   " and Potencia>=0" &
                                                   " order by fechalectura", db)
                        Else
                            cmdcto = New SqlCommand("select Potencia as Pckw_Ab, NivelTension as Nivel, NombreTarifa, Comercializadora as EmpCualificadoPeaje, CurvaCargaTM,isnull(Telegestion,'') as Telegestion,right(agregacion,2) as Provincia" &
                                                                              " from consumosclientesREE" &
                                                                              " where empresa=@Empresa and Cliente=@Cliente and año=@Anio and Mes=@Mes" &
                                                                              " and Potencia>=0" &
                                                                              " order by fechalectura", db)
                        End If
                        ' The client's data is always read for the selected year and month, also
                        ' in pass 2, where the readings belong to the next month. Only the first
                        ' row, in fechalectura order, is used below.
                        cmdcto.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                        cmdcto.Parameters.AddWithValue("@Cliente", By1.Rows(b).Item("Cliente"))
                        cmdcto.Parameters.AddWithValue("@Anio", txtAño.Text)
                        cmdcto.Parameters.AddWithValue("@Mes", cmbMes.Text)

                        Ad2 = New SqlDataAdapter(cmdcto)
                        Ad2.Fill(By2)
                        If By2.Rows.Count <> 0 Then
                            ' A reading qualifies only if contracted power is at most 450. A Tipo
                            ' 1 reading also needs CurvaCargaTM "HO" and Telegestion other than
                            ' "1", and a Tipo 2 reading needs Telegestion "1". VB And/Or evaluate
                            ' every operand, so all these columns are read for every row.
                            If By2.Rows(0).Item("pckw_ab") <= 450 And ((By1.Rows(b).Item("Tipo") = 1 And By2.Rows(0).Item("CurvaCargaTM") = "HO" And By2.Rows(0).Item("Telegestion") <> "1") Or (By1.Rows(b).Item("Tipo") = 2 And By2.Rows(0).Item("Telegestion") = "1")) Then
                                CodigoAgregacion = ObtenerAgregacionREE(By2, True, CodigoDistribuidoraREE)

                                ' The province suffix is added only when DistintasProvinciasREE()
                                ' returns exactly 1. A null province becomes "_" followed by two
                                ' spaces, which keeps the suffix three characters long.
                                If DistintasProvinciasREE() = 1 Then
                                    If Not IsDBNull(By2.Rows(0).Item("Provincia")) Then
                                        CodigoAgregacion = CodigoAgregacion & "_" & By2.Rows(0).Item("provincia")
                                    Else
                                        CodigoAgregacion = CodigoAgregacion & "_  "
                                    End If
                                End If

                                ' Readings without FechaMed are skipped, but they still count
                                ' toward the progress bar.
                                If Not IsDBNull(By1.Rows(b).Item("Fechamed")) Then
                                    ' The hour column is the reading's hour plus one, padded to
                                    ' two digits. A reading at 13:00 goes to column 14, one at
                                    ' 00:00 to column 01 and one at 23:00 to column 24. The day
                                    ' comes from FechaMed, while year and month come from the
                                    ' form.
                                    dia = Date.Parse(By1.Rows(b).Item("FechaMed")).Day
                                    Hora_txt = Hour(CDate(By1.Rows(b).Item("FechaMed")))
                                    Hora_txt = Format(CDbl(Hora_txt) + 1, "00")
                                    ' Looks for the existing daily row for this aggregation code
                                    ' and day.
                                    cmd = New SqlCommand("select * from ConsumosPerfiladosREE where empresa=@Empresa and codigo=@Codigo and año=@Anio and mes=@Mes and Dia =@Dia", db)
                                    cmd.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                                    cmd.Parameters.AddWithValue("@Codigo", CodigoAgregacion)
                                    cmd.Parameters.AddWithValue("@Anio", txtAño.Text)
                                    cmd.Parameters.AddWithValue("@Mes", cmbMes.Text)
                                    cmd.Parameters.AddWithValue("@Dia", dia)
                                    Ad = New SqlDataAdapter(cmd)
                                    ' The SqlCommandBuilder derives the insert and update commands
                                    ' from this SELECT, which lets Ad.Update at the end write the
                                    ' change back.
                                    Dim Cb As SqlCommandBuilder = New SqlCommandBuilder(Ad)
                                    By5 = New DataTable
                                    Ad.Fill(By5)
                                    ' When the row exists, the reading is added to what is already
                                    ' stored in that hour. Null hour cells are first set to 0 so
                                    ' the addition has a number to start from.
                                    If By5.Rows.Count <> 0 Then
                                        ' Only the first matching row is changed, even if the
                                        ' query returns more than one.
                                        If IsDBNull(By5.Rows(0).Item("CC_Activa" & Hora_txt & "")) Then By5.Rows(0).Item("CC_Activa" & Hora_txt & "") = 0
                                        If IsDBNull(By5.Rows(0).Item("CC_Reactiva" & Hora_txt & "")) Then By5.Rows(0).Item("CC_Reactiva" & Hora_txt & "") = 0

                                        If IsDBNull(By5.Rows(0).Item("CC_ActivaTeleg" & Hora_txt & "")) Then By5.Rows(0).Item("CC_ActivaTeleg" & Hora_txt & "") = 0
                                        If IsDBNull(By5.Rows(0).Item("CC_ReactivaTeleg" & Hora_txt & "")) Then By5.Rows(0).Item("CC_ReactivaTeleg" & Hora_txt & "") = 0
                                        ' Active energy comes from activaeinc and reactive energy
                                        ' from reactiva1inc. The other reactive columns of the
                                        ' reading are not used.
                                        If Not IsDBNull(By1.Rows(b).Item("activaeinc")) Then
                                            By5.Rows(0).Item("CC_Activa" & Hora_txt & "") = By5.Rows(0).Item("CC_Activa" & Hora_txt & "") + By1.Rows(b).Item("activaeinc")
                                        End If
                                        If Not IsDBNull(By1.Rows(b).Item("Reactiva1inc")) Then
                                            By5.Rows(0).Item("CC_Reactiva" & Hora_txt & "") = By5.Rows(0).Item("CC_Reactiva" & Hora_txt & "") + By1.Rows(b).Item("Reactiva1inc")
                                        End If

                                        ' Only Tipo 2 rows carry Telemedida "TG", so the Teleg
                                        ' columns add up the CCH_FACT readings alone. The plain
                                        ' columns receive readings from both sources.
                                        If By1.Rows(b).Item("Telemedida") = "TG" Then
                                            If Not IsDBNull(By1.Rows(b).Item("activaeinc")) Then
                                                By5.Rows(0).Item("CC_ActivaTeleg" & Hora_txt & "") = By5.Rows(0).Item("CC_ActivaTeleg" & Hora_txt & "") + By1.Rows(b).Item("activaeinc")
                                            End If
                                            If Not IsDBNull(By1.Rows(b).Item("Reactiva1inc")) Then
                                                By5.Rows(0).Item("CC_ReactivaTeleg" & Hora_txt & "") = By5.Rows(0).Item("CC_ReactivaTeleg" & Hora_txt & "") + By1.Rows(b).Item("Reactiva1inc")
                                            End If
                                        End If
                                    Else
                                        ' When no row exists for this code and day, a new one is
                                        ' built with all four families of hourly columns for hours
                                        ' 01 through 25 set to 0. The reading is then placed in
                                        ' its own hour.
                                        Dim Dr As DataRow
                                        Dr = By5.NewRow
                                        Dr("Empresa") = CodigoEmpresa
                                        Dr("codigo") = CodigoAgregacion
                                        Dr("año") = txtAño.Text
                                        Dr("mes") = cmbMes.Text
                                        Dr("dia") = dia
                                        ' Fecha keeps only the reading's date in day/month/year
                                        ' form. Abonado, Regimen_Especial and Perfilada are fixed
                                        ' values for every row this method creates.
                                        Dr("Fecha") = Format(By1.Rows(b).Item("FechaMed"), "dd/MM/yyyy")
                                        Dr("Abonado") = -1
                                        Dr("Regimen_Especial") = 0
                                        Dr("Perfilada") = 1
                                        Dr("CC_Agregacion") = CodigoAgregacion
                                        For Z = 1 To 25
                                            Dr("CC_Activa" & Format(Z, "00") & "") = 0
                                            Dr("CC_Reactiva" & Format(Z, "00") & "") = 0
                                            Dr("CC_ActivaTeleg" & Format(Z, "00") & "") = 0
                                            Dr("CC_ReactivaTeleg" & Format(Z, "00") & "") = 0
                                        Next
                                        If Not IsDBNull(By1.Rows(b).Item("activaeinc")) Then
                                            Dr("CC_Activa" & Hora_txt & "") = By1.Rows(b).Item("activaeinc")
                                        End If
                                        If Not IsDBNull(By1.Rows(b).Item("Reactiva1inc")) Then
                                            Dr("CC_Reactiva" & Hora_txt & "") = By1.Rows(b).Item("Reactiva1inc")
                                        End If

                                        If By1.Rows(b).Item("Telemedida") = "TG" Then
                                            If Not IsDBNull(By1.Rows(b).Item("activaeinc")) Then
                                                Dr("CC_ActivaTeleg" & Hora_txt & "") = By1.Rows(b).Item("activaeinc")
                                            End If
                                            If Not IsDBNull(By1.Rows(b).Item("Reactiva1inc")) Then
                                                Dr("CC_ReactivaTeleg" & Hora_txt & "") = By1.Rows(b).Item("Reactiva1inc")
                                            End If
                                        End If

                                        ' The code is split by position: characters 1-4, 5-8, 9,
                                        ' 10-11, 12-13, 14-15 and 16-17 fill the descriptive
                                        ' columns. Substring fails on a code shorter than 4
                                        ' characters, while Mid returns short or empty parts.
                                        Dr("Distribuidora") = CodigoAgregacion.Substring(0, 4)
                                        Dr("Comercializadora") = Mid(CodigoAgregacion, 5, 4)
                                        Dr("Autoproductor") = Mid(CodigoAgregacion, 9, 1)
                                        Dr("Tension") = Mid(CodigoAgregacion, 10, 2)
                                        Dr("Tarifa") = Mid(CodigoAgregacion, 12, 2)
                                        Dr("DH") = Mid(CodigoAgregacion, 14, 2)
                                        Dr("TipoSuministro") = Mid(CodigoAgregacion, 16, 2)
                                        By5.Rows.Add(Dr)
                                    End If
                                    ' Writes the daily row back once for each qualifying reading:
                                    ' an update if it already existed, an insert if it was just
                                    ' created. A later reading for the same code and day then
                                    ' finds this row and adds to it.
                                    Ad.Update(By5)
                                End If
                            End If
                        End If
                    End If
                    ' The counter advances for every row of By1, whether or not it was used.
                    c = c + 1
                    Barra.Value = c
                Next
            End If
            By1 = Nothing
        Next
        By1 = Nothing
        By2 = Nothing
        Exit Sub
' Error handler for the whole method: it shows Err.Description and then resumes after the failing
' statement.
Salir:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

End Class

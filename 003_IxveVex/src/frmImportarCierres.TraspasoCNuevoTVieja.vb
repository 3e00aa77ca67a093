Imports IxveVex.Datos
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class frmImportarCierres
    Inherits System.Windows.Forms.Form

#Region "Traspaso de lecturas de Contas Nuevas a Cliente Vieja"
    ''' <summary>
    ''' Writes one LECTURAS row for the customer and the period año/mes, built from the closing
    ''' totals in dtLecturas row 0 and the customer's previous-period row. It returns True only when
    ''' no previous-period row exists. It returns False after saving, after skipping an existing
    ''' row, and after an exception has been shown. MesBimes is the period length in months; 1 means
    ''' monthly.
    ''' </summary>
    Public Function TraspasoLecturasCNuevoTVieja(ByVal dtLecturas As DataTable, fechaLectura As DateTime, ClienteTraspaso As String, TipoContrato As Integer, periodos As Integer, Reactiva As Boolean, Maximetro As Boolean, MesBimes As Integer, TarifaActual As String, año As Integer, mes As Integer) As Boolean
        ' This variable is local and starts empty on every call. Only the no-previous-reading path
        ' below builds it.
        Dim ClientesNoTraspasados As String = ""

        ' Every query, conversion and save is inside this Try. Any failure skips the save and ends
        ' in the Catch, including a missing column, a null cast or a reparto or dtLecturas row
        ' index past the end.
        Try

            ' Only row 0 of dtLecturas supplies the date. The value goes through ToString and back
            ' to DateTime, so it is parsed with the current culture. ToShortDateString drops the
            ' time, so fechaLectura is always at midnight.
            If chkFechaCierreMenos1.Checked = True Then
                ' Both branches overwrite the fechaLectura argument, so the caller's value is not
                ' used and the date always comes from ATR_FinDelPeriodo. A null there turns into
                ' an empty string, and converting that to DateTime throws into the Catch.
                Dim fechita As DateTime = dtLecturas.Rows(0).Item("ATR_FinDelPeriodo").ToString

                fechita = fechita.AddDays(-1)
                ' The short date string is converted back to DateTime implicitly, again with the
                ' current culture.
                fechaLectura = fechita.ToShortDateString
            Else
                Dim fechita As DateTime = dtLecturas.Rows(0).Item("ATR_FinDelPeriodo").ToString

                ' This branch is the same as the one above without the one-day step back.
                fechaLectura = fechita.ToShortDateString
            End If
            ' These start at the current period, and the block below moves them one period back.
            Dim añoant As Integer = año
            Dim mesant As Integer = mes

            ' Steps back one period. January wraps to 12 when monthly, and to 6 otherwise, and
            ' moves to the previous year. For example, mes 1, MesBimes 2 and año N give mesant 6
            ' and añoant N - 1.
            If mesant = 1 Then
                If MesBimes = 1 Then
                    mesant = 12
                Else
                    mesant = 6
                End If
                añoant -= 1

            Else
                ' Any other month steps back one month within the same year; for example, mes 5
                ' gives mesant 4.
                mesant = mesant - 1

            End If
            ' Both stay empty when the customer has no history rows flagged cambioTD.
            Dim TarifaTraspaso As String = ""
            Dim TarifaAnterior As String = ""

            Dim dtFechasTraspaso As New DataTable

            ' Only tariff changes flagged cambioTD = 1 are read, newest first, and only row 0 is
            ' used below.
            Dim dafechastraspasTc As New SqlClient.SqlCommand("Select a.FechaTraspaso,T.TarifaXML from [ABONADOS HISTORICO] a left join TarifasAccesoCNE T on a.TarifaPeaje = T.Codigo  
                WHERE a.EMPRESA=@EMPRESA AND a.CODABONADO=@CODABONADO and a.cambioTD = 1  order by a.FechaTraspaso desc", db)
            ' A CommandTimeout of 0 lets the command wait with no time limit. The other commands
            ' here set the same value.
            dafechastraspasTc.CommandTimeout = 0
            dafechastraspasTc.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            ' ClienteTraspaso is a String bound to an Int parameter, so a non-numeric code fails
            ' when the command runs.
            dafechastraspasTc.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso

            ' The shared connection is opened only if it is closed, and it is left open for the
            ' later commands.
            If db.State <> ConnectionState.Open Then db.Open()
            Dim dsfechasTraspasoTc As New SqlClient.SqlDataAdapter(dafechastraspasTc)
            ' Fill leaves the connection open, because it was already open when Fill was called.
            dsfechasTraspasoTc.Fill(dtFechasTraspaso)
            ' With no history rows, both variables stay "". The copy branch below then runs only
            ' if TarifaActual is itself empty.
            If dtFechasTraspaso.Rows.Count > 0 Then
                ' Both comparisons are strict, so a tariff change dated exactly on either boundary
                ' counts as outside the period. When the change falls inside the window,
                ' TarifaTraspaso becomes TarifaActual and the previous closing readings are
                ' carried over unchanged. Otherwise both tariff variables take the stored
                ' TarifaXML. For example, with MesBimes = 2 the window is the two months before
                ' fechaLectura.
                If dtFechasTraspaso.Rows(0).Item("FechaTraspaso") > fechaLectura.AddMonths(-MesBimes) And dtFechasTraspaso.Rows(0).Item("FechaTraspaso") < fechaLectura Then
                    TarifaTraspaso = TarifaActual
                    TarifaAnterior = dtFechasTraspaso.Rows(0).Item("TarifaXML").ToString
                Else
                    TarifaAnterior = dtFechasTraspaso.Rows(0).Item("TarifaXML").ToString
                    TarifaTraspaso = dtFechasTraspaso.Rows(0).Item("TarifaXML").ToString

                End If
            End If

            ' Decides whether the current period already has a row. ExecuteScalar returns the
            ' count as an Integer.
            Dim dalecturasexistentes As New SqlClient.SqlCommand("SELECT COUNT(*) FROM LECTURAS WHERE EMPRESA=@EMPRESA AND AÑOLECTURA=@AÑOLECTURA AND BIMLECTURA=@BIMLECTURA AND CODABONADO=@CODABONADO", db)
            dalecturasexistentes.CommandTimeout = 0
            dalecturasexistentes.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            dalecturasexistentes.Parameters.Add("@AÑOLECTURA", SqlDbType.Int).Value = año
            dalecturasexistentes.Parameters.Add("@BIMLECTURA", SqlDbType.Int).Value = mes
            dalecturasexistentes.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso

            Dim yaexiste As Boolean = False
            ' Late binding compares the Object result with 0. A count of 1 or more marks the
            ' current period as taken.
            If dalecturasexistentes.ExecuteScalar > 0 Then
                yaexiste = True
            End If
            ' Earlier rows are searched and renumbered only when the current period has no row.
            ' When a row exists and overwriting is allowed, the code goes straight to reading the
            ' previous period.
            If yaexiste = False Then
                ' This query returns every row up to and including the previous period, newest
                ' first. Row 0 is therefore the most recent reading not later than añoant/mesant.
                ' For example, año N, mes 3 and monthly periods give añoant N and mesant 2, so the
                ' filter takes any earlier year, or year N with BimLectura up to 2.
                Dim dalecturas As New SqlClient.SqlCommand("SELECT * FROM LECTURAS WHERE EMPRESA=@EMPRESA AND (AÑOLECTURA<@AÑOLECTURA OR (AÑOLECTURA=@AÑOLECTURA AND BIMLECTURA<=@BIMLECTURA)) AND CODABONADO=@CODABONADO OrDER BY AÑOLECTURA DESC, BIMLECTURA DESC", db)
                dalecturas.CommandTimeout = 0
                dalecturas.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                dalecturas.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso
                dalecturas.Parameters.Add("@AÑOLECTURA", SqlDbType.Int).Value = añoant
                ' This query is bound to the previous period, not to año/mes.
                dalecturas.Parameters.Add("@BIMLECTURA", SqlDbType.Int).Value = mesant


                Dim dsLecturas As New SqlClient.SqlDataAdapter(dalecturas)
                Dim dtLecturasexistentes As New DataTable
                dsLecturas.Fill(dtLecturasexistentes)
                ' With no earlier row at all, nothing is renumbered. The previous-period lookup
                ' below then finds nothing, and the function ends on the path that returns True.
                If dtLecturasexistentes.Rows.Count > 0 Then
                    ' These are implicit Integer conversions of the late-bound column values.
                    Dim añoactl As Integer = dtLecturasexistentes.Rows(0).Item("AñoLectura")
                    Dim mesactl As Integer = dtLecturasexistentes.Rows(0).Item("BimLectura")

                    ' Compares the found period with añoant/mesant and moves that row to the
                    ' previous period when they differ.
                    If mesactl <> mesant Or añoactl <> añoant Then
                        ' For example, with añoant N and mesant 2, if the newest earlier row is in
                        ' period N/1, that row is renumbered to N/2 and becomes the opening row
                        ' read below. Row 0 is the newest at or before the previous period, so the
                        ' UPDATE runs only when no row sits on añoant/mesant.
                        Dim da As New SqlClient.SqlCommand("UPDATE LECTURAS SET AÑOLECTURA=@AÑOANT, BIMLECTURA=@MESANT WHERE EMPRESA=@EMPRESA AND CODABONADO=@ABONADO AND AÑOLECTURA=@AÑO AND BIMLECTURA=@BIM", db)
                        da.CommandTimeout = 0
                        da.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                        da.Parameters.Add("@ABONADO", SqlDbType.Int).Value = ClienteTraspaso
                        da.Parameters.Add("@AÑO", SqlDbType.Int).Value = añoactl
                        da.Parameters.Add("@BIM", SqlDbType.Int).Value = mesactl
                        da.Parameters.Add("@AÑOANT", SqlDbType.Int).Value = añoant
                        da.Parameters.Add("@MESANT", SqlDbType.Int).Value = mesant
                        ' This is the same open-if-closed check as before; the connection is still
                        ' open from the earlier Fill.
                        If db.State <> ConnectionState.Open Then db.Open()
                        da.ExecuteNonQuery()
                    End If

                End If
            ElseIf cmbOverwrite.SelectedIndex = 1 Then
                ' Exit Function in a Function returns the Boolean default, False, and writes
                ' nothing. No renumbering has happened, because that branch runs only when the
                ' period had no row.
                Exit Function
            End If

            ' This table holds the previous-period row. After the renumbering above, that row may
            ' be a reading moved from an earlier period.
            Dim dtlecturasAnteriorconsumos As New DataTable

            ' The previous-period row is required: its FechaLectura and closing readings become
            ' this row's opening values.
            Dim dalecturasant As New SqlClient.SqlCommand("SELECT * FROM LECTURAS WHERE EMPRESA=@EMPRESA AND AÑOLECTURA=@AÑOLECTURA AND BIMLECTURA=@BIMLECTURA AND CODABOnADO=@CODABONADO ", db)
            dalecturasant.CommandTimeout = 0
            dalecturasant.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            dalecturasant.Parameters.Add("@AÑOLECTURA", SqlDbType.Int).Value = añoant
            dalecturasant.Parameters.Add("@BIMLECTURA", SqlDbType.Int).Value = mesant
            dalecturasant.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso
            Dim dslecturasant As New SqlClient.SqlDataAdapter(dalecturasant)
            dslecturasant.Fill(dtlecturasAnteriorconsumos)
            ' Without a previous-period row, the Else branch records the customer and returns
            ' True.
            If dtlecturasAnteriorconsumos.Rows.Count > 0 Then
                Dim dtlecturasActual As New DataTable
                ' This adapter's generated commands save the row at the end, so this SELECT *
                ' decides which columns are written.
                Dim daLecturasActual As New SqlClient.SqlCommand("SELECT * FROM LECTURAS WHERE EMPRESA=@EMPRESA AND AÑOLECTURA=@AÑOLECTURA AND BIMLECTURA=@BIMLECTURA AND CODABOnADO=@CODABONADO ", db)
                daLecturasActual.CommandTimeout = 0
                daLecturasActual.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                daLecturasActual.Parameters.Add("@AÑOLECTURA", SqlDbType.Int).Value = año
                daLecturasActual.Parameters.Add("@BIMLECTURA", SqlDbType.Int).Value = mes
                daLecturasActual.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso
                Dim dslecturas As New SqlClient.SqlDataAdapter(daLecturasActual)
                ' When the row exists and overwriting is allowed, Rows(0) is the stored row. Every
                ' value assigned below replaces the stored one.
                dslecturas.Fill(dtlecturasActual)

                ' fila is used only to build a new row. All later writes go through Rows(0), which
                ' is either that new row or the stored one.
                Dim fila As DataRow

                ' When no row exists for the period, a new one is added. The adapter Update at the
                ' end then inserts it rather than updating.
                If dtlecturasActual.Rows.Count = 0 Then
                    fila = dtlecturasActual.NewRow
                    fila.Item("Empresa") = CodigoEmpresa
                    fila.Item("AñoLectura") = año
                    fila.Item("BimLectura") = mes
                    fila.Item("CodAbonado") = ClienteTraspaso
                    dtlecturasActual.Rows.Add(fila)
                End If
                ' This flag is set on every row this import writes.
                dtlecturasActual.Rows(0).Item("OrigenTG") = "S"

                ' The interval of this reading runs from the previous row's FechaLectura to
                ' fechaLectura.
                dtlecturasActual.Rows(0).Item("FechaLecturaAnt") = dtlecturasAnteriorconsumos.Rows(0).Item("FechaLectura")

                ' HoraLectura always comes out as midnight in short time format, because
                ' fechaLectura carries no time.
                dtlecturasActual.Rows(0).Item("FechaLectura") = fechaLectura.ToShortDateString
                dtlecturasActual.Rows(0).Item("HoraLectura") = fechaLectura.ToShortTimeString
                ' This table holds one percentage per period for the current month. The split
                ' branch and every tariff case below read its rows by position.
                Dim dtRepartos As New DataTable

                ' The tariff code is a String but is sent as an Int parameter, so "001" matches
                ' CodigoTarifa 1. Rows are ordered by Periodo because every use below indexes them
                ' by position, with row 0 as P1.
                Dim daReparto As New SqlClient.SqlCommand("Select * from RepartoConsumoAnterior where Empresa = @EMPRESA and CodigoTarifa = @CODIGOTARIFA and Zona = 1 and Mes = @MES order by Periodo", db)
                daReparto.CommandTimeout = 0
                daReparto.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                ' The lookup is keyed by mes, the current month, not by mesant.
                daReparto.Parameters.Add("@CODIGOTARIFA", SqlDbType.Int).Value = TarifaActual
                daReparto.Parameters.Add("@MES", SqlDbType.Int).Value = mes

                Dim dsRepartos As New SqlClient.SqlDataAdapter(daReparto)
                ' Fill adds no rows when nothing matches. The code below then fails at its first
                ' Rows index, and the save is abandoned.
                dsRepartos.Fill(dtRepartos)
                ' The previous readings are copied as they are only when TarifaTraspaso equals
                ' TarifaActual. This happens when the change fell inside the period, or when the
                ' stored TarifaXML matches the current code. With no history rows, TarifaTraspaso
                ' stays "" and the percentage split below is used.
                If TarifaTraspaso = TarifaActual Then
                    ' Even on this branch, the Select Case below reads dtRepartos rows, so
                    ' RepartoConsumoAnterior must still hold rows for this tariff and month.
                    For t = 1 To 6
                        ' This period's opening values are the previous period's closing values.
                        ' The actual readings and Maximetro are zeroed here, so periods the tariff
                        ' block below does not fill stay at 0, not at a stale value.
                        dtlecturasActual.Rows(0).Item("P" & t & "ActivaAnterior") = dtlecturasAnteriorconsumos.Rows(0).Item("P" & t & "ActivaActual")
                        dtlecturasActual.Rows(0).Item("P" & t & "ActivaActual") = 0
                        ' With Reactiva off, the reactive readings keep their stored values, or
                        ' null on a new row. A null actual later gives 0 reactive consumption.
                        If Reactiva = True Then
                            dtlecturasActual.Rows(0).Item("P" & t & "ReactivaAnterior") = dtlecturasAnteriorconsumos.Rows(0).Item("P" & t & "ReactivaActual")
                            dtlecturasActual.Rows(0).Item("P" & t & "ReactivaActual") = 0
                        End If

                        dtlecturasActual.Rows(0).Item("P" & t & "SalidaAnterior") = dtlecturasAnteriorconsumos.Rows(0).Item("P" & t & "SalidaActual")
                        dtlecturasActual.Rows(0).Item("P" & t & "SalidaActual") = 0

                        ' Maximetro is reset for all six periods. Only the periods that the tariff
                        ' case fills get a value back.
                        dtlecturasActual.Rows(0).Item("P" & t & "Maximetro") = 0


                    Next

                Else
                    For t = 1 To 6
                        ' The split branch reads dtRepartos.Rows(t - 1) for t = 1 to 6, so
                        ' RepartoConsumoAnterior must hold six rows for this tariff and month.
                        ' With fewer rows, the index error goes to the Catch and nothing is saved.
                        ' Worked example: previous P1ActivaActual 12000 with Porcentaje 25 gives
                        ' P1ActivaAnterior 3000.
                        dtlecturasActual.Rows(0).Item("P" & t & "ActivaAnterior") = dtlecturasAnteriorconsumos.Rows(0).Item("P" & t & "ActivaActual") * (dtRepartos.Rows(t - 1).Item("Porcentaje") / 100)
                        ' The actual values set to 0 here are overwritten by the tariff block for
                        ' the periods it fills.
                        dtlecturasActual.Rows(0).Item("P" & t & "ActivaActual") = 0
                        If Reactiva = True Then
                            ' Reactive and exported opening values use the same per-period
                            ' percentage as active energy.
                            dtlecturasActual.Rows(0).Item("P" & t & "ReactivaAnterior") = dtlecturasAnteriorconsumos.Rows(0).Item("P" & t & "ReactivaActual") * (dtRepartos.Rows(t - 1).Item("Porcentaje") / 100)
                            dtlecturasActual.Rows(0).Item("P" & t & "ReactivaActual") = 0

                        End If

                        dtlecturasActual.Rows(0).Item("P" & t & "SalidaAnterior") = dtlecturasAnteriorconsumos.Rows(0).Item("P" & t & "SalidaActual") * (dtRepartos.Rows(t - 1).Item("Porcentaje") / 100)
                        dtlecturasActual.Rows(0).Item("P" & t & "SalidaActual") = 0

                        dtlecturasActual.Rows(0).Item("P" & t & "Maximetro") = 0
                    Next

                End If


                ' This is an exact string match, so a code written without its leading zeros, such
                ' as "1", falls to Case Else.
                Select Case TarifaActual

                    ' These tariffs fill only P2, from the single totals in dtLecturas row 0,
                    ' scaled by the second reparto row. Math.Round rounds half to even: ACTIVAABS
                    ' 5 at 50% gives 2.5, which becomes 2; ACTIVAABS 1250 at 30% gives 375.
                    Case "001", "005"
                        ' p2 todo



                        dtlecturasActual.Rows(0).Item("P2ActivaActual") = Math.Round(dtLecturas.Rows(0).Item("ACTIVAABS") * (dtRepartos.Rows(1).Item("Porcentaje") / 100))

                        ' Exported energy (Salida) is taken from the EXCESOS column of the closing
                        ' row.
                        dtlecturasActual.Rows(0).Item("P2SalidaActual") = Math.Round(dtLecturas.Rows(0).Item("EXCESOS") * (dtRepartos.Rows(1).Item("Porcentaje") / 100))

                        ' When tipoReactiva is True, REACTIVA4ABS is added in; otherwise 0 is.
                        If Reactiva = True Then
                            ' IIf evaluates both value arguments, so REACTIVA4ABS is read even
                            ' when tipoReactiva is False and must exist as a column in dtLecturas.
                            dtlecturasActual.Rows(0).Item("P2ReactivaActual") = Math.Round((dtLecturas.Rows(0).Item("REACTIVA1ABS") _
                                                                                           + IIf(tipoReactiva = True, dtLecturas.Rows(0).Item("REACTIVA4ABS"), 0)) _
                                                                                           * (dtRepartos.Rows(1).Item("Porcentaje") / 100))

                        End If


                        ' MAXIMA is stored raw first and only scaled by 1/1000 further down. The
                        ' Exceso flag is set to "S" whenever EXCESOS is non-zero.
                        If Maximetro = True Then
                            ' CDbl of a null MAXIMA throws, so with Maximetro on, row 0 must carry
                            ' a MAXIMA value or the save is abandoned in the Catch.
                            dtlecturasActual.Rows(0).Item("P2Maximetro") = CDbl(dtLecturas.Rows(0).Item("MAXIMA"))
                            ' When EXCESOS is null, P2MaximetroAei and the Exceso flag keep
                            ' whatever the row already held.
                            If Not dtLecturas.Rows(0).Item("EXCESOS") Is DBNull.Value Then
                                If dtLecturas.Rows(0).Item("EXCESOS") <> 0 Then
                                    dtlecturasActual.Rows(0).Item("P2MaximetroAei") = CDbl(dtLecturas.Rows(0).Item("EXCESOS"))

                                    ' The flag turns "S" whenever the closing has an excess,
                                    ' whatever the row held before.
                                    dtlecturasActual.Rows(0).Item("Exceso") = "S"
                                Else
                                    ' Or evaluates both sides, so the right side guards its own
                                    ' comparison with AndAlso, and DBNull is never compared to a
                                    ' string. A row already marked "S" keeps it when this closing
                                    ' has no excess.
                                    If dtlecturasActual.Rows(0).Item("Exceso") Is DBNull.Value Or (Not dtlecturasActual.Rows(0).Item("Exceso") Is DBNull.Value AndAlso dtlecturasActual.Rows(0).Item("Exceso") <> "S") Then
                                        dtlecturasActual.Rows(0).Item("Exceso") = "N"
                                    End If

                                    ' The field is cleared so that the rescaling below leaves it
                                    ' null.
                                    dtlecturasActual.Rows(0).Item("P2MaximetroAei") = DBNull.Value
                                End If
                            End If

                            ' Stored values are divided by 1000 and passed to RoundSys with 3
                            ' decimals; for example, 15432 is stored as 15.432. Null fields
                            ' are left null.
                            If IsDBNull(dtlecturasActual.Rows(0).Item("P2MaximetroAei")) = False Then dtlecturasActual.Rows(0).Item("P2MaximetroAei") = RoundSys((dtlecturasActual.Rows(0).Item("P2MaximetroAei") / 1000), 3)
                            ' P2Maximetro always holds MAXIMA at this point. Only P2 values are
                            ' rescaled, and the other periods keep the 0 set above.
                            If IsDBNull(dtlecturasActual.Rows(0).Item("P2Maximetro")) = False Then dtlecturasActual.Rows(0).Item("P2Maximetro") = RoundSys((dtlecturasActual.Rows(0).Item("P2Maximetro") / 1000), 3)
                        End If
                    ' These tariffs fill P1 to P3 from the first three reparto rows; P4 to P6 keep
                    ' the zeros set above.
                    Case "004", "006"
                        ' Each period gets its percentage of the single ACTIVAABS total. For
                        ' example, ACTIVAABS 1000 with percentages 20, 30 and 50 gives 200, 300
                        ' and 500.
                        dtlecturasActual.Rows(0).Item("P1ActivaActual") = Math.Round(dtLecturas.Rows(0).Item("ACTIVAABS") * (dtRepartos.Rows(0).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P2ActivaActual") = Math.Round(dtLecturas.Rows(0).Item("ACTIVAABS") * (dtRepartos.Rows(1).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P3ActivaActual") = Math.Round(dtLecturas.Rows(0).Item("ACTIVAABS") * (dtRepartos.Rows(2).Item("Porcentaje") / 100))

                        ' Exported energy is split with the same three percentages.
                        dtlecturasActual.Rows(0).Item("P1SalidaActual") = Math.Round(dtLecturas.Rows(0).Item("EXCESOS") * (dtRepartos.Rows(0).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P2SalidaActual") = Math.Round(dtLecturas.Rows(0).Item("EXCESOS") * (dtRepartos.Rows(1).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P3SalidaActual") = Math.Round(dtLecturas.Rows(0).Item("EXCESOS") * (dtRepartos.Rows(2).Item("Porcentaje") / 100))
                        If Reactiva = True Then
                            ' Each reactive period takes its percentage of REACTIVA1ABS, plus
                            ' REACTIVA4ABS when tipoReactiva is True. For example, 400 + 100 at
                            ' 30% gives 150.
                            dtlecturasActual.Rows(0).Item("P1ReactivaActual") = Math.Round((dtLecturas.Rows(0).Item("REACTIVA1ABS") _
                                                                                       + IIf(tipoReactiva = True, dtLecturas.Rows(0).Item("REACTIVA4ABS"), 0)) _
                                                                                       * (dtRepartos.Rows(0).Item("Porcentaje") / 100))
                            dtlecturasActual.Rows(0).Item("P2ReactivaActual") = Math.Round((dtLecturas.Rows(0).Item("REACTIVA1ABS") _
                                                                                           + IIf(tipoReactiva = True, dtLecturas.Rows(0).Item("REACTIVA4ABS"), 0)) _
                                                                                           * (dtRepartos.Rows(1).Item("Porcentaje") / 100))
                            dtlecturasActual.Rows(0).Item("P3ReactivaActual") = Math.Round((dtLecturas.Rows(0).Item("REACTIVA1ABS") _
                                                                                           + IIf(tipoReactiva = True, dtLecturas.Rows(0).Item("REACTIVA4ABS"), 0)) _
                                                                                           * (dtRepartos.Rows(2).Item("Porcentaje") / 100))
                        End If
                        If Maximetro = True Then

                            ' Maximum demand here comes from dtLecturas rows 1 and 2, not row 0,
                            ' so at least three rows are needed. P2Maximetro is not set and keeps
                            ' the 0 written above.
                            dtlecturasActual.Rows(0).Item("P1Maximetro") = CDbl(dtLecturas.Rows(1).Item("MAXIMA"))
                            dtlecturasActual.Rows(0).Item("P3Maximetro") = CDbl(dtLecturas.Rows(2).Item("MAXIMA"))
                            ' The excess test reads row 0, but the stored Aei values come from
                            ' rows 1 and 2.
                            If Not dtLecturas.Rows(0).Item("EXCESOS") Is DBNull.Value Then
                                If dtLecturas.Rows(0).Item("EXCESOS") <> 0 Then
                                    dtlecturasActual.Rows(0).Item("P1MaximetroAei") = CDbl(dtLecturas.Rows(1).Item("EXCESOS"))
                                    dtlecturasActual.Rows(0).Item("P3MaximetroAei") = CDbl(dtLecturas.Rows(2).Item("EXCESOS"))
                                    dtlecturasActual.Rows(0).Item("Exceso") = "S"
                                Else
                                    If dtlecturasActual.Rows(0).Item("Exceso") Is DBNull.Value Or (Not dtlecturasActual.Rows(0).Item("Exceso") Is DBNull.Value AndAlso dtlecturasActual.Rows(0).Item("Exceso") <> "S") Then
                                        dtlecturasActual.Rows(0).Item("Exceso") = "N"
                                    End If
                                    ' Only P1 and P3 Aei are cleared, matching the two periods set
                                    ' in the branch above.
                                    dtlecturasActual.Rows(0).Item("P1MaximetroAei") = DBNull.Value
                                    dtlecturasActual.Rows(0).Item("P3MaximetroAei") = DBNull.Value
                                End If
                            End If

                            ' The rescaling covers P1 and P3 only. P2Maximetro stays at 0.
                            If IsDBNull(dtlecturasActual.Rows(0).Item("P1MaximetroAei")) = False Then dtlecturasActual.Rows(0).Item("P1MaximetroAei") = RoundSys((dtlecturasActual.Rows(0).Item("P1MaximetroAei") / 1000), 3)
                            If IsDBNull(dtlecturasActual.Rows(0).Item("P1Maximetro")) = False Then dtlecturasActual.Rows(0).Item("P1Maximetro") = RoundSys((dtlecturasActual.Rows(0).Item("P1Maximetro") / 1000), 3)


                            If IsDBNull(dtlecturasActual.Rows(0).Item("P3MaximetroAei")) = False Then dtlecturasActual.Rows(0).Item("P3MaximetroAei") = RoundSys((dtlecturasActual.Rows(0).Item("P3MaximetroAei") / 1000), 3)
                            If IsDBNull(dtlecturasActual.Rows(0).Item("P3Maximetro")) = False Then dtlecturasActual.Rows(0).Item("P3Maximetro") = RoundSys((dtlecturasActual.Rows(0).Item("P3Maximetro") / 1000), 3)
                        End If
                    ' Tariff "003" fills P1 to P3 from the first three reparto rows, as the "004"
                    ' and "006" case does.
                    Case "003"
                        ' The energy split is the same as in the "004"/"006" case. Only the
                        ' maximum demand handling below differs.
                        dtlecturasActual.Rows(0).Item("P1ActivaActual") = Math.Round(dtLecturas.Rows(0).Item("ACTIVAABS") * (dtRepartos.Rows(0).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P2ActivaActual") = Math.Round(dtLecturas.Rows(0).Item("ACTIVAABS") * (dtRepartos.Rows(1).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P3ActivaActual") = Math.Round(dtLecturas.Rows(0).Item("ACTIVAABS") * (dtRepartos.Rows(2).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P1SalidaActual") = Math.Round(dtLecturas.Rows(0).Item("EXCESOS") * (dtRepartos.Rows(0).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P2SalidaActual") = Math.Round(dtLecturas.Rows(0).Item("EXCESOS") * (dtRepartos.Rows(1).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P3SalidaActual") = Math.Round(dtLecturas.Rows(0).Item("EXCESOS") * (dtRepartos.Rows(2).Item("Porcentaje") / 100))
                        ' The reactive split follows the same pattern as active energy, with
                        ' REACTIVA4ABS added when tipoReactiva is True.
                        If Reactiva = True Then
                            dtlecturasActual.Rows(0).Item("P1ReactivaActual") = Math.Round((dtLecturas.Rows(0).Item("REACTIVA1ABS") _
                                                                                           + IIf(tipoReactiva = True, dtLecturas.Rows(0).Item("REACTIVA4ABS"), 0)) _
                                                                                           * (dtRepartos.Rows(0).Item("Porcentaje") / 100))
                            dtlecturasActual.Rows(0).Item("P2ReactivaActual") = Math.Round((dtLecturas.Rows(0).Item("REACTIVA1ABS") _
                                                                                           + IIf(tipoReactiva = True, dtLecturas.Rows(0).Item("REACTIVA4ABS"), 0)) _
                                                                                           * (dtRepartos.Rows(1).Item("Porcentaje") / 100))
                            dtlecturasActual.Rows(0).Item("P3ReactivaActual") = Math.Round((dtLecturas.Rows(0).Item("REACTIVA1ABS") _
                                                                                           + IIf(tipoReactiva = True, dtLecturas.Rows(0).Item("REACTIVA4ABS"), 0)) _
                                                                                           * (dtRepartos.Rows(2).Item("Porcentaje") / 100))
                        End If
                        If Maximetro = True Then

                            ' Only P1Maximetro is filled, from row 0; P2 and P3 keep 0.
                            dtlecturasActual.Rows(0).Item("P1Maximetro") = CDbl(dtLecturas.Rows(0).Item("MAXIMA"))

                            If Not dtLecturas.Rows(0).Item("EXCESOS") Is DBNull.Value Then
                                ' A non-zero excess fills P1 to P3 Aei from dtLecturas rows 1 to
                                ' 3, so this path needs four rows.
                                If dtLecturas.Rows(0).Item("EXCESOS") <> 0 Then
                                    dtlecturasActual.Rows(0).Item("P1MaximetroAei") = CDbl(dtLecturas.Rows(1).Item("EXCESOS"))
                                    dtlecturasActual.Rows(0).Item("P2MaximetroAei") = CDbl(dtLecturas.Rows(2).Item("EXCESOS"))
                                    dtlecturasActual.Rows(0).Item("P3MaximetroAei") = CDbl(dtLecturas.Rows(3).Item("EXCESOS"))
                                    dtlecturasActual.Rows(0).Item("Exceso") = "S"
                                Else
                                    If dtlecturasActual.Rows(0).Item("Exceso") Is DBNull.Value Or (Not dtlecturasActual.Rows(0).Item("Exceso") Is DBNull.Value AndAlso dtlecturasActual.Rows(0).Item("Exceso") <> "S") Then
                                        dtlecturasActual.Rows(0).Item("Exceso") = "N"
                                    End If
                                    dtlecturasActual.Rows(0).Item("P1MaximetroAei") = DBNull.Value
                                    dtlecturasActual.Rows(0).Item("P2MaximetroAei") = DBNull.Value
                                    dtlecturasActual.Rows(0).Item("P3MaximetroAei") = DBNull.Value
                                End If
                            End If


                            If IsDBNull(dtlecturasActual.Rows(0).Item("P1MaximetroAei")) = False Then dtlecturasActual.Rows(0).Item("P1MaximetroAei") = RoundSys((dtlecturasActual.Rows(0).Item("P1MaximetroAei") / 1000), 3)
                            If IsDBNull(dtlecturasActual.Rows(0).Item("P1Maximetro")) = False Then dtlecturasActual.Rows(0).Item("P1Maximetro") = RoundSys((dtlecturasActual.Rows(0).Item("P1Maximetro") / 1000), 3)

                            ' P2Maximetro is 0 here, so rescaling leaves it at 0. P2MaximetroAei
                            ' is rescaled only when it was filled above or was already stored.
                            If IsDBNull(dtlecturasActual.Rows(0).Item("P2MaximetroAei")) = False Then dtlecturasActual.Rows(0).Item("P2MaximetroAei") = RoundSys((dtlecturasActual.Rows(0).Item("P2MaximetroAei") / 1000), 3)
                            If IsDBNull(dtlecturasActual.Rows(0).Item("P2Maximetro")) = False Then dtlecturasActual.Rows(0).Item("P2Maximetro") = RoundSys((dtlecturasActual.Rows(0).Item("P2Maximetro") / 1000), 3)

                            If IsDBNull(dtlecturasActual.Rows(0).Item("P3MaximetroAei")) = False Then dtlecturasActual.Rows(0).Item("P3MaximetroAei") = RoundSys((dtlecturasActual.Rows(0).Item("P3MaximetroAei") / 1000), 3)
                            If IsDBNull(dtlecturasActual.Rows(0).Item("P3Maximetro")) = False Then dtlecturasActual.Rows(0).Item("P3Maximetro") = RoundSys((dtlecturasActual.Rows(0).Item("P3Maximetro") / 1000), 3)
                        End If
                    ' Any tariff not listed is treated as six-period and needs six reparto rows.
                    Case Else
                        ' Six reparto rows are read in order; with fewer, the index error abandons
                        ' the save.
                        dtlecturasActual.Rows(0).Item("P1ActivaActual") = Math.Round(dtLecturas.Rows(0).Item("ACTIVAABS") * (dtRepartos.Rows(0).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P2ActivaActual") = Math.Round(dtLecturas.Rows(0).Item("ACTIVAABS") * (dtRepartos.Rows(1).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P3ActivaActual") = Math.Round(dtLecturas.Rows(0).Item("ACTIVAABS") * (dtRepartos.Rows(2).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P4ActivaActual") = Math.Round(dtLecturas.Rows(0).Item("ACTIVAABS") * (dtRepartos.Rows(3).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P5ActivaActual") = Math.Round(dtLecturas.Rows(0).Item("ACTIVAABS") * (dtRepartos.Rows(4).Item("Porcentaje") / 100))

                        ' For example, ACTIVAABS 3000 at 10% gives 300 for P6.
                        dtlecturasActual.Rows(0).Item("P6ActivaActual") = Math.Round(dtLecturas.Rows(0).Item("ACTIVAABS") * (dtRepartos.Rows(5).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P1SalidaActual") = Math.Round(dtLecturas.Rows(0).Item("EXCESOS") * (dtRepartos.Rows(0).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P2SalidaActual") = Math.Round(dtLecturas.Rows(0).Item("EXCESOS") * (dtRepartos.Rows(1).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P3SalidaActual") = Math.Round(dtLecturas.Rows(0).Item("EXCESOS") * (dtRepartos.Rows(2).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P4SalidaActual") = Math.Round(dtLecturas.Rows(0).Item("EXCESOS") * (dtRepartos.Rows(3).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P5SalidaActual") = Math.Round(dtLecturas.Rows(0).Item("EXCESOS") * (dtRepartos.Rows(4).Item("Porcentaje") / 100))

                        dtlecturasActual.Rows(0).Item("P6SalidaActual") = Math.Round(dtLecturas.Rows(0).Item("EXCESOS") * (dtRepartos.Rows(5).Item("Porcentaje") / 100))

                        If Reactiva = True Then
                            ' The reactive split repeats the six percentages, with the same IIf
                            ' addition as the other cases.
                            dtlecturasActual.Rows(0).Item("P1ReactivaActual") = Math.Round((dtLecturas.Rows(0).Item("REACTIVA1ABS") _
                                                                                           + IIf(tipoReactiva = True, dtLecturas.Rows(0).Item("REACTIVA4ABS"), 0)) _
                                                                                           * (dtRepartos.Rows(0).Item("Porcentaje") / 100))
                            dtlecturasActual.Rows(0).Item("P2ReactivaActual") = Math.Round((dtLecturas.Rows(0).Item("REACTIVA1ABS") _
                                                                                           + IIf(tipoReactiva = True, dtLecturas.Rows(0).Item("REACTIVA4ABS"), 0)) _
                                                                                           * (dtRepartos.Rows(1).Item("Porcentaje") / 100))
                            dtlecturasActual.Rows(0).Item("P3ReactivaActual") = Math.Round((dtLecturas.Rows(0).Item("REACTIVA1ABS") _
                                                                                           + IIf(tipoReactiva = True, dtLecturas.Rows(0).Item("REACTIVA4ABS"), 0)) _
                                                                                           * (dtRepartos.Rows(2).Item("Porcentaje") / 100))
                            dtlecturasActual.Rows(0).Item("P4ReactivaActual") = Math.Round((dtLecturas.Rows(0).Item("REACTIVA1ABS") _
                                                                                           + IIf(tipoReactiva = True, dtLecturas.Rows(0).Item("REACTIVA4ABS"), 0)) _
                                                                                           * (dtRepartos.Rows(3).Item("Porcentaje") / 100))
                            dtlecturasActual.Rows(0).Item("P5ReactivaActual") = Math.Round((dtLecturas.Rows(0).Item("REACTIVA1ABS") _
                                                                                           + IIf(tipoReactiva = True, dtLecturas.Rows(0).Item("REACTIVA4ABS"), 0)) _
                                                                                           * (dtRepartos.Rows(4).Item("Porcentaje") / 100))
                            dtlecturasActual.Rows(0).Item("P6ReactivaActual") = Math.Round((dtLecturas.Rows(0).Item("REACTIVA1ABS") _
                                                                                           + IIf(tipoReactiva = True, dtLecturas.Rows(0).Item("REACTIVA4ABS"), 0)) _
                                                                                           * (dtRepartos.Rows(5).Item("Porcentaje") / 100))
                        End If
                        If Maximetro = True Then

                            ' Only P1Maximetro is taken, from row 0; P2 to P6 keep 0.
                            dtlecturasActual.Rows(0).Item("P1Maximetro") = CDbl(dtLecturas.Rows(0).Item("MAXIMA"))


                            If Not dtLecturas.Rows(0).Item("EXCESOS") Is DBNull.Value Then
                                If dtLecturas.Rows(0).Item("EXCESOS") <> 0 Then
                                    ' Excess values come from dtLecturas rows 1 to 6, so this path
                                    ' needs seven rows.
                                    dtlecturasActual.Rows(0).Item("P1MaximetroAei") = CDbl(dtLecturas.Rows(1).Item("EXCESOS"))
                                    dtlecturasActual.Rows(0).Item("P2MaximetroAei") = CDbl(dtLecturas.Rows(2).Item("EXCESOS"))
                                    dtlecturasActual.Rows(0).Item("P3MaximetroAei") = CDbl(dtLecturas.Rows(3).Item("EXCESOS"))
                                    dtlecturasActual.Rows(0).Item("P4MaximetroAei") = CDbl(dtLecturas.Rows(4).Item("EXCESOS"))
                                    dtlecturasActual.Rows(0).Item("P5MaximetroAei") = CDbl(dtLecturas.Rows(5).Item("EXCESOS"))
                                    dtlecturasActual.Rows(0).Item("P6MaximetroAei") = CDbl(dtLecturas.Rows(6).Item("EXCESOS"))
                                    dtlecturasActual.Rows(0).Item("Exceso") = "S"
                                Else
                                    If dtlecturasActual.Rows(0).Item("Exceso") Is DBNull.Value Or (Not dtlecturasActual.Rows(0).Item("Exceso") Is DBNull.Value AndAlso dtlecturasActual.Rows(0).Item("Exceso") <> "S") Then
                                        dtlecturasActual.Rows(0).Item("Exceso") = "N"
                                    End If
                                    ' All six Aei fields are cleared, so the rescaling below
                                    ' leaves them null.
                                    dtlecturasActual.Rows(0).Item("P1MaximetroAei") = DBNull.Value
                                    dtlecturasActual.Rows(0).Item("P2MaximetroAei") = DBNull.Value
                                    dtlecturasActual.Rows(0).Item("P3MaximetroAei") = DBNull.Value
                                    dtlecturasActual.Rows(0).Item("P4MaximetroAei") = DBNull.Value
                                    dtlecturasActual.Rows(0).Item("P5MaximetroAei") = DBNull.Value
                                    dtlecturasActual.Rows(0).Item("P6MaximetroAei") = DBNull.Value
                                End If
                            End If


                            ' Each field is rescaled only when it is not null. The five Maximetro
                            ' fields that are not filled stay at 0.
                            If IsDBNull(dtlecturasActual.Rows(0).Item("P1MaximetroAei")) = False Then dtlecturasActual.Rows(0).Item("P1MaximetroAei") = RoundSys((dtlecturasActual.Rows(0).Item("P1MaximetroAei") / 1000), 3)
                            If IsDBNull(dtlecturasActual.Rows(0).Item("P1Maximetro")) = False Then dtlecturasActual.Rows(0).Item("P1Maximetro") = RoundSys((dtlecturasActual.Rows(0).Item("P1Maximetro") / 1000), 3)

                            If IsDBNull(dtlecturasActual.Rows(0).Item("P2MaximetroAei")) = False Then dtlecturasActual.Rows(0).Item("P2MaximetroAei") = RoundSys((dtlecturasActual.Rows(0).Item("P2MaximetroAei") / 1000), 3)
                            If IsDBNull(dtlecturasActual.Rows(0).Item("P2Maximetro")) = False Then dtlecturasActual.Rows(0).Item("P2Maximetro") = RoundSys((dtlecturasActual.Rows(0).Item("P2Maximetro") / 1000), 3)

                            If IsDBNull(dtlecturasActual.Rows(0).Item("P3MaximetroAei")) = False Then dtlecturasActual.Rows(0).Item("P3MaximetroAei") = RoundSys((dtlecturasActual.Rows(0).Item("P3MaximetroAei") / 1000), 3)
                            If IsDBNull(dtlecturasActual.Rows(0).Item("P3Maximetro")) = False Then dtlecturasActual.Rows(0).Item("P3Maximetro") = RoundSys((dtlecturasActual.Rows(0).Item("P3Maximetro") / 1000), 3)

                            If IsDBNull(dtlecturasActual.Rows(0).Item("P4MaximetroAei")) = False Then dtlecturasActual.Rows(0).Item("P4MaximetroAei") = RoundSys((dtlecturasActual.Rows(0).Item("P4MaximetroAei") / 1000), 3)
                            If IsDBNull(dtlecturasActual.Rows(0).Item("P4Maximetro")) = False Then dtlecturasActual.Rows(0).Item("P4Maximetro") = RoundSys((dtlecturasActual.Rows(0).Item("P4Maximetro") / 1000), 3)

                            If IsDBNull(dtlecturasActual.Rows(0).Item("P5MaximetroAei")) = False Then dtlecturasActual.Rows(0).Item("P5MaximetroAei") = RoundSys((dtlecturasActual.Rows(0).Item("P5MaximetroAei") / 1000), 3)
                            If IsDBNull(dtlecturasActual.Rows(0).Item("P5Maximetro")) = False Then dtlecturasActual.Rows(0).Item("P5Maximetro") = RoundSys((dtlecturasActual.Rows(0).Item("P5Maximetro") / 1000), 3)

                            If IsDBNull(dtlecturasActual.Rows(0).Item("P6MaximetroAei")) = False Then dtlecturasActual.Rows(0).Item("P6MaximetroAei") = RoundSys((dtlecturasActual.Rows(0).Item("P6MaximetroAei") / 1000), 3)
                            If IsDBNull(dtlecturasActual.Rows(0).Item("P6Maximetro")) = False Then dtlecturasActual.Rows(0).Item("P6Maximetro") = RoundSys((dtlecturasActual.Rows(0).Item("P6Maximetro") / 1000), 3)
                        End If
                End Select
                ' Meter constants default to multiplier 1 and 10 counter digits when the ABONADOS
                ' row is missing, duplicated or holds null. Comercializadora is set only when
                ' exactly one row matches.
                Dim dtdatosExtraAbonados As New SqlClient.SqlCommand("SELECT CODABONADO, EMPPEAJE, acfactura, ncc_acti, n_cc_reac, CTEACTI, CTE_REAC FROM ABONADOS WHERE EMPRESA=@EMPRESA AND CODABONADO=@CODABONADO", db)
                dtdatosExtraAbonados.CommandTimeout = 0
                dtdatosExtraAbonados.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                dtdatosExtraAbonados.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso

                Dim dsdatosExtraAbonados As New SqlClient.SqlDataAdapter(dtdatosExtraAbonados)
                Dim dtdatosExtraAbonados2 As New DataTable

                dsdatosExtraAbonados.Fill(dtdatosExtraAbonados2)
                Dim ctact As Integer = 1
                Dim nccact As Integer = 10
                Dim ctereac As Integer = 1
                Dim nccreac As Integer = 10
                ' With zero rows or more than one row, the defaults stay in force and
                ' Comercializadora is left unchanged.
                If dtdatosExtraAbonados2.Rows.Count = 1 Then
                    dtlecturasActual.Rows(0).Item("Comercializadora") = dtdatosExtraAbonados2.Rows(0).Item("EmpPeaje")
                    If Not dtdatosExtraAbonados2.Rows(0).Item("CTEACTI") Is DBNull.Value Then
                        ctact = dtdatosExtraAbonados2.Rows(0).Item("CTEACTI")
                    End If
                    If Not dtdatosExtraAbonados2.Rows(0).Item("CTE_REAC") Is DBNull.Value Then
                        ctereac = dtdatosExtraAbonados2.Rows(0).Item("CTE_REAC")
                    End If
                    If Not dtdatosExtraAbonados2.Rows(0).Item("NCC_ACTI") Is DBNull.Value Then
                        nccact = dtdatosExtraAbonados2.Rows(0).Item("NCC_ACTI")
                    End If
                    If Not dtdatosExtraAbonados2.Rows(0).Item("N_CC_REAC") Is DBNull.Value Then
                        nccreac = dtdatosExtraAbonados2.Rows(0).Item("N_CC_REAC")
                    End If


                End If
                ' Consumption for each of the six periods is actual minus anterior, times the
                ' meter constant. A null actual gives 0 consumption, and a null anterior is
                ' written back as 0 before the comparison. Active and exported energy use ctact
                ' and nccact; reactive uses ctereac and nccreac.
                For p = 1 To 6

                    ' The active and exported actuals were set to numbers in both branches above.
                    ' The null checks matter for opening values copied straight from a null
                    ' previous value, and for reactive actuals left null when Reactiva is off.
                    If Not dtlecturasActual.Rows(0).Item("P" & p & "ActivaActual") Is DBNull.Value Then
                        If dtlecturasActual.Rows(0).Item("P" & p & "ActivaAnterior") Is DBNull.Value Then
                            ' Writing 0 back means the saved row shows 0 instead of null for that
                            ' opening value.
                            dtlecturasActual.Rows(0).Item("P" & p & "ActivaAnterior") = 0
                        End If
                        ' This is a late-bound comparison of the two Object column values.
                        If dtlecturasActual.Rows(0).Item("P" & p & "ActivaActual") >= dtlecturasActual.Rows(0).Item("P" & p & "ActivaAnterior") Then
                            dtlecturasActual.Rows(0).Item("P" & p & "ActivaConsumo") = (dtlecturasActual.Rows(0).Item("P" & p & "ActivaActual") - dtlecturasActual.Rows(0).Item("P" & p & "ActivaAnterior")) * ctact
                        Else
                            ' Rollover: when the new reading is below the previous one, the
                            ' counter is taken to have wrapped at 10 ^ nccact. For example, nccact
                            ' = 5, anterior 99900 and actual 150 give (100000 - 99900) + 150 =
                            ' 250, then multiplied by ctact. The result is a Double, because ^
                            ' always returns Double.
                            dtlecturasActual.Rows(0).Item("P" & p & "ActivaConsumo") = ((10 ^ nccact - dtlecturasActual.Rows(0).Item("P" & p & "ActivaAnterior")) + dtlecturasActual.Rows(0).Item("P" & p & "ActivaActual")) * ctact

                        End If
                    Else
                        ' Periods with no actual reading count zero consumption.
                        dtlecturasActual.Rows(0).Item("P" & p & "ActivaConsumo") = 0
                    End If


                    If Not dtlecturasActual.Rows(0).Item("P" & p & "SalidaActual") Is DBNull.Value Then
                        If dtlecturasActual.Rows(0).Item("P" & p & "SalidaAnterior") Is DBNull.Value Then
                            dtlecturasActual.Rows(0).Item("P" & p & "SalidaAnterior") = 0
                        End If
                        If dtlecturasActual.Rows(0).Item("P" & p & "SalidaActual") >= dtlecturasActual.Rows(0).Item("P" & p & "SalidaAnterior") Then
                            ' For example, SalidaAnterior 400, SalidaActual 650 and ctact 1 give
                            ' 250 for both fields.
                            dtlecturasActual.Rows(0).Item("P" & p & "SalidaConsumo") = (dtlecturasActual.Rows(0).Item("P" & p & "SalidaActual") - dtlecturasActual.Rows(0).Item("P" & p & "SalidaAnterior")) * ctact
                            ' ExcedenteP always receives the same value as SalidaConsumo, in both
                            ' the normal and the rollover branch.
                            dtlecturasActual.Rows(0).Item("ExcedenteP" & p) = (dtlecturasActual.Rows(0).Item("P" & p & "SalidaActual") - dtlecturasActual.Rows(0).Item("P" & p & "SalidaAnterior")) * ctact

                        Else
                            dtlecturasActual.Rows(0).Item("P" & p & "SalidaConsumo") = ((10 ^ nccact - dtlecturasActual.Rows(0).Item("P" & p & "SalidaAnterior")) + dtlecturasActual.Rows(0).Item("P" & p & "SalidaActual")) * ctact
                            dtlecturasActual.Rows(0).Item("ExcedenteP" & p) = ((10 ^ nccact - dtlecturasActual.Rows(0).Item("P" & p & "SalidaAnterior")) + dtlecturasActual.Rows(0).Item("P" & p & "SalidaActual")) * ctact


                        End If

                    Else
                        ' Both exported fields are zeroed together, so they stay equal on every
                        ' path.
                        dtlecturasActual.Rows(0).Item("P" & p & "SalidaConsumo") = 0
                        dtlecturasActual.Rows(0).Item("ExcedenteP" & p) = 0

                    End If

                    ' With Reactiva off on a new row, the reactive actual is still null, so this
                    ' check leads to 0 consumption.
                    If Not dtlecturasActual.Rows(0).Item("P" & p & "ReactivaActual") Is DBNull.Value Then
                        If dtlecturasActual.Rows(0).Item("P" & p & "ReactivaAnterior") Is DBNull.Value Then
                            dtlecturasActual.Rows(0).Item("P" & p & "ReactivaAnterior") = 0
                        End If
                        If dtlecturasActual.Rows(0).Item("P" & p & "ReactivaActual") >= dtlecturasActual.Rows(0).Item("P" & p & "ReactivaAnterior") Then
                            dtlecturasActual.Rows(0).Item("P" & p & "ReactivaConsumo") = (dtlecturasActual.Rows(0).Item("P" & p & "ReactivaActual") - dtlecturasActual.Rows(0).Item("P" & p & "ReactivaAnterior")) * ctereac

                        Else
                            ' Reactive rollover uses nccreac. For example, with nccreac 6,
                            ' anterior 999950 and actual 20, the result is (1000000 - 999950) + 20
                            ' = 70 before multiplying by ctereac.
                            dtlecturasActual.Rows(0).Item("P" & p & "ReactivaConsumo") = ((10 ^ nccreac - dtlecturasActual.Rows(0).Item("P" & p & "ReactivaAnterior")) + dtlecturasActual.Rows(0).Item("P" & p & "ReactivaActual")) * ctereac

                        End If

                    Else
                        dtlecturasActual.Rows(0).Item("P" & p & "ReactivaConsumo") = 0
                    End If
                Next
                ' The commands are generated from daLecturasActual's SELECT *, so LECTURAS needs a
                ' primary key for the update and delete commands. Update writes only the changed
                ' or added row.
                Dim cb As New SqlClient.SqlCommandBuilder(dslecturas)
                dslecturas.UpdateCommand = cb.GetUpdateCommand
                dslecturas.InsertCommand = cb.GetInsertCommand
                dslecturas.DeleteCommand = cb.GetDeleteCommand
                ' Update runs on the open shared connection and leaves it open. The added row is
                ' inserted, and a changed row is updated.
                dslecturas.Update(dtlecturasActual)
                ' The function returns False after a save, the same value as on the skip and error
                ' paths.
                Return False


            Else
                ' The message is built here only. This is the path that returns True.
                If ClientesNoTraspasados = "" Then
                    ClientesNoTraspasados = "No se encontro lectura anterior para los siguientes clientes: " & ClienteTraspaso
                Else
                    ClientesNoTraspasados = ClientesNoTraspasados & " , " & ClienteTraspaso
                End If

                ' True is the only signal to the caller that no previous reading was found.
                Return True


            End If
        Catch ex As Exception
            ' The error is only shown; the function then returns False, the same value as a
            ' successful save.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Function
#End Region


End Class

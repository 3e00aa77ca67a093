' Transfers one subscriber's imported closing reading into the LECTURAS row for period año/mes,
' building it from the dtLecturas table and the subscriber's reading for the previous period. The
' function works out the previous period, picks the old and new tariff codes from the subscriber's
' history, and may relabel an older stored reading as the previous period so that later queries
' find it. Anterior values come from that previous reading, either carried period by period or
' redistributed by RepartoConsumo percentages when the tariff changed. Actual values come from
' dtLecturas by tariff-specific rules, and consumption columns are then derived with meter
' rollover and ABONADOS multipliers before a command builder saves the row.
Imports System.Data
Imports System.Data.SqlClient
Imports Ionic.Zip
Imports System.Data.OleDb
Imports ClosedXML.Excel
Imports System
Imports System.Object
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Math
Imports C1.Win.C1TrueDBGrid

Partial Public Class frmImportarCierres
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Row 0 of dtLecturas must hold FECHAFIN, ACTIVAABS and EXCESOS, and depending on the tariff
    ''' branch up to six more rows are read by index. año and mes name the target period, and
    ''' MesBimes 1 means a twelve-period year, while any other value wraps to period 6. The function
    ''' returns False after saving, when an existing reading is left alone, and after any exception.
    ''' It returns True only when no reading exists for the previous period.
    ''' </summary>
    Function TraspasoLecturasCViejoTNueva(ByVal dtLecturas As DataTable, ByVal fechaLectura As Date, ByVal ClienteTraspaso As String, ByVal TipoContrato As Integer, ByVal periodos As Integer,
                                Optional Reactiva As Boolean = False,
                                Optional Maximetro As Boolean = False, Optional MesBimes As Integer = 1, Optional TarifaActual As String = "", Optional año As Integer = 2000, Optional mes As Integer = 1) As Boolean
        ' Every failure inside, such as a missing row in dtLecturas or RepartoConsumo or a
        ' non-numeric client code, lands in the Catch below and yields False.
        Try
            ' sinLectura starts empty, and the two tariff codes are filled by the history check
            ' before anything compares them.
            Dim sinLectura As String = "", tarifaofertaAct As String = "", tarifaofertaAnt As String = ""

            ' The fechaLectura argument is always replaced by FECHAFIN of the first dtLecturas
            ' row, so callers cannot choose the stored date through the parameter.
            If chkFechaCierreMenos1.Checked Then
                ' FECHAFIN is converted to a string and back to a Date, so its text must parse
                ' under the current culture.
                fechaLectura = dtLecturas.Rows(0)("FECHAFIN").ToString
                fechaLectura = fechaLectura.AddDays(-1)   ' restamos un dia porq sino se le carga como mes siguente
                ' Assigning the short date string back to the Date drops the time part, so the
                ' value becomes midnight of that day.
                fechaLectura = fechaLectura.ToShortDateString
            Else
                ' Same conversion as the checked branch but without the one-day shift.
                fechaLectura = dtLecturas.Rows(0)("FECHAFIN").ToString
                fechaLectura = fechaLectura.ToShortDateString
            End If


            ' Computes the previous period. Mes 1 wraps to 12 with MesBimes 1, or to 6 otherwise,
            ' and the year drops by one. With año 2000, mes 1 and MesBimes 1 the result is
            ' 1999/12, while mes 5 gives 2000/4 in the same year.
            Dim añoA As Integer = año, bimA As Integer = mes
            If bimA = 1 Then
                If MesBimes = 1 Then
                    bimA = 12
                Else
                    bimA = 6
                End If
                añoA = añoA - 1
            Else
                bimA = bimA - 1
            End If


            ' vamos comprobar las fechas de traspasos por si el cliente a cambiado entre meses en ese caso cogeremos la tarifa actual.
            Dim Sql As New SqlCommand("Select a.FechaTraspaso,T.TarifaXML from [ABONADOS HISTORICO] a left join TarifasAccesoCNE T on a.TarifaPeaje = T.Codigo  
                WHERE a.EMPRESA=@EMPRESA AND a.CODABONADO=@CODABONADO and a.cambioTD = 1  order by a.FechaTraspaso desc", db)
            ' A CommandTimeout of 0 lets the query run without a time limit, and every command
            ' below does the same.
            Sql.CommandTimeout = 0
            Sql.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            ' ClienteTraspaso is a string but is bound as an Int parameter, so a non-numeric code
            ' fails at execution and goes to the Catch.
            Sql.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso
            If db.State <> ConnectionState.Open Then db.Open()
            Dim daT As New SqlDataAdapter(Sql)
            Dim dt As New DataTable
            ' The history rows come newest first, so only Rows(0), the most recent tariff change,
            ' is looked at below.
            daT.Fill(dt)
            If dt.Rows.Count > 0 Then
                ' The latest tariff change counts only when it falls strictly inside the reading
                ' period: after fechaLectura minus MesBimes months and before fechaLectura. In
                ' that case the old and new tariffs differ. For a reading on the 15th with
                ' MesBimes 1, a change after the 15th of the previous month and before the reading
                ' date qualifies. Otherwise both codes take the tariff from the history. With no
                ' history row, both take TarifaActual.
                If dt.Rows(0).Item("FechaTraspaso") > fechaLectura.AddMonths(-MesBimes) And dt.Rows(0).Item("FechaTraspaso") < fechaLectura Then
                    tarifaofertaAct = TarifaActual
                    tarifaofertaAnt = dt.Rows(0).Item("TarifaXML").ToString
                Else

                    ' When the latest change falls outside the window, both codes take the
                    ' historic tariff and the same-tariff carry-over branch is used later.
                    tarifaofertaAnt = dt.Rows(0).Item("TarifaXML").ToString
                    tarifaofertaAct = dt.Rows(0).Item("TarifaXML").ToString

                End If
            Else
                ' With no history row, both codes are equal, so Anterior values are carried per
                ' period instead of being redistributed.
                tarifaofertaAnt = TarifaActual
                tarifaofertaAct = TarifaActual
            End If

            ' This counts how many readings already exist for the target period, which decides
            ' between preparing the previous reading and the overwrite check.
            Dim sqlcomm As New SqlCommand("SELECT COUNT(*) FROM LECTURAS WHERE EMPRESA=@EMPRESA AND AÑOLECTURA=@AÑOLECTURA AND BIMLECTURA=@BIMLECTURA AND CODABONADO=@CODABONADO", db)
            sqlcomm.CommandTimeout = 0
            sqlcomm.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            sqlcomm.Parameters.Add("@AÑOLECTURA", SqlDbType.Int).Value = año
            sqlcomm.Parameters.Add("@BIMLECTURA", SqlDbType.Int).Value = mes
            sqlcomm.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso
            Dim existeLectura As Boolean
            existeLectura = False
            If sqlcomm.ExecuteScalar > 0 Then  'si ya hay lectura no podemos realizar el traspaso pero si que existe la lectura anterior
                existeLectura = True
            End If

            ' With no reading yet for the target period, the newest reading at or before the
            ' previous period is found so that it can serve as the Anterior source.
            If Not existeLectura Then
                ' The WHERE clause compares year and period as a pair, and sorting by both
                ' descending puts the closest earlier reading in Rows(0).
                Dim cmba As New SqlClient.SqlCommand("SELECT * FROM LECTURAS WHERE EMPRESA=@EMPRESA AND (AÑOLECTURA<@AÑOLECTURA OR (AÑOLECTURA=@AÑOLECTURA AND BIMLECTURA<=@BIMLECTURA)) AND CODABONADO=@CODABONADO OrDER BY AÑOLECTURA DESC, BIMLECTURA DESC", db)
                cmba.CommandTimeout = 0
                cmba.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmba.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso
                cmba.Parameters.Add("@AÑOLECTURA", SqlDbType.Int).Value = añoA
                cmba.Parameters.Add("@BIMLECTURA", SqlDbType.Int).Value = bimA
                Dim dap As New SqlClient.SqlDataAdapter(cmba)
                Dim dtp As New DataTable
                dap.Fill(dtp)
                If dtp.Rows.Count > 0 Then
                    Dim añoVal As Integer = dtp.Rows(0).Item("AñoLectura")
                    Dim mesVal As Integer = dtp.Rows(0).Item("BimLectura")
                    ' If the closest reading is older than the previous period, it is relabelled
                    ' as that period. For example, with a previous period of 4 and the newest
                    ' stored reading at period 2 of the same year, that row moves to period 4 so
                    ' the query at 125 finds it.
                    If mesVal <> bimA OrElse añoVal <> añoA Then
                        Dim cmdLT As New SqlCommand("UPDATE LECTURAS SET AÑOLECTURA=@AÑOANT, BIMLECTURA=@MESANT WHERE EMPRESA=@EMPRESA AND CODABONADO=@ABONADO AND AÑOLECTURA=@AÑO AND BIMLECTURA=@BIM", db)
                        cmdLT.CommandTimeout = 0
                        cmdLT.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                        cmdLT.Parameters.Add("@ABONADO", SqlDbType.Int).Value = ClienteTraspaso
                        cmdLT.Parameters.Add("@AÑO", SqlDbType.Int).Value = añoVal
                        cmdLT.Parameters.Add("@BIM", SqlDbType.Int).Value = mesVal
                        cmdLT.Parameters.Add("@AÑOANT", SqlDbType.Int).Value = añoA
                        cmdLT.Parameters.Add("@MESANT", SqlDbType.Int).Value = bimA
                        If db.State <> ConnectionState.Open Then db.Open()
                        ' The UPDATE runs immediately and is not rolled back if a later step
                        ' fails.
                        cmdLT.ExecuteNonQuery()
                    End If
                End If

            Else
                ' An existing reading for the target period is rewritten unless the overwrite
                ' selector is at index 1, which jumps to yaLect and returns False without touching
                ' anything.
                If cmbOverwrite.SelectedIndex = 1 Then  'NO sobreescribir
                    GoTo yaLect
                End If
            End If


            ' dtLect holds the previous-period reading, with its NULL meter columns read as 0
            ' through ISNULL.
            Dim dtLect As New DataTable

            Dim cmdAL As New SqlCommand("SELECT Empresa,Añolectura,Bimlectura,CodAbonado,FechaLectura,isnull([P1ActivaAnterior],0) as P1ActivaAnterior,isnull([P2ActivaAnterior],0) as P2ActivaAnterior 
            ,isnull([P3ActivaAnterior],0) as P3ActivaAnterior,isnull([P4ActivaAnterior],0) as P4ActivaAnterior,isnull([P5ActivaAnterior],0) as P5ActivaAnterior,isnull([P6ActivaAnterior],0) as P6ActivaAnterior
            ,isnull([P1ActivaActual],0) as P1ActivaActual,isnull([P2ActivaActual],0) as P2ActivaActual,isnull([P3ActivaActual],0) as P3ActivaActual,isnull([P4ActivaActual],0) as P4ActivaActual,isnull([P5ActivaActual],0) as P5ActivaActual,isnull([P6ActivaActual],0) as P6ActivaActual
            ,isnull([P1ActivaConsumo],0) as P1ActivaConsumo,isnull([P2ActivaConsumo],0) as P2ActivaConsumo,isnull([P3ActivaConsumo],0) as P3ActivaConsumo,isnull([P4ActivaConsumo],0) as P4ActivaConsumo,isnull([P5ActivaConsumo],0) as P5ActivaConsumo,isnull([P6ActivaConsumo],0) as P6ActivaConsumo
            ,isnull([P1ReActivaAnterior],0) as P1ReActivaAnterior,isnull([P2ReActivaAnterior],0) as P2ReActivaAnterior,isnull([P3ReActivaAnterior],0) as P3ReActivaAnterior,isnull([P4ReActivaAnterior],0) as P4ActivaAnterior,isnull([P5ReActivaAnterior],0) as P5ReActivaAnterior,isnull([P6ReActivaAnterior],0) as P6ReActivaAnterior
            ,isnull([P1ReActivaActual],0) as P1ReActivaActual,isnull([P2ReActivaActual],0) as P2ReActivaActual,isnull([P3ReActivaActual],0) as P3ReActivaActual,isnull([P4ReActivaActual],0) as P4ReActivaActual,isnull([P5ReActivaActual],0) as P5ReActivaActual,isnull([P6ReActivaActual],0) as P6ReActivaActual
            ,isnull([P1SalidaAnterior],0) as P1SalidaAnterior,isnull([P2SalidaAnterior],0) as P2SalidaAnterior,isnull([P3SalidaAnterior],0) as P3SalidaAnterior,isnull([P4SalidaAnterior],0) as P4SalidaAnterior,isnull([P5SalidaAnterior],0) as P5SalidaAnterior,isnull([P6SalidaAnterior],0) as P6SalidaAnterior
            ,isnull([P1SalidaActual],0) as P1SalidaActual,isnull([P2SalidaActual],0) as P2SalidaActual,isnull([P3SalidaActual],0) as P3SalidaActual,isnull([P4SalidaActual],0) as P4SalidaActual,isnull([P5SalidaActual],0) as P5SalidaActual,isnull([P6SalidaActual],0) as P6SalidaActual    
            FROM LECTURAS WHERE EMPRESA=@EMPRESA AND AÑOLECTURA=@AÑOLECTURA AND BIMLECTURA=@BIMLECTURA AND CODABOnADO=@CODABONADO ", db)
            cmdAL.CommandTimeout = 0
            cmdAL.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            cmdAL.Parameters.Add("@AÑOLECTURA", SqlDbType.Int).Value = añoA
            cmdAL.Parameters.Add("@BIMLECTURA", SqlDbType.Int).Value = bimA
            cmdAL.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso
            Dim DaRL As New SqlDataAdapter(cmdAL)
            DaRL.Fill(dtLect)

            ' Without a previous reading, nothing is written and the code falls through to the
            ' True return below.
            If dtLect.Rows.Count > 0 Then

                Dim dt1 As New DataTable
                ' sqlc1b selects the target-period row with all columns, which the command builder
                ' at 498 needs in order to produce its INSERT and UPDATE statements.
                Dim sqlc1b As New SqlCommand("SELECT * FROM LECTURAS WHERE EMPRESA=@EMPRESA AND AÑOLECTURA=@AÑOLECTURA AND BIMLECTURA=@BIMLECTURA AND CODABOnADO=@CODABONADO ", db)
                sqlc1b.CommandTimeout = 0
                sqlc1b.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                sqlc1b.Parameters.Add("@AÑOLECTURA", SqlDbType.Int).Value = año
                sqlc1b.Parameters.Add("@BIMLECTURA", SqlDbType.Int).Value = mes
                sqlc1b.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso
                Dim daLect As New SqlDataAdapter(sqlc1b)
                Dim LineaA As DataRow
                daLect.Fill(dt1)
                ' If no target row exists, a new one is created with just its key columns. The
                ' update at 502 then inserts it, while an existing row is updated in place.
                If dt1.Rows.Count = 0 Then
                    LineaA = dt1.NewRow
                    LineaA("Empresa") = CodigoEmpresa
                    LineaA("AñoLectura") = año
                    LineaA("BimLectura") = mes
                    LineaA("CodAbonado") = ClienteTraspaso
                    dt1.Rows.Add(LineaA)
                End If
                ' The row is marked with OrigenTG "S", and the previous reading date becomes
                ' FechaLecturaAnt, which links the two periods.
                dt1.Rows(0).Item("OrigenTG") = "S"
                dt1.Rows(0).Item("FechaLecturaAnt") = dtLect.Rows(0).Item("FechaLectura")
                dt1.Rows(0).Item("FechaLectura") = fechaLectura.ToShortDateString
                ' Because fechaLectura holds midnight after the conversion at the top, HoraLectura
                ' always gets the short time text of midnight.
                dt1.Rows(0).Item("HoraLectura") = fechaLectura.ToShortTimeString

                'Traer el reparto de consumos 
                Dim Cmd As New SqlCommand("Select * from RepartoConsumo where Empresa = @EMPRESA and CodigoTarifa = @CODIGOTARIFA and Zona = 1 and Mes = @MES order by Periodo", db)
                Cmd.CommandTimeout = 0
                Cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                ' RepartoConsumo is looked up with the new tariff code converted to Int. Its rows,
                ' ordered by Periodo, give Rows(i-1) as the percentage for period i, so the
                ' six-period paths need at least six rows.
                Cmd.Parameters.Add("@CODIGOTARIFA", SqlDbType.Int).Value = tarifaofertaAct
                Cmd.Parameters.Add("@MES", SqlDbType.Int).Value = mes
                Dim da As New SqlDataAdapter(Cmd)
                Dim dTconsumos As New DataTable
                da.Fill(dTconsumos)

                ' These totals are filled only on the tariff-change path, where they are split by
                ' percentage.
                Dim totalLecturaAct, totalLecturaReat, totalLecturaSalida As Decimal
                totalLecturaAct = 0 : totalLecturaReat = 0 : totalLecturaSalida = 0


                ' With an unchanged tariff, each period's previous Actual becomes the new Anterior
                ' and the current side is reset to 0 until it is filled from dtLecturas. Reactive
                ' columns are touched only when Reactiva is set.
                If tarifaofertaAct = tarifaofertaAnt Then 'Si sigue usando el mismo contrato

                    For indice As Integer = 1 To 6
                        dt1.Rows(0)("P" & indice & "ActivaAnterior") = dtLect.Rows(0)("P" & indice & "ActivaActual")
                        dt1.Rows(0)("P" & indice & "ActivaActual") = 0
                        If Reactiva Then
                            dt1.Rows(0)("P" & indice & "ReactivaAnterior") = dtLect.Rows(0)("P" & indice & "ReactivaActual")
                            dt1.Rows(0)("P" & indice & "ReactivaActual") = 0
                        End If
                        dt1.Rows(0)("P" & indice & "SalidaAnterior") = dtLect.Rows(0)("P" & indice & "SalidaActual")
                        dt1.Rows(0)("P" & indice & "SalidaActual") = 0
                        ' Maximetro is zeroed in both paths so that branches which fill only some
                        ' periods leave 0 rather than the value from a prior run.
                        dt1.Rows(0)("P" & indice & "Maximetro") = 0

                    Next

                Else

                    ' When the tariff changed, the periods of the old and new tariffs do not line
                    ' up, so the six previous readings are added into one total per energy type.
                    totalLecturaAct = (dtLect.Rows(0)("P1ActivaActual") + dtLect.Rows(0)("P2ActivaActual") + dtLect.Rows(0)("P3ActivaActual") + dtLect.Rows(0)("P4ActivaActual") + dtLect.Rows(0)("P5ActivaActual") + dtLect.Rows(0)("P6ActivaActual"))
                    totalLecturaReat = (dtLect.Rows(0)("P1ReactivaActual") + dtLect.Rows(0)("P2ReactivaActual") + dtLect.Rows(0)("P3ReactivaActual") + dtLect.Rows(0)("P4ReactivaActual") + dtLect.Rows(0)("P5ReactivaActual") + dtLect.Rows(0)("P6ReactivaActual"))
                    totalLecturaSalida = (dtLect.Rows(0)("P1SalidaActual") + dtLect.Rows(0)("P2SalidaActual") + dtLect.Rows(0)("P3SalidaActual") + dtLect.Rows(0)("P4SalidaActual") + dtLect.Rows(0)("P5SalidaActual") + dtLect.Rows(0)("P6SalidaActual"))


                    For indice As Integer = 1 To 6
                        ' Each total is split by the new tariff's percentage for that period. With
                        ' a total of 1000 and percentages 30, 30 and 40, the Anterior values are
                        ' 300, 300 and 400. Math.Round rounds half to even, so 12.5 gives 12.
                        dt1.Rows(0)("P" & indice & "ActivaAnterior") = Math.Round(totalLecturaAct * (dTconsumos.Rows(indice - 1)("Porcentaje") / 100))
                        dt1.Rows(0)("P" & indice & "ActivaActual") = 0
                        If Reactiva Then
                            dt1.Rows(0)("P" & indice & "ReactivaAnterior") = Math.Round(totalLecturaReat * (dTconsumos.Rows(indice - 1)("Porcentaje") / 100))
                            dt1.Rows(0)("P" & indice & "ReactivaActual") = 0
                        End If
                        dt1.Rows(0)("P" & indice & "SalidaAnterior") = Math.Round(totalLecturaSalida * (dTconsumos.Rows(indice - 1)("Porcentaje") / 100))
                        dt1.Rows(0)("P" & indice & "SalidaActual") = 0
                        dt1.Rows(0)("P" & indice & "Maximetro") = 0

                    Next



                End If

                ' For old codes 001 and 005 only three periods are filled. The single total in row
                ' 0 of dtLecturas is split by the first three RepartoConsumo percentages, and
                ' periods 4 to 6 keep what they already held.
                If tarifaofertaAnt = "001" Or tarifaofertaAnt = "005" Then 'Si viene de la primera generación de ofertas ( facilita 12 en adelante) 
                    dt1.Rows(0)("P1ActivaActual") = Math.Round(dtLecturas.Rows(0)("ACTIVAABS") * (dTconsumos.Rows(0)("Porcentaje") / 100))
                    dt1.Rows(0)("P2ActivaActual") = Math.Round(dtLecturas.Rows(0)("ACTIVAABS") * (dTconsumos.Rows(1)("Porcentaje") / 100))
                    dt1.Rows(0)("P3ActivaActual") = Math.Round(dtLecturas.Rows(0)("ACTIVAABS") * (dTconsumos.Rows(2)("Porcentaje") / 100))

                    ' EXCESOS is split into the Salida columns with the same percentages used for
                    ' active energy.
                    dt1.Rows(0)("P1SalidaActual") = Math.Round(dtLecturas.Rows(0)("EXCESOS") * (dTconsumos.Rows(0)("Porcentaje") / 100))
                    dt1.Rows(0)("P2SalidaActual") = Math.Round(dtLecturas.Rows(0)("EXCESOS") * (dTconsumos.Rows(1)("Porcentaje") / 100))
                    dt1.Rows(0)("P3SalidaActual") = Math.Round(dtLecturas.Rows(0)("EXCESOS") * (dTconsumos.Rows(2)("Porcentaje") / 100))
                    If Reactiva Then
                        ' Reactive energy is REACTIVA1ABS plus REACTIVA4ABS only when tipoReactiva
                        ' is true. IIf evaluates both of its branches before choosing one.
                        dt1.Rows(0)("P1ReactivaActual") = Math.Round((dtLecturas.Rows(0)("REACTIVA1ABS") + IIf(tipoReactiva, dtLecturas.Rows(0)("REACTIVA4ABS"), 0)) * (dTconsumos.Rows(0)("Porcentaje") / 100))
                        dt1.Rows(0)("P2ReactivaActual") = Math.Round((dtLecturas.Rows(0)("REACTIVA1ABS") + IIf(tipoReactiva, dtLecturas.Rows(0)("REACTIVA4ABS"), 0)) * (dTconsumos.Rows(1)("Porcentaje") / 100))
                        dt1.Rows(0)("P3ReactivaActual") = Math.Round((dtLecturas.Rows(0)("REACTIVA1ABS") + IIf(tipoReactiva, dtLecturas.Rows(0)("REACTIVA4ABS"), 0)) * (dTconsumos.Rows(2)("Porcentaje") / 100))

                    End If
                    If Maximetro Then
                        ' In this branch both maximeter periods take MAXIMA from row 0, the same
                        ' row that supplies the energy totals.
                        dt1.Rows(0)("P1Maximetro") = CDbl(dtLecturas.Rows(0)("MAXIMA"))
                        dt1.Rows(0)("P3Maximetro") = CDbl(dtLecturas.Rows(0)("MAXIMA"))

                        ' A null EXCESOS leaves the excess fields and Exceso unchanged, a nonzero
                        ' value copies it and sets Exceso to "S", and zero clears the excess
                        ' values.
                        If dtLecturas.Rows(0)("EXCESOS") IsNot DBNull.Value Then
                            If dtLecturas.Rows(0)("EXCESOS") <> 0 Then
                                dt1.Rows(0)("P1MaximetroAei") = CDbl(dtLecturas.Rows(0)("EXCESOS"))
                                dt1.Rows(0)("P3MaximetroAei") = CDbl(dtLecturas.Rows(0)("EXCESOS"))
                                dt1.Rows(0)("Exceso") = "S"
                            Else
                                ' A stored "S" is never downgraded to "N". Only a null flag or
                                ' another value becomes "N".
                                If dt1.Rows(0)("Exceso") Is DBNull.Value OrElse (dt1.Rows(0)("Exceso") IsNot DBNull.Value AndAlso dt1.Rows(0)("Exceso") <> "S") Then dt1.Rows(0)("Exceso") = "N"
                                dt1.Rows(0)("P1MaximetroAei") = DBNull.Value
                                dt1.Rows(0)("P3MaximetroAei") = DBNull.Value
                            End If
                        End If

                        ' Maximeter values are divided by 1000 and passed to RoundSys with 3
                        ' decimals. For example, 15320 becomes 15.32, and null fields are skipped.
                        If Not IsDBNull(dt1.Rows(0)("P1MaximetroAei")) Then dt1.Rows(0)("P1MaximetroAei") = RoundSys(dt1.Rows(0)("P1MaximetroAei") / 1000, 3)
                        If Not IsDBNull(dt1.Rows(0)("P1Maximetro")) Then dt1.Rows(0)("P1Maximetro") = RoundSys(dt1.Rows(0)("P1Maximetro") / 1000, 3)
                        If Not IsDBNull(dt1.Rows(0)("P3MaximetroAei")) Then dt1.Rows(0)("P3MaximetroAei") = RoundSys(dt1.Rows(0)("P3MaximetroAei") / 1000, 3)
                        If Not IsDBNull(dt1.Rows(0)("P3Maximetro")) Then dt1.Rows(0)("P3Maximetro") = RoundSys(dt1.Rows(0)("P3Maximetro") / 1000, 3)

                    End If

                    ' Jumps past the generic per-row mapping straight to the consumption
                    ' calculation.
                    GoTo Saltar
                End If

                ' For codes 004 and 006 the energy split matches the previous branch. The
                ' maximeter values, however, come from rows 1 and 2 of dtLecturas, so at least
                ' three rows are needed.
                If tarifaofertaAnt = "004" Or tarifaofertaAnt = "006" Then 'Si viene de la segunda generación de ofertas ( facilita 20 en adelante ) 
                    dt1.Rows(0)("P1ActivaActual") = Math.Round(dtLecturas.Rows(0)("ACTIVAABS") * (dTconsumos.Rows(0)("Porcentaje") / 100))
                    dt1.Rows(0)("P2ActivaActual") = Math.Round(dtLecturas.Rows(0)("ACTIVAABS") * (dTconsumos.Rows(1)("Porcentaje") / 100))
                    dt1.Rows(0)("P3ActivaActual") = Math.Round(dtLecturas.Rows(0)("ACTIVAABS") * (dTconsumos.Rows(2)("Porcentaje") / 100))

                    dt1.Rows(0)("P1SalidaActual") = Math.Round(dtLecturas.Rows(0)("EXCESOS") * (dTconsumos.Rows(0)("Porcentaje") / 100))
                    dt1.Rows(0)("P2SalidaActual") = Math.Round(dtLecturas.Rows(0)("EXCESOS") * (dTconsumos.Rows(1)("Porcentaje") / 100))
                    dt1.Rows(0)("P3SalidaActual") = Math.Round(dtLecturas.Rows(0)("EXCESOS") * (dTconsumos.Rows(2)("Porcentaje") / 100))
                    If Reactiva Then
                        dt1.Rows(0)("P1ReactivaActual") = Math.Round((dtLecturas.Rows(0)("REACTIVA1ABS") + IIf(tipoReactiva, dtLecturas.Rows(0)("REACTIVA4ABS"), 0)) * (dTconsumos.Rows(0)("Porcentaje") / 100))
                        dt1.Rows(0)("P2ReactivaActual") = Math.Round((dtLecturas.Rows(0)("REACTIVA1ABS") + IIf(tipoReactiva, dtLecturas.Rows(0)("REACTIVA4ABS"), 0)) * (dTconsumos.Rows(1)("Porcentaje") / 100))
                        dt1.Rows(0)("P3ReactivaActual") = Math.Round((dtLecturas.Rows(0)("REACTIVA1ABS") + IIf(tipoReactiva, dtLecturas.Rows(0)("REACTIVA4ABS"), 0)) * (dTconsumos.Rows(2)("Porcentaje") / 100))
                    End If
                    If Maximetro Then
                        ' P1 takes MAXIMA from row 1 and P3 from row 2, while the excess check
                        ' still looks at row 0.
                        dt1.Rows(0)("P1Maximetro") = CDbl(dtLecturas.Rows(1)("MAXIMA"))
                        dt1.Rows(0)("P3Maximetro") = CDbl(dtLecturas.Rows(2)("MAXIMA"))

                        If dtLecturas.Rows(0)("EXCESOS") IsNot DBNull.Value Then
                            If dtLecturas.Rows(0)("EXCESOS") <> 0 Then
                                ' The excess values come from the same rows as the maximeter
                                ' values above.
                                dt1.Rows(0)("P1MaximetroAei") = CDbl(dtLecturas.Rows(1)("EXCESOS"))
                                dt1.Rows(0)("P3MaximetroAei") = CDbl(dtLecturas.Rows(2)("EXCESOS"))
                                dt1.Rows(0)("Exceso") = "S"
                            Else
                                If dt1.Rows(0)("Exceso") Is DBNull.Value OrElse (dt1.Rows(0)("Exceso") IsNot DBNull.Value AndAlso dt1.Rows(0)("Exceso") <> "S") Then dt1.Rows(0)("Exceso") = "N"
                                dt1.Rows(0)("P1MaximetroAei") = DBNull.Value
                                dt1.Rows(0)("P3MaximetroAei") = DBNull.Value
                            End If
                        End If

                        If Not IsDBNull(dt1.Rows(0)("P1MaximetroAei")) Then dt1.Rows(0)("P1MaximetroAei") = RoundSys(dt1.Rows(0)("P1MaximetroAei") / 1000, 3)
                        If Not IsDBNull(dt1.Rows(0)("P1Maximetro")) Then dt1.Rows(0)("P1Maximetro") = RoundSys(dt1.Rows(0)("P1Maximetro") / 1000, 3)
                        If Not IsDBNull(dt1.Rows(0)("P3MaximetroAei")) Then dt1.Rows(0)("P3MaximetroAei") = RoundSys(dt1.Rows(0)("P3MaximetroAei") / 1000, 3)
                        If Not IsDBNull(dt1.Rows(0)("P3Maximetro")) Then dt1.Rows(0)("P3Maximetro") = RoundSys(dt1.Rows(0)("P3Maximetro") / 1000, 3)

                    End If

                    GoTo Saltar
                End If

                ' For code 003 all six periods are filled from the row 0 totals, using six
                ' RepartoConsumo percentages.
                If tarifaofertaAnt = "003" Then 'Si viene de la tercera generación de ofertas ( facilita 27 en adelante )

                    dt1.Rows(0)("P1ActivaActual") = Math.Round(dtLecturas.Rows(0)("ACTIVAABS") * (dTconsumos.Rows(0)("Porcentaje") / 100))
                    dt1.Rows(0)("P2ActivaActual") = Math.Round(dtLecturas.Rows(0)("ACTIVAABS") * (dTconsumos.Rows(1)("Porcentaje") / 100))
                    dt1.Rows(0)("P3ActivaActual") = Math.Round(dtLecturas.Rows(0)("ACTIVAABS") * (dTconsumos.Rows(2)("Porcentaje") / 100))
                    dt1.Rows(0)("P4ActivaActual") = Math.Round(dtLecturas.Rows(0)("ACTIVAABS") * (dTconsumos.Rows(3)("Porcentaje") / 100))
                    dt1.Rows(0)("P5ActivaActual") = Math.Round(dtLecturas.Rows(0)("ACTIVAABS") * (dTconsumos.Rows(4)("Porcentaje") / 100))
                    dt1.Rows(0)("P6ActivaActual") = Math.Round(dtLecturas.Rows(0)("ACTIVAABS") * (dTconsumos.Rows(5)("Porcentaje") / 100))

                    dt1.Rows(0)("P1SalidaActual") = Math.Round(dtLecturas.Rows(0)("EXCESOS") * (dTconsumos.Rows(0)("Porcentaje") / 100))
                    dt1.Rows(0)("P2SalidaActual") = Math.Round(dtLecturas.Rows(0)("EXCESOS") * (dTconsumos.Rows(1)("Porcentaje") / 100))
                    dt1.Rows(0)("P3SalidaActual") = Math.Round(dtLecturas.Rows(0)("EXCESOS") * (dTconsumos.Rows(2)("Porcentaje") / 100))
                    dt1.Rows(0)("P4SalidaActual") = Math.Round(dtLecturas.Rows(0)("EXCESOS") * (dTconsumos.Rows(3)("Porcentaje") / 100))
                    dt1.Rows(0)("P5SalidaActual") = Math.Round(dtLecturas.Rows(0)("EXCESOS") * (dTconsumos.Rows(4)("Porcentaje") / 100))
                    dt1.Rows(0)("P6SalidaActual") = Math.Round(dtLecturas.Rows(0)("EXCESOS") * (dTconsumos.Rows(5)("Porcentaje") / 100))
                    If Reactiva Then


                        dt1.Rows(0)("P1ReactivaActual") = Math.Round((dtLecturas.Rows(0)("REACTIVA1ABS") + IIf(tipoReactiva, dtLecturas.Rows(0)("REACTIVA4ABS"), 0)) * (dTconsumos.Rows(0)("Porcentaje") / 100))
                        dt1.Rows(0)("P2ReactivaActual") = Math.Round((dtLecturas.Rows(0)("REACTIVA1ABS") + IIf(tipoReactiva, dtLecturas.Rows(0)("REACTIVA4ABS"), 0)) * (dTconsumos.Rows(1)("Porcentaje") / 100))
                        dt1.Rows(0)("P3ReactivaActual") = Math.Round((dtLecturas.Rows(0)("REACTIVA1ABS") + IIf(tipoReactiva, dtLecturas.Rows(0)("REACTIVA4ABS"), 0)) * (dTconsumos.Rows(2)("Porcentaje") / 100))
                        dt1.Rows(0)("P4ReactivaActual") = Math.Round((dtLecturas.Rows(0)("REACTIVA1ABS") + IIf(tipoReactiva, dtLecturas.Rows(0)("REACTIVA4ABS"), 0)) * (dTconsumos.Rows(3)("Porcentaje") / 100))
                        dt1.Rows(0)("P5ReactivaActual") = Math.Round((dtLecturas.Rows(0)("REACTIVA1ABS") + IIf(tipoReactiva, dtLecturas.Rows(0)("REACTIVA4ABS"), 0)) * (dTconsumos.Rows(4)("Porcentaje") / 100))
                        dt1.Rows(0)("P6ReactivaActual") = Math.Round((dtLecturas.Rows(0)("REACTIVA1ABS") + IIf(tipoReactiva, dtLecturas.Rows(0)("REACTIVA4ABS"), 0)) * (dTconsumos.Rows(5)("Porcentaje") / 100))
                    End If

                    If Maximetro Then
                        ' Maximeter values map row 1 to P1, row 2 to P2 through P5, and row 3 to
                        ' P6, so dtLecturas needs at least four rows here.
                        dt1.Rows(0)("P1Maximetro") = CDbl(dtLecturas.Rows(1)("MAXIMA"))
                        dt1.Rows(0)("P2Maximetro") = CDbl(dtLecturas.Rows(2)("MAXIMA"))
                        dt1.Rows(0)("P3Maximetro") = CDbl(dtLecturas.Rows(2)("MAXIMA"))
                        dt1.Rows(0)("P4Maximetro") = CDbl(dtLecturas.Rows(2)("MAXIMA"))
                        dt1.Rows(0)("P5Maximetro") = CDbl(dtLecturas.Rows(2)("MAXIMA"))
                        dt1.Rows(0)("P6Maximetro") = CDbl(dtLecturas.Rows(3)("MAXIMA"))
                        If dtLecturas.Rows(0)("EXCESOS") IsNot DBNull.Value Then
                            If dtLecturas.Rows(0)("EXCESOS") <> 0 Then
                                ' The excess values follow the same row-to-period mapping as the
                                ' maximeter values above.
                                dt1.Rows(0)("P1MaximetroAei") = CDbl(dtLecturas.Rows(1)("EXCESOS"))
                                dt1.Rows(0)("P2MaximetroAei") = CDbl(dtLecturas.Rows(2)("EXCESOS"))
                                dt1.Rows(0)("P3MaximetroAei") = CDbl(dtLecturas.Rows(2)("EXCESOS"))
                                dt1.Rows(0)("P4MaximetroAei") = CDbl(dtLecturas.Rows(2)("EXCESOS"))
                                dt1.Rows(0)("P5MaximetroAei") = CDbl(dtLecturas.Rows(2)("EXCESOS"))
                                dt1.Rows(0)("P6MaximetroAei") = CDbl(dtLecturas.Rows(3)("EXCESOS"))
                                dt1.Rows(0)("Exceso") = "S"
                            Else
                                If dt1.Rows(0)("Exceso") Is DBNull.Value OrElse (dt1.Rows(0)("Exceso") IsNot DBNull.Value AndAlso dt1.Rows(0)("Exceso") <> "S") Then dt1.Rows(0)("Exceso") = "N"
                                dt1.Rows(0)("P1MaximetroAei") = DBNull.Value
                                dt1.Rows(0)("P2MaximetroAei") = DBNull.Value
                                dt1.Rows(0)("P3MaximetroAei") = DBNull.Value
                                dt1.Rows(0)("P4MaximetroAei") = DBNull.Value
                                dt1.Rows(0)("P5MaximetroAei") = DBNull.Value
                                dt1.Rows(0)("P6MaximetroAei") = DBNull.Value
                            End If

                        End If

                        ' The same division by 1000 as before, applied to all six periods.
                        If Not IsDBNull(dt1.Rows(0)("P1MaximetroAei")) Then dt1.Rows(0)("P1MaximetroAei") = RoundSys(dt1.Rows(0)("P1MaximetroAei") / 1000, 3)
                        If Not IsDBNull(dt1.Rows(0)("P1Maximetro")) Then dt1.Rows(0)("P1Maximetro") = RoundSys(dt1.Rows(0)("P1Maximetro") / 1000, 3)
                        If Not IsDBNull(dt1.Rows(0)("P2MaximetroAei")) Then dt1.Rows(0)("P2MaximetroAei") = RoundSys(dt1.Rows(0)("P2MaximetroAei") / 1000, 3)
                        If Not IsDBNull(dt1.Rows(0)("P2Maximetro")) Then dt1.Rows(0)("P2Maximetro") = RoundSys(dt1.Rows(0)("P2Maximetro") / 1000, 3)
                        If Not IsDBNull(dt1.Rows(0)("P3MaximetroAei")) Then dt1.Rows(0)("P3MaximetroAei") = RoundSys(dt1.Rows(0)("P3MaximetroAei") / 1000, 3)
                        If Not IsDBNull(dt1.Rows(0)("P3Maximetro")) Then dt1.Rows(0)("P3Maximetro") = RoundSys(dt1.Rows(0)("P3Maximetro") / 1000, 3)
                        If Not IsDBNull(dt1.Rows(0)("P4MaximetroAei")) Then dt1.Rows(0)("P4MaximetroAei") = RoundSys(dt1.Rows(0)("P4MaximetroAei") / 1000, 3)
                        If Not IsDBNull(dt1.Rows(0)("P4Maximetro")) Then dt1.Rows(0)("P4Maximetro") = RoundSys(dt1.Rows(0)("P4Maximetro") / 1000, 3)
                        If Not IsDBNull(dt1.Rows(0)("P5MaximetroAei")) Then dt1.Rows(0)("P5MaximetroAei") = RoundSys(dt1.Rows(0)("P5MaximetroAei") / 1000, 3)
                        If Not IsDBNull(dt1.Rows(0)("P5Maximetro")) Then dt1.Rows(0)("P5Maximetro") = RoundSys(dt1.Rows(0)("P5Maximetro") / 1000, 3)
                        If Not IsDBNull(dt1.Rows(0)("P6MaximetroAei")) Then dt1.Rows(0)("P6MaximetroAei") = RoundSys(dt1.Rows(0)("P6MaximetroAei") / 1000, 3)
                        If Not IsDBNull(dt1.Rows(0)("P6Maximetro")) Then dt1.Rows(0)("P6Maximetro") = RoundSys(dt1.Rows(0)("P6Maximetro") / 1000, 3)

                    End If

                    GoTo Saltar
                End If

                ' Any other tariff reads each period from its own row, rows 1 to 6 for P1 to P6,
                ' so dtLecturas must hold seven rows. Null energy values pass through unchanged
                ' and become zero consumption in the loop below.
                dt1.Rows(0)("P1ActivaActual") = dtLecturas.Rows(1)("ACTIVAABS")
                dt1.Rows(0)("P2ActivaActual") = dtLecturas.Rows(2)("ACTIVAABS")
                dt1.Rows(0)("P3ActivaActual") = dtLecturas.Rows(3)("ACTIVAABS")
                dt1.Rows(0)("P4ActivaActual") = dtLecturas.Rows(4)("ACTIVAABS")
                dt1.Rows(0)("P5ActivaActual") = dtLecturas.Rows(5)("ACTIVAABS")
                dt1.Rows(0)("P6ActivaActual") = dtLecturas.Rows(6)("ACTIVAABS")

                ' Per-row EXCESOS values go into the Salida columns, one row per period.
                dt1.Rows(0)("P1SalidaActual") = dtLecturas.Rows(1)("EXCESOS")     'Pasan a ser salida para que las mande a painf
                dt1.Rows(0)("P2SalidaActual") = dtLecturas.Rows(2)("EXCESOS")
                dt1.Rows(0)("P3SalidaActual") = dtLecturas.Rows(3)("EXCESOS")
                dt1.Rows(0)("P4SalidaActual") = dtLecturas.Rows(4)("EXCESOS")
                dt1.Rows(0)("P5SalidaActual") = dtLecturas.Rows(5)("EXCESOS")
                dt1.Rows(0)("P6SalidaActual") = dtLecturas.Rows(6)("EXCESOS")

                If Reactiva Then
                    ' Only the reactive values are null-guarded here. Each null reading counts as
                    ' 0 before REACTIVA4ABS is added when tipoReactiva is true.
                    dt1.Rows(0)("P1ReactivaActual") = (IIf(IsDBNull(dtLecturas.Rows(1)("REACTIVA1ABS")), 0, dtLecturas.Rows(1)("REACTIVA1ABS"))) + (IIf(tipoReactiva, IIf(IsDBNull(dtLecturas.Rows(1)("REACTIVA4ABS")), 0, dtLecturas.Rows(1)("REACTIVA4ABS")), 0))
                    dt1.Rows(0)("P2ReactivaActual") = (IIf(IsDBNull(dtLecturas.Rows(2)("REACTIVA1ABS")), 0, dtLecturas.Rows(2)("REACTIVA1ABS"))) + (IIf(tipoReactiva, IIf(IsDBNull(dtLecturas.Rows(2)("REACTIVA4ABS")), 0, dtLecturas.Rows(2)("REACTIVA4ABS")), 0))
                    dt1.Rows(0)("P3ReactivaActual") = (IIf(IsDBNull(dtLecturas.Rows(3)("REACTIVA1ABS")), 0, dtLecturas.Rows(3)("REACTIVA1ABS"))) + (IIf(tipoReactiva, IIf(IsDBNull(dtLecturas.Rows(3)("REACTIVA4ABS")), 0, dtLecturas.Rows(3)("REACTIVA4ABS")), 0))
                    dt1.Rows(0)("P4ReactivaActual") = (IIf(IsDBNull(dtLecturas.Rows(4)("REACTIVA1ABS")), 0, dtLecturas.Rows(4)("REACTIVA1ABS"))) + (IIf(tipoReactiva, IIf(IsDBNull(dtLecturas.Rows(4)("REACTIVA4ABS")), 0, dtLecturas.Rows(4)("REACTIVA4ABS")), 0))
                    dt1.Rows(0)("P5ReactivaActual") = (IIf(IsDBNull(dtLecturas.Rows(5)("REACTIVA1ABS")), 0, dtLecturas.Rows(5)("REACTIVA1ABS"))) + (IIf(tipoReactiva, IIf(IsDBNull(dtLecturas.Rows(5)("REACTIVA4ABS")), 0, dtLecturas.Rows(5)("REACTIVA4ABS")), 0))
                    dt1.Rows(0)("P6ReactivaActual") = (IIf(IsDBNull(dtLecturas.Rows(6)("REACTIVA1ABS")), 0, dtLecturas.Rows(6)("REACTIVA1ABS"))) + (IIf(tipoReactiva, IIf(IsDBNull(dtLecturas.Rows(6)("REACTIVA4ABS")), 0, dtLecturas.Rows(6)("REACTIVA4ABS")), 0))
                End If

                If Maximetro Then
                    ' CDbl on a null MAXIMA raises an error, which ends the transfer through the
                    ' Catch.
                    dt1.Rows(0)("P1Maximetro") = CDbl(dtLecturas.Rows(1)("MAXIMA"))
                    dt1.Rows(0)("P2Maximetro") = CDbl(dtLecturas.Rows(2)("MAXIMA"))
                    dt1.Rows(0)("P3Maximetro") = CDbl(dtLecturas.Rows(3)("MAXIMA"))
                    dt1.Rows(0)("P4Maximetro") = CDbl(dtLecturas.Rows(4)("MAXIMA"))
                    dt1.Rows(0)("P5Maximetro") = CDbl(dtLecturas.Rows(5)("MAXIMA"))
                    dt1.Rows(0)("P6Maximetro") = CDbl(dtLecturas.Rows(6)("MAXIMA"))

                    ' As in the other branches, the excess decision uses row 0, while the values
                    ' themselves come from rows 1 to 6.
                    If dtLecturas.Rows(0)("EXCESOS") IsNot DBNull.Value Then
                        If dtLecturas.Rows(0)("EXCESOS") <> 0 Then
                            dt1.Rows(0)("P1MaximetroAei") = CDbl(dtLecturas.Rows(1)("EXCESOS"))
                            dt1.Rows(0)("P2MaximetroAei") = CDbl(dtLecturas.Rows(2)("EXCESOS"))
                            dt1.Rows(0)("P3MaximetroAei") = CDbl(dtLecturas.Rows(3)("EXCESOS"))
                            dt1.Rows(0)("P4MaximetroAei") = CDbl(dtLecturas.Rows(4)("EXCESOS"))
                            dt1.Rows(0)("P5MaximetroAei") = CDbl(dtLecturas.Rows(5)("EXCESOS"))
                            dt1.Rows(0)("P6MaximetroAei") = CDbl(dtLecturas.Rows(6)("EXCESOS"))
                            dt1.Rows(0)("Exceso") = "S"
                        Else
                            If dt1.Rows(0)("Exceso") Is DBNull.Value OrElse (dt1.Rows(0)("Exceso") IsNot DBNull.Value AndAlso dt1.Rows(0)("Exceso") <> "S") Then dt1.Rows(0)("Exceso") = "N"
                            dt1.Rows(0)("P1MaximetroAei") = DBNull.Value
                            dt1.Rows(0)("P2MaximetroAei") = DBNull.Value
                            dt1.Rows(0)("P3MaximetroAei") = DBNull.Value
                            dt1.Rows(0)("P4MaximetroAei") = DBNull.Value
                            dt1.Rows(0)("P5MaximetroAei") = DBNull.Value
                            dt1.Rows(0)("P6MaximetroAei") = DBNull.Value
                        End If
                    End If

                    ' The same division by 1000 as before, applied to the per-row maximeter
                    ' values.
                    If Not IsDBNull(dt1.Rows(0)("P1MaximetroAei")) Then dt1.Rows(0)("P1MaximetroAei") = RoundSys(dt1.Rows(0)("P1MaximetroAei") / 1000, 3)
                    If Not IsDBNull(dt1.Rows(0)("P1Maximetro")) Then dt1.Rows(0)("P1Maximetro") = RoundSys(dt1.Rows(0)("P1Maximetro") / 1000, 3)
                    If Not IsDBNull(dt1.Rows(0)("P2MaximetroAei")) Then dt1.Rows(0)("P2MaximetroAei") = RoundSys(dt1.Rows(0)("P2MaximetroAei") / 1000, 3)
                    If Not IsDBNull(dt1.Rows(0)("P2Maximetro")) Then dt1.Rows(0)("P2Maximetro") = RoundSys(dt1.Rows(0)("P2Maximetro") / 1000, 3)
                    If Not IsDBNull(dt1.Rows(0)("P3MaximetroAei")) Then dt1.Rows(0)("P3MaximetroAei") = RoundSys(dt1.Rows(0)("P3MaximetroAei") / 1000, 3)
                    If Not IsDBNull(dt1.Rows(0)("P3Maximetro")) Then dt1.Rows(0)("P3Maximetro") = RoundSys(dt1.Rows(0)("P3Maximetro") / 1000, 3)
                    If Not IsDBNull(dt1.Rows(0)("P4MaximetroAei")) Then dt1.Rows(0)("P4MaximetroAei") = RoundSys(dt1.Rows(0)("P4MaximetroAei") / 1000, 3)
                    If Not IsDBNull(dt1.Rows(0)("P4Maximetro")) Then dt1.Rows(0)("P4Maximetro") = RoundSys(dt1.Rows(0)("P4Maximetro") / 1000, 3)
                    If Not IsDBNull(dt1.Rows(0)("P5MaximetroAei")) Then dt1.Rows(0)("P5MaximetroAei") = RoundSys(dt1.Rows(0)("P5MaximetroAei") / 1000, 3)
                    If Not IsDBNull(dt1.Rows(0)("P5Maximetro")) Then dt1.Rows(0)("P5Maximetro") = RoundSys(dt1.Rows(0)("P5Maximetro") / 1000, 3)
                    If Not IsDBNull(dt1.Rows(0)("P6MaximetroAei")) Then dt1.Rows(0)("P6MaximetroAei") = RoundSys(dt1.Rows(0)("P6MaximetroAei") / 1000, 3)
                    If Not IsDBNull(dt1.Rows(0)("P6Maximetro")) Then dt1.Rows(0)("P6Maximetro") = RoundSys(dt1.Rows(0)("P6Maximetro") / 1000, 3)

                End If

' Every branch meets here, with the Actual and Anterior columns set, to derive the subscriber
' constants and the consumption.
Saltar:
                Dim cmd2 As New SqlCommand("SELECT CODABONADO, EMPPEAJE, acfactura, ncc_acti, n_cc_reac, CTEACTI, CTE_REAC FROM ABONADOS WHERE EMPRESA=@EMPRESA AND CODABONADO=@CODABONADO", db)
                cmd2.CommandTimeout = 0
                cmd2.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                cmd2.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso
                Dim da2 As New SqlDataAdapter(cmd2)
                Dim dt2 As New DataTable
                da2.Fill(dt2)
                ' These defaults are a multiplier of 1 and a 10-digit meter. They apply when the
                ' subscriber row is missing, duplicated or has NULL in a field.
                Dim constante1 As Integer = 1
                Dim ncc_acti As Integer = 10
                Dim constante2 As Integer = 1
                Dim n_cc_reac As Integer = 10

                ' The ABONADOS values are applied only when exactly one subscriber row matches.
                ' Otherwise the defaults stay and Comercializadora is not set.
                If dt2.Rows.Count = 1 Then
                    dt1.Rows(0)("Comercializadora") = dt2.Rows(0)("EmpPeaje")
                    If dt2.Rows(0)("CTEACTI") IsNot DBNull.Value Then constante1 = dt2.Rows(0)("CTEACTI")
                    If dt2.Rows(0)("CTE_REAC") IsNot DBNull.Value Then constante2 = dt2.Rows(0)("CTE_REAC")
                    If dt2.Rows(0)("NCC_ACTI") IsNot DBNull.Value Then ncc_acti = dt2.Rows(0)("NCC_ACTI")
                    If dt2.Rows(0)("N_CC_REAC") IsNot DBNull.Value Then n_cc_reac = dt2.Rows(0)("N_CC_REAC")
                End If
                ' Computes consumption for each of the six periods. A null Actual gives 0, and a
                ' null Anterior is first stored as 0.
                For i As Integer = 1 To 6
                    If dt1.Rows(0)("P" & i & "ActivaActual") IsNot DBNull.Value Then
                        If dt1.Rows(0)("P" & i & "ActivaAnterior") Is DBNull.Value Then dt1.Rows(0)("P" & i & "ActivaAnterior") = 0
                        If dt1.Rows(0)("P" & i & "ActivaActual") >= dt1.Rows(0)("P" & i & "ActivaAnterior") Then
                            ' The normal case is the difference times the multiplier. For example,
                            ' 1500 minus 1200 with multiplier 10 gives 3000.
                            dt1.Rows(0)("P" & i & "ActivaConsumo") = (dt1.Rows(0)("P" & i & "ActivaActual") - dt1.Rows(0)("P" & i & "ActivaAnterior")) * constante1
                        Else
                            ' An Actual below Anterior is treated as a meter rollover. With 5
                            ' digits, Anterior 99950 and Actual 30, the result is 100000 minus
                            ' 99950 plus 30, which is 80, before the multiplier.
                            dt1.Rows(0)("P" & i & "ActivaConsumo") = ((10 ^ ncc_acti - dt1.Rows(0)("P" & i & "ActivaAnterior")) + dt1.Rows(0)("P" & i & "ActivaActual")) * constante1
                        End If
                    Else
                        dt1.Rows(0)("P" & i & "ActivaConsumo") = 0
                    End If
                    If dt1.Rows(0)("P" & i & "SalidaActual") IsNot DBNull.Value Then
                        If dt1.Rows(0)("P" & i & "SalidaAnterior") Is DBNull.Value Then dt1.Rows(0)("P" & i & "SalidaAnterior") = 0
                        If dt1.Rows(0)("P" & i & "SalidaActual") >= dt1.Rows(0)("P" & i & "SalidaAnterior") Then
                            ' ExcedenteP gets the same value as SalidaConsumo. Both use the
                            ' active-energy digit count and multiplier.
                            dt1.Rows(0)("P" & i & "SalidaConsumo") = (dt1.Rows(0)("P" & i & "SalidaActual") - dt1.Rows(0)("P" & i & "SalidaAnterior")) * constante1
                            dt1.Rows(0)("ExcedenteP" & i) = (dt1.Rows(0)("P" & i & "SalidaActual") - dt1.Rows(0)("P" & i & "SalidaAnterior")) * constante1
                        Else
                            dt1.Rows(0)("P" & i & "SalidaConsumo") = ((10 ^ ncc_acti - dt1.Rows(0)("P" & i & "SalidaAnterior")) + dt1.Rows(0)("P" & i & "SalidaActual")) * constante1     'En general debe ser 10000
                            dt1.Rows(0)("ExcedenteP" & i) = ((10 ^ ncc_acti - dt1.Rows(0)("P" & i & "SalidaAnterior")) + dt1.Rows(0)("P" & i & "SalidaActual")) * constante1     'En general debe ser 10000
                        End If
                    Else
                        dt1.Rows(0)("P" & i & "SalidaConsumo") = 0
                        dt1.Rows(0)("ExcedenteP" & i) = 0
                    End If


                    If dt1.Rows(0)("P" & i & "ReactivaActual") IsNot DBNull.Value Then
                        If dt1.Rows(0)("P" & i & "ReactivaAnterior") Is DBNull.Value Then dt1.Rows(0)("P" & i & "ReactivaAnterior") = 0
                        If dt1.Rows(0)("P" & i & "ReactivaActual") >= dt1.Rows(0)("P" & i & "ReactivaAnterior") Then
                            ' Reactive consumption uses its own multiplier constante2 and digit
                            ' count n_cc_reac. The rollover rule is the same as for active energy.
                            dt1.Rows(0)("P" & i & "ReactivaConsumo") = (dt1.Rows(0)("P" & i & "ReactivaActual") - dt1.Rows(0)("P" & i & "ReactivaAnterior")) * constante2
                        Else
                            dt1.Rows(0)("P" & i & "ReactivaConsumo") = ((10 ^ n_cc_reac - dt1.Rows(0)("P" & i & "ReactivaAnterior")) + dt1.Rows(0)("P" & i & "ReactivaActual")) * constante2
                        End If

                    Else
                        dt1.Rows(0)("P" & i & "ReactivaConsumo") = 0
                    End If

                Next


                ' The builder derives its commands from the SELECT in sqlc1b. That query must
                ' return the table's key columns so that the UPDATE and DELETE statements can be
                ' generated.
                Dim cmd1b As SqlCommandBuilder = New SqlCommandBuilder(daLect)
                daLect.UpdateCommand = cmd1b.GetUpdateCommand()
                daLect.InsertCommand = cmd1b.GetInsertCommand()
                daLect.DeleteCommand = cmd1b.GetDeleteCommand()
                ' Writes the single row, inserting it if it was created above or updating it
                ' otherwise.
                daLect.Update(dt1)
                ' A completed transfer also returns False, the same value as a skipped one or a
                ' failure.
                Return False
            End If

            ' This is reached only when no previous reading was found.
            If sinLectura = "" Then
                sinLectura = "No se encontro lectura anterior para los siguientes clientes: " & ClienteTraspaso
            Else
                sinLectura = sinLectura & " , " & ClienteTraspaso
            End If

            Return True    'en caso de no existir lecturas anteriores NO traspasanmos la lectura y reportamos el error

' Reached only from the GoTo at 118, when an existing reading must not be overwritten. Control
' leaves the Try and returns False.
yaLect:
        Catch ex As Exception
            ' The exception text is shown to the user, and execution continues to the False
            ' return.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
        Return False 'en caso de existir lecturas anteriores NO traspasanmos la lectura y reportamos el error
    End Function
End Class

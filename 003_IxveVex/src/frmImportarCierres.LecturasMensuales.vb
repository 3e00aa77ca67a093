Imports System.Data.SqlClient
Imports Ionic.Zip
Imports Newtonsoft.Json.Linq
Imports APIVerifactu
Imports Newtonsoft.Json

Partial Public Class frmImportarCierres
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Turns the imported closing rows in dtLecturas into one LECTURAS row for subscriber
    ''' ClienteTraspaso and the period given by año and mes. The steps run in a fixed order. The
    ''' reading date comes from the import and the previous period is worked out. An earlier stored
    ''' reading may be moved into that previous slot, and the previous reading is loaded. The
    ''' current row is then loaded or created, the previous Actual values are carried into Anterior,
    ''' and the tariff rows fill the new Actual values. Consumption is computed with the
    ''' subscriber's multipliers, and a SqlCommandBuilder writes the row back.
    ''' </summary>
    Public Function TraspasarLecturasMensuales(ByVal dtLecturas As DataTable, ByVal fechaLectura As Date,
                                                ByVal ClienteTraspaso As String, ByVal TipoContrato As Integer,
                                               ByVal periodos As Integer, ByVal Reactiva As Boolean,
                                               ByVal Maximetro As Boolean, ByVal MesBimes As Integer, ByVal nombreabonado As String, ByVal año As Integer,
                                               ByVal mes As Integer) As Boolean
        ' Any runtime error shows its description and then leaves the function without saving
        ' the reading. The return value does not reflect the error.
        On Error GoTo error1
        Dim mensajeerror As String = ""
        Dim perioimportar As String
        ' Both start as copies of año and mes and are then stepped back to the period before the
        ' one being imported. Every query about the prior reading uses these two values, not año
        ' and mes.
        Dim añoAnterior, mesAnterior As Integer
        ' The reading date always comes from FECHAFIN of the first imported row. The fechaLectura
        ' value passed in is overwritten in both branches. The checkbox moves the date back one
        ' day.
        If chkFechaCierreMenos1.Checked Then
            ' Rows(0) needs at least one imported row. An empty dtLecturas raises an error here,
            ' which jumps to error1 before any query runs. Only the first row's FECHAFIN counts,
            ' even when later rows carry other dates.
            fechaLectura = CDate(dtLecturas.Rows(0).Item("FECHAFIN").ToString)
            ' Moving back one day turns a closing on the first of a month into the last day of the
            ' month before.
            fechaLectura = fechaLectura.AddDays(-1)
            ' The round trip through ToShortDateString and CDate drops the time of day, so from
            ' here on fechaLectura is midnight of that date.
            fechaLectura = CDate(fechaLectura.ToShortDateString)
        Else
            ' Without the checkbox the FECHAFIN date is used as it is, apart from losing its time
            ' part on the next line.
            fechaLectura = CDate(dtLecturas.Rows(0).Item("FECHAFIN").ToString)
            fechaLectura = CDate(fechaLectura.ToShortDateString)
        End If
        ' CalcularPeriodoEnBaseFecha gets the midnight reading date, and True only when MesBimes =
        ' 2. Its result is kept in perioimportar, while the period actually written to LECTURAS is
        ' always the año and mes passed in.
        perioimportar = CalcularPeriodoEnBaseFecha(fechaLectura, IIf(MesBimes = 2, True, False))
        ' For example, mes = 5 leaves añoAnterior equal to año and gives mesAnterior = 4. mes = 1
        ' with MesBimes = 2 gives period 6 of the year before.
        añoAnterior = año
        mesAnterior = mes
        ' Works out the previous period. For period 1 the previous one is the last period of the
        ' prior year: 12 when MesBimes = 1, and 6 otherwise (six bimonthly periods). Any other
        ' period just steps back by one, within the same year.
        If mesAnterior = 1 Then
            If MesBimes = 1 Then
                mesAnterior = 12
            Else
                mesAnterior = 6
            End If
            añoAnterior = añoAnterior - 1
        Else
            mesAnterior = mesAnterior - 1
        End If

        ' Checks whether the current period already has a reading for this company and subscriber.
        ' The count decides the path below: with no row yet an earlier reading may be renumbered,
        ' and with a row present reemplazar decides whether to overwrite it.
        Dim consulta As New SqlCommand("SELECT COUNT(*) FROM LECTURAS WHERE EMPRESA=@EMPRESA AND AÑOLECTURA=@AÑOLECTURA AND BIMLECTURA=@BIMLECTURA AND CODABONADO=@CODABONADO",
                                           db)
        ' A CommandTimeout of 0 lets these queries run without any time limit.
        consulta.CommandTimeout = 0
        ' Every query in this function filters on the same CodigoEmpresa and runs on the shared
        ' connection db.
        consulta.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        ' This first query uses the current period, año and mes. Only the later queries switch to
        ' the previous period.
        consulta.Parameters.Add("@AÑOLECTURA", SqlDbType.Int).Value = año
        consulta.Parameters.Add("@BIMLECTURA", SqlDbType.Int).Value = mes
        ' ClienteTraspaso is a string sent as an Int parameter, so it must hold a numeric
        ' subscriber code.
        consulta.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso
        ' The shared connection is opened if needed and is never closed here. Later commands reuse
        ' it in whatever state it is in.
        If db.State <> ConnectionState.Open Then db.Open()

        ' tocaUpdate picks the branch below. False lets an earlier reading be moved into the
        ' previous period, and True checks reemplazar instead.
        Dim tocaUpdate As Boolean = False
        ' A row that already exists for this subscriber and period is overwritten later, not
        ' duplicated, unless reemplazar = 2.
        If (consulta.ExecuteScalar > 0) Then
            tocaUpdate = True
        End If

        ' This branch runs only for a period not yet imported, so an existing current reading
        ' never triggers the renumbering.
        If tocaUpdate = False Then
            ' Selects every stored reading up to and including the previous period, newest first:
            ' all earlier years, plus periods up to mesAnterior within añoAnterior. Row 0 is
            ' therefore the previous period itself when it exists, or else the most recent reading
            ' before it.
            Dim consulta22 As New SqlCommand("SELECT * FROM LECTURAS WHERE EMPRESA=@EMPRESA AND (AÑOLECTURA<@AÑOLECTURA OR (AÑOLECTURA=@AÑOLECTURA AND BIMLECTURA<=@BIMLECTURA)) AND CODABONADO=@CODABONADO " &
                                             "OrDER BY AÑOLECTURA DESC, BIMLECTURA DESC", db)
            consulta22.CommandTimeout = 0
            consulta22.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            consulta22.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso
            ' Here @AÑOLECTURA and @BIMLECTURA carry the previous period, not año and mes as in
            ' the count query.
            consulta22.Parameters.Add("@AÑOLECTURA", SqlDbType.Int).Value = añoAnterior
            consulta22.Parameters.Add("@BIMLECTURA", SqlDbType.Int).Value = mesAnterior
            Dim Da1 As New SqlDataAdapter(consulta22)
            Dim dtLecturas4 As New DataTable
            Da1.Fill(dtLecturas4)
            ' With no earlier reading at all, nothing is moved. The previous-period query below
            ' then finds no row, so the function ends by returning True.
            If (dtLecturas4.Rows.Count > 0) Then
                ' Both key values of the newest earlier reading are read into Integers to compare
                ' them with the previous period.
                Dim añoAnteriorAux As Integer = dtLecturas4.Rows(0).Item("AñoLectura")
                Dim mesAnteriorAux As Integer = dtLecturas4.Rows(0).Item("BimLectura")
                ' Row 0 differs from the previous period only when that period has no reading. For
                ' example, importing mes = 5 when the latest stored reading is period 2 of the
                ' same year moves that row to period 4, so the new reading can take its Anterior
                ' values from it. When period 4 exists, nothing changes.
                If (mesAnteriorAux <> mesAnterior OrElse añoAnteriorAux <> añoAnterior) Then
                    ' The UPDATE rewrites the key columns AÑOLECTURA and BIMLECTURA of the found
                    ' row. The row is moved, not copied, so its original period has no reading
                    ' afterwards.
                    Dim consulta211 As New SqlCommand("UPDATE LECTURAS SET AÑOLECTURA=@AÑOANT, BIMLECTURA=@MESANT WHERE " &
                                                      "EMPRESA=@EMPRESA AND CODABONADO=@ABONADO AND AÑOLECTURA=@AÑO AND BIMLECTURA=@BIM", db)
                    consulta211.CommandTimeout = 0
                    consulta211.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    consulta211.Parameters.Add("@ABONADO", SqlDbType.Int).Value = ClienteTraspaso
                    consulta211.Parameters.Add("@AÑO", SqlDbType.Int).Value = añoAnteriorAux
                    ' @AÑO and @BIM locate the found row by its old period, and @AÑOANT and
                    ' @MESANT give its new one.
                    consulta211.Parameters.Add("@BIM", SqlDbType.Int).Value = mesAnteriorAux
                    consulta211.Parameters.Add("@AÑOANT", SqlDbType.Int).Value = añoAnterior
                    consulta211.Parameters.Add("@MESANT", SqlDbType.Int).Value = mesAnterior
                    ' ExecuteNonQuery needs the connection already open, so its state is checked
                    ' again just before the UPDATE runs.
                    If db.State <> ConnectionState.Open Then db.Open()
                    consulta211.ExecuteNonQuery()
                End If
            End If
        Else
            ' With reemplazar = 2 an existing reading is kept untouched. The function leaves with
            ' its default result, False, the same value as a successful import.
            If reemplazar = 2 Then
                Exit Function
            End If
        End If
        ' Both branches meet here. The previous-period reading is loaded after any renumbering
        ' above.
        Dim dtLecturas2 As New DataTable
        Dim consulta21 As New SqlCommand("SELECT * " &
                                         "FROM LECTURAS WHERE EMPRESA=@EMPRESA AND AÑOLECTURA=@AÑOLECTURA AND " _
                                       & "BIMLECTURA=@BIMLECTURA AND CODABOnADO=@CODABONADO ", db)
        consulta21.CommandTimeout = 0
        consulta21.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        ' When the current row already existed, no renumbering took place, so this finds a row
        ' only if the previous period itself is stored.
        consulta21.Parameters.Add("@AÑOLECTURA", SqlDbType.Int).Value = añoAnterior
        consulta21.Parameters.Add("@BIMLECTURA", SqlDbType.Int).Value = mesAnterior
        consulta21.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso
        Dim consulta11 As New SqlDataAdapter(consulta21)
        ' Only Rows(0) of dtLecturas2 is used below. Any further matches are ignored.
        consulta11.Fill(dtLecturas2)
        ' A current reading is built only when a previous-period reading exists. Otherwise nothing
        ' is written, and the function returns True.
        If (dtLecturas2.Rows.Count > 0) Then
            ' The current-period row is loaded through an adapter that is reused later for
            ' writing. So this SELECT * also sets the columns the generated INSERT and UPDATE
            ' cover.
            Dim dtLecturas3 As New DataTable
            Dim consulta3 As New SqlCommand("SELECT * " &
                                             "FROM LECTURAS WHERE EMPRESA=@EMPRESA AND AÑOLECTURA=@AÑOLECTURA AND " _
                                           & "BIMLECTURA=@BIMLECTURA AND CODABOnADO=@CODABONADO ", db)
            consulta3.CommandTimeout = 0
            consulta3.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            ' The query switches back to the current period, año and mes.
            consulta3.Parameters.Add("@AÑOLECTURA", SqlDbType.Int).Value = año
            consulta3.Parameters.Add("@BIMLECTURA", SqlDbType.Int).Value = mes
            consulta3.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso
            Dim consulta31 As New SqlDataAdapter(consulta3)
            consulta31.Fill(dtLecturas3)
            Dim fila3 As DataRow
            ' With no row for the current period, a new one is added that carries only the key
            ' columns. Every other column stays DBNull until it is filled below.
            If (dtLecturas3.Rows.Count = 0) Then
                fila3 = dtLecturas3.NewRow
                fila3("Empresa") = CodigoEmpresa
                fila3("AñoLectura") = año
                fila3("BimLectura") = mes
                fila3("CodAbonado") = ClienteTraspaso
                ' Because the row is added to the table, Update later sends it as an INSERT. An
                ' existing row found by the query is sent as an UPDATE instead.
                dtLecturas3.Rows.Add(fila3)
            End If
            ' Marks the reading with OrigenTG = "S", whether the row is new or already existed.
            dtLecturas3.Rows(0).Item("OrigenTG") = "S"
            ' The previous reading date is copied as stored from the prior period's row.
            dtLecturas3.Rows(0).Item("FechaLecturaAnt") = dtLecturas2.Rows(0).Item("FechaLectura")
            ' The date is passed as its short date string in the current culture, not as a Date
            ' value.
            dtLecturas3.Rows(0).Item("FechaLectura") = fechaLectura.ToShortDateString
            ' fechaLectura has no time part after the conversion at the start, so HoraLectura
            ' always receives the short time text for midnight.
            dtLecturas3.Rows(0).Item("HoraLectura") = fechaLectura.ToShortTimeString
            ' The previous period's Actual readings become this period's Anterior readings. The
            ' Actual readings and maximum demand are reset to 0 first, so a period missing from
            ' the import ends with Actual 0, not DBNull.
            For i = 1 To 6
                ' A DBNull previous Actual is copied as DBNull. If the new Actual is then filled,
                ' the consumption step turns that Anterior into 0 and counts the whole reading as
                ' consumption.
                dtLecturas3.Rows(0).Item("P" & CStr(i) & "ActivaAnterior") = dtLecturas2.Rows(0).Item("P" & CStr(i) & "ActivaActual")
                dtLecturas3.Rows(0).Item("P" & CStr(i) & "ActivaActual") = 0
                ' Reactive columns are carried over and reset only when the contract has reactive
                ' metering. Otherwise they keep their prior contents.
                If Reactiva = True Then
                    dtLecturas3.Rows(0).Item("P" & CStr(i) & "ReactivaAnterior") = dtLecturas2.Rows(0).Item("P" & CStr(i) & "ReactivaActual")
                    dtLecturas3.Rows(0).Item("P" & CStr(i) & "ReactivaActual") = 0
                End If
                ' Exported energy (Salida) is carried over and reset for every contract, unlike
                ' reactive energy.
                dtLecturas3.Rows(0).Item("P" & CStr(i) & "SalidaAnterior") = dtLecturas2.Rows(0).Item("P" & CStr(i) & "SalidaActual")
                dtLecturas3.Rows(0).Item("P" & CStr(i) & "SalidaActual") = 0
                ' P<i>MaximetroAei and the Exceso flag are not reset in this loop. An existing row
                ' keeps its stored values for them unless a tariff row below overwrites them.
                ' Maximetro itself restarts at 0 before any MAXIMA is stored.
                dtLecturas3.Rows(0).Item("P" & CStr(i) & "Maximetro") = 0
            Next
            ' With a single period, only rows with TARIFA 20 are used, and their values are stored
            ' in period 2, not in period 1.
            If (periodos = 1) Then
                ' Every imported row is checked in order. When two rows share a TARIFA, the later
                ' one overwrites the values the earlier one set.
                For idt_lecturas = 0 To dtLecturas.Rows.Count - 1
                    ' Rows whose TARIFA matches no case are skipped without any message.
                    Select Case dtLecturas.Rows(idt_lecturas).Item("TARIFA")
                        Case Is = 20
                            ' ACTIVAABS is copied as it is. A DBNull value leaves P2ActivaActual
                            ' as DBNull, and its consumption then ends at 0 below.
                            dtLecturas3.Rows(0).Item("P2ActivaActual") = dtLecturas.Rows(idt_lecturas).Item("ACTIVAABS")
                            ' Exported energy comes from ExcedenteAbs for every tariff except 30.
                            dtLecturas3.Rows(0).Item("P2SalidaActual") = dtLecturas.Rows(idt_lecturas).Item("ExcedenteAbs")
                            If Reactiva = True Then
                                ' Reactive energy is REACTIVA1ABS, plus REACTIVA2ABS only when
                                ' tipoReactiva is set. A null in either column counts as 0.
                                dtLecturas3.Rows(0).Item("P2ReactivaActual") = IIf(IsDBNull(dtLecturas.Rows(idt_lecturas).Item("REACTIVA1ABS")), 0,
                                    dtLecturas.Rows(idt_lecturas).Item("REACTIVA1ABS")) + IIf((tipoReactiva),
                                        IIf(IsDBNull(dtLecturas.Rows(idt_lecturas).Item("REACTIVA2ABS")), 0, dtLecturas.Rows(idt_lecturas).Item("REACTIVA2ABS")), 0)
                            End If
                            ' The maximum-demand block runs only for contracts with a maximeter.
                            ' Otherwise P2Maximetro keeps the 0 set in the reset loop.
                            If Maximetro = True Then
                                ' MAXIMA goes through CDbl, so a null MAXIMA raises an error
                                ' whenever Maximetro is True.
                                dtLecturas3.Rows(0).Item("P2Maximetro") = CDbl(dtLecturas.Rows(idt_lecturas).Item("MAXIMA"))
                                ' A null EXCESOS leaves the excess value and the Exceso flag as
                                ' they were. Maximum demand is still scaled below.
                                If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") Is DBNull.Value Then
                                    ' A non-zero excess sets the period's excess value and marks
                                    ' the whole reading with Exceso "S".
                                    If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") = 0 Then
                                        ' The raw excess value is stored first and divided by 1000
                                        ' a few lines below, so it never stays unscaled after this
                                        ' block.
                                        dtLecturas3.Rows(0).Item("P2MaximetroAei") = CDbl(dtLecturas.Rows(idt_lecturas).Item("EXCESOS"))
                                        dtLecturas3.Rows(0).Item("Exceso") = "S"
                                    Else
                                        ' Once any period has set Exceso to "S", it stays "S". A
                                        ' zero excess turns only a null or non-"S" value into "N",
                                        ' so the order of the tariff rows does not matter.
                                        If dtLecturas3.Rows(0).Item("Exceso") Is DBNull.Value _
                                             OrElse dtLecturas3.Rows(0).Item("Exceso") IsNot DBNull.Value AndAlso
                                               dtLecturas3.Rows(0).Item("Exceso") <> "S" Then
                                            dtLecturas3.Rows(0).Item("Exceso") = "N"
                                        End If
                                        ' A zero excess clears the period's excess value to
                                        ' DBNull, so the scaling below skips it.
                                        dtLecturas3.Rows(0).Item("P2MaximetroAei") = DBNull.Value

                                    End If
                                End If
                                ' Demand and excess values are divided by 1000 and passed to
                                ' RoundSys with 3 places. For example, 12345 becomes 12.345.
                                If (Not IsDBNull(dtLecturas3.Rows(0).Item("P2MaximetroAei"))) Then
                                    dtLecturas3.Rows(0).Item("P2MaximetroAei") = RoundSys(dtLecturas3.Rows(0).Item("P2MaximetroAei") / 1000, 3)
                                End If
                                If (Not IsDBNull(dtLecturas3.Rows(0).Item("P2Maximetro"))) Then
                                    dtLecturas3.Rows(0).Item("P2Maximetro") = RoundSys(dtLecturas3.Rows(0).Item("P2Maximetro") / 1000, 3)
                                End If
                            End If
                    End Select
                Next
            Else
                ' With more than one period, TARIFA 21 goes to P1. TARIFA 22 goes to P3 when
                ' periodos = 2, and to P2 otherwise. TARIFA 23 is stored only when periodos > 2.
                ' TARIFA 24 to 26 go to P4 to P6, and TARIFA 30 fills P1 to P3 only when periodos
                ' = 3.
                For idt_lecturas = 0 To dtLecturas.Rows.Count - 1
                    ' Each case repeats the TARIFA 20 handling with the P columns of its own
                    ' period.
                    Select Case dtLecturas.Rows(idt_lecturas).Item("TARIFA")
                        Case Is = 21
                            If (periodos = 1) Then
                                dtLecturas3.Rows(0).Item("P2ActivaActual") = dtLecturas.Rows(idt_lecturas).Item("ACTIVAABS")
                                dtLecturas3.Rows(0).Item("P2SalidaActual") = dtLecturas.Rows(idt_lecturas).Item("ExcedenteAbs")
                                If Reactiva = True Then
                                    dtLecturas3.Rows(0).Item("P2ReactivaActual") = IIf(IsDBNull(dtLecturas.Rows(idt_lecturas).Item("REACTIVA1ABS")), 0,
                                        dtLecturas.Rows(idt_lecturas).Item("REACTIVA1ABS")) + IIf((tipoReactiva),
                                            IIf(IsDBNull(dtLecturas.Rows(idt_lecturas).Item("REACTIVA2ABS")), 0, dtLecturas.Rows(idt_lecturas).Item("REACTIVA2ABS")), 0)
                                End If
                                If Maximetro = True Then
                                    dtLecturas3.Rows(0).Item("P2Maximetro") = CDbl(dtLecturas.Rows(idt_lecturas).Item("MAXIMA"))
                                    If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") Is DBNull.Value Then
                                        If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") = 0 Then
                                            dtLecturas3.Rows(0).Item("P2MaximetroAei") = CDbl(dtLecturas.Rows(idt_lecturas).Item("EXCESOS"))
                                            dtLecturas3.Rows(0).Item("Exceso") = "S"
                                        Else
                                            If dtLecturas3.Rows(0).Item("Exceso") Is DBNull.Value _
                                                 OrElse dtLecturas3.Rows(0).Item("Exceso") IsNot DBNull.Value AndAlso
                                                   dtLecturas3.Rows(0).Item("Exceso") <> "S" Then
                                                dtLecturas3.Rows(0).Item("Exceso") = "N"
                                            End If
                                            dtLecturas3.Rows(0).Item("P2MaximetroAei") = DBNull.Value
                                        End If
                                    End If
                                    If (Not IsDBNull(dtLecturas3.Rows(0).Item("P2MaximetroAei"))) Then
                                        dtLecturas3.Rows(0).Item("P2MaximetroAei") = RoundSys(dtLecturas3.Rows(0).Item("P2MaximetroAei") / 1000, 3)
                                    End If
                                    If (Not IsDBNull(dtLecturas3.Rows(0).Item("P2Maximetro"))) Then
                                        dtLecturas3.Rows(0).Item("P2Maximetro") = RoundSys(dtLecturas3.Rows(0).Item("P2Maximetro") / 1000, 3)
                                    End If
                                End If
                            Else
                                ' TARIFA 21 fills period 1 with the same rules as TARIFA 20.
                                ' ACTIVAABS and ExcedenteAbs are copied as they are. Reactive
                                ' energy is REACTIVA1ABS plus REACTIVA2ABS when tipoReactiva is
                                ' set. MAXIMA and EXCESOS are scaled by 1000.
                                dtLecturas3.Rows(0).Item("P1ActivaActual") = dtLecturas.Rows(idt_lecturas).Item("ACTIVAABS")
                                dtLecturas3.Rows(0).Item("P1SalidaActual") = dtLecturas.Rows(idt_lecturas).Item("ExcedenteAbs")
                                If Reactiva = True Then
                                    dtLecturas3.Rows(0).Item("P1ReactivaActual") = IIf(IsDBNull(dtLecturas.Rows(idt_lecturas).Item("REACTIVA1ABS")), 0,
                                        dtLecturas.Rows(idt_lecturas).Item("REACTIVA1ABS")) + IIf((tipoReactiva),
                                            IIf(IsDBNull(dtLecturas.Rows(idt_lecturas).Item("REACTIVA2ABS")), 0, dtLecturas.Rows(idt_lecturas).Item("REACTIVA2ABS")), 0)
                                End If
                                If Maximetro = True Then
                                    ' For example, MAXIMA 15000 with EXCESOS 0 stores P1Maximetro
                                    ' as 15000 / 1000 = 15 after RoundSys. P1MaximetroAei is left
                                    ' DBNull, and Exceso becomes "N" unless an earlier row already
                                    ' set "S".
                                    dtLecturas3.Rows(0).Item("P1Maximetro") = CDbl(dtLecturas.Rows(idt_lecturas).Item("MAXIMA"))
                                    If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") Is DBNull.Value Then
                                        If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") = 0 Then
                                            dtLecturas3.Rows(0).Item("P1MaximetroAei") = CDbl(dtLecturas.Rows(idt_lecturas).Item("EXCESOS"))
                                            dtLecturas3.Rows(0).Item("Exceso") = "S"
                                        Else
                                            If dtLecturas3.Rows(0).Item("Exceso") Is DBNull.Value _
                                                 OrElse dtLecturas3.Rows(0).Item("Exceso") IsNot DBNull.Value AndAlso
                                                   dtLecturas3.Rows(0).Item("Exceso") <> "S" Then
                                                dtLecturas3.Rows(0).Item("Exceso") = "N"
                                            End If
                                            dtLecturas3.Rows(0).Item("P1MaximetroAei") = DBNull.Value
                                        End If
                                    End If
                                    If (Not IsDBNull(dtLecturas3.Rows(0).Item("P1MaximetroAei"))) Then
                                        dtLecturas3.Rows(0).Item("P1MaximetroAei") = RoundSys(dtLecturas3.Rows(0).Item("P1MaximetroAei") / 1000, 3)
                                    End If
                                    If (Not IsDBNull(dtLecturas3.Rows(0).Item("P1Maximetro"))) Then
                                        dtLecturas3.Rows(0).Item("P1Maximetro") = RoundSys(dtLecturas3.Rows(0).Item("P1Maximetro") / 1000, 3)
                                    End If
                                End If
                            End If
                        Case Is = 22
                            ' For example, a two-period contract sends TARIFA 21 and 22, which
                            ' fill P1 and P3. P2 keeps the Actual 0 and Maximetro 0 from the reset
                            ' loop.
                            If (periodos = 2) Then
                                dtLecturas3.Rows(0).Item("P3ActivaActual") = dtLecturas.Rows(idt_lecturas).Item("ACTIVAABS")
                                dtLecturas3.Rows(0).Item("P3SalidaActual") = dtLecturas.Rows(idt_lecturas).Item("ExcedenteAbs")
                                If Reactiva = True Then
                                    dtLecturas3.Rows(0).Item("P3ReactivaActual") = IIf(IsDBNull(dtLecturas.Rows(idt_lecturas).Item("REACTIVA1ABS")), 0,
                                        dtLecturas.Rows(idt_lecturas).Item("REACTIVA1ABS")) + IIf((tipoReactiva),
                                            IIf(IsDBNull(dtLecturas.Rows(idt_lecturas).Item("REACTIVA2ABS")), 0, dtLecturas.Rows(idt_lecturas).Item("REACTIVA2ABS")), 0)
                                End If
                                If Maximetro = True Then
                                    dtLecturas3.Rows(0).Item("P3Maximetro") = CDbl(dtLecturas.Rows(idt_lecturas).Item("MAXIMA"))
                                    If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") Is DBNull.Value Then
                                        If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") = 0 Then
                                            dtLecturas3.Rows(0).Item("P3MaximetroAei") = CDbl(dtLecturas.Rows(idt_lecturas).Item("EXCESOS"))
                                            dtLecturas3.Rows(0).Item("Exceso") = "S"
                                        Else
                                            If dtLecturas3.Rows(0).Item("Exceso") Is DBNull.Value _
                                                 OrElse dtLecturas3.Rows(0).Item("Exceso") IsNot DBNull.Value AndAlso
                                                   dtLecturas3.Rows(0).Item("Exceso") <> "S" Then
                                                dtLecturas3.Rows(0).Item("Exceso") = "N"
                                            End If
                                            dtLecturas3.Rows(0).Item("P3MaximetroAei") = DBNull.Value
                                        End If
                                    End If
                                    If (Not IsDBNull(dtLecturas3.Rows(0).Item("P3MaximetroAei"))) Then
                                        dtLecturas3.Rows(0).Item("P3MaximetroAei") = RoundSys(dtLecturas3.Rows(0).Item("P3MaximetroAei") / 1000, 3)
                                    End If
                                    If (Not IsDBNull(dtLecturas3.Rows(0).Item("P3Maximetro"))) Then
                                        dtLecturas3.Rows(0).Item("P3Maximetro") = RoundSys(dtLecturas3.Rows(0).Item("P3Maximetro") / 1000, 3)
                                    End If
                                End If
                            Else
                                ' With three or more periods, TARIFA 22 is the second period.
                                dtLecturas3.Rows(0).Item("P2ActivaActual") = dtLecturas.Rows(idt_lecturas).Item("ACTIVAABS")
                                dtLecturas3.Rows(0).Item("P2SalidaActual") = dtLecturas.Rows(idt_lecturas).Item("ExcedenteAbs")
                                If Reactiva = True Then
                                    dtLecturas3.Rows(0).Item("P2ReactivaActual") = IIf(IsDBNull(dtLecturas.Rows(idt_lecturas).Item("REACTIVA1ABS")), 0,
                                        dtLecturas.Rows(idt_lecturas).Item("REACTIVA1ABS")) + IIf((tipoReactiva),
                                            IIf(IsDBNull(dtLecturas.Rows(idt_lecturas).Item("REACTIVA2ABS")), 0, dtLecturas.Rows(idt_lecturas).Item("REACTIVA2ABS")), 0)
                                End If
                                If Maximetro = True Then
                                    dtLecturas3.Rows(0).Item("P2Maximetro") = CDbl(dtLecturas.Rows(idt_lecturas).Item("MAXIMA"))
                                    If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") Is DBNull.Value Then
                                        If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") = 0 Then
                                            dtLecturas3.Rows(0).Item("P2MaximetroAei") = CDbl(dtLecturas.Rows(idt_lecturas).Item("EXCESOS"))
                                            dtLecturas3.Rows(0).Item("Exceso") = "S"
                                        Else
                                            If dtLecturas3.Rows(0).Item("Exceso") Is DBNull.Value _
                                                 OrElse dtLecturas3.Rows(0).Item("Exceso") IsNot DBNull.Value AndAlso
                                                   dtLecturas3.Rows(0).Item("Exceso") <> "S" Then
                                                dtLecturas3.Rows(0).Item("Exceso") = "N"
                                            End If
                                            dtLecturas3.Rows(0).Item("P2MaximetroAei") = DBNull.Value
                                        End If
                                    End If
                                    If (Not IsDBNull(dtLecturas3.Rows(0).Item("P2MaximetroAei"))) Then
                                        dtLecturas3.Rows(0).Item("P2MaximetroAei") = RoundSys(dtLecturas3.Rows(0).Item("P2MaximetroAei") / 1000, 3)
                                    End If
                                    If (Not IsDBNull(dtLecturas3.Rows(0).Item("P2Maximetro"))) Then
                                        dtLecturas3.Rows(0).Item("P2Maximetro") = RoundSys(dtLecturas3.Rows(0).Item("P2Maximetro") / 1000, 3)
                                    End If
                                End If
                            End If
                        Case Is = 23
                            ' With periodos = 2 a TARIFA 23 row is ignored, since P3 already holds
                            ' the TARIFA 22 values.
                            If (periodos > 2) Then
                                dtLecturas3.Rows(0).Item("P3ActivaActual") = dtLecturas.Rows(idt_lecturas).Item("ACTIVAABS")
                                dtLecturas3.Rows(0).Item("P3SalidaActual") = dtLecturas.Rows(idt_lecturas).Item("ExcedenteAbs")
                                If Reactiva = True Then
                                    dtLecturas3.Rows(0).Item("P3ReactivaActual") = IIf(IsDBNull(dtLecturas.Rows(idt_lecturas).Item("REACTIVA1ABS")), 0,
                                        dtLecturas.Rows(idt_lecturas).Item("REACTIVA1ABS")) + IIf((tipoReactiva),
                                            IIf(IsDBNull(dtLecturas.Rows(idt_lecturas).Item("REACTIVA2ABS")), 0, dtLecturas.Rows(idt_lecturas).Item("REACTIVA2ABS")), 0)
                                End If
                                If Maximetro = True Then
                                    dtLecturas3.Rows(0).Item("P3Maximetro") = CDbl(dtLecturas.Rows(idt_lecturas).Item("MAXIMA"))
                                    If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") Is DBNull.Value Then
                                        If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") = 0 Then
                                            dtLecturas3.Rows(0).Item("P3MaximetroAei") = CDbl(dtLecturas.Rows(idt_lecturas).Item("EXCESOS"))
                                            dtLecturas3.Rows(0).Item("Exceso") = "S"
                                        Else
                                            If dtLecturas3.Rows(0).Item("Exceso") Is DBNull.Value _
                                                 OrElse dtLecturas3.Rows(0).Item("Exceso") IsNot DBNull.Value AndAlso
                                                   dtLecturas3.Rows(0).Item("Exceso") <> "S" Then
                                                dtLecturas3.Rows(0).Item("Exceso") = "N"
                                            End If
                                            dtLecturas3.Rows(0).Item("P3MaximetroAei") = DBNull.Value
                                        End If
                                    End If
                                    If (Not IsDBNull(dtLecturas3.Rows(0).Item("P3MaximetroAei"))) Then
                                        dtLecturas3.Rows(0).Item("P3MaximetroAei") = RoundSys(dtLecturas3.Rows(0).Item("P3MaximetroAei") / 1000, 3)
                                    End If
                                    If (Not IsDBNull(dtLecturas3.Rows(0).Item("P3Maximetro"))) Then
                                        dtLecturas3.Rows(0).Item("P3Maximetro") = RoundSys(dtLecturas3.Rows(0).Item("P3Maximetro") / 1000, 3)
                                    End If
                                End If
                            End If
                        Case Is = 24
                            ' TARIFA 24 to 26 are stored whatever periodos says, so a contract
                            ' with fewer periods still gets P4 to P6 filled if the import contains
                            ' these rows.
                            dtLecturas3.Rows(0).Item("P4ActivaActual") = dtLecturas.Rows(idt_lecturas).Item("ACTIVAABS")
                            dtLecturas3.Rows(0).Item("P4SalidaActual") = dtLecturas.Rows(idt_lecturas).Item("ExcedenteAbs")
                            If Reactiva = True Then
                                dtLecturas3.Rows(0).Item("P4ReactivaActual") = IIf(IsDBNull(dtLecturas.Rows(idt_lecturas).Item("REACTIVA1ABS")), 0,
                                    dtLecturas.Rows(idt_lecturas).Item("REACTIVA1ABS")) + IIf((tipoReactiva),
                                        IIf(IsDBNull(dtLecturas.Rows(idt_lecturas).Item("REACTIVA2ABS")), 0, dtLecturas.Rows(idt_lecturas).Item("REACTIVA2ABS")), 0)
                            End If
                            If Maximetro = True Then
                                ' A maximeter contract stores MAXIMA for period 4 here even when
                                ' periodos is below 4.
                                dtLecturas3.Rows(0).Item("P4Maximetro") = CDbl(dtLecturas.Rows(idt_lecturas).Item("MAXIMA"))
                                If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") Is DBNull.Value Then
                                    If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") = 0 Then
                                        dtLecturas3.Rows(0).Item("P4MaximetroAei") = CDbl(dtLecturas.Rows(idt_lecturas).Item("EXCESOS"))
                                        dtLecturas3.Rows(0).Item("Exceso") = "S"
                                    Else
                                        If dtLecturas3.Rows(0).Item("Exceso") Is DBNull.Value _
                                             OrElse dtLecturas3.Rows(0).Item("Exceso") IsNot DBNull.Value AndAlso
                                               dtLecturas3.Rows(0).Item("Exceso") <> "S" Then
                                            dtLecturas3.Rows(0).Item("Exceso") = "N"
                                        End If
                                        dtLecturas3.Rows(0).Item("P4MaximetroAei") = DBNull.Value
                                    End If
                                End If
                                If (Not IsDBNull(dtLecturas3.Rows(0).Item("P4MaximetroAei"))) Then
                                    dtLecturas3.Rows(0).Item("P4MaximetroAei") = RoundSys(dtLecturas3.Rows(0).Item("P4MaximetroAei") / 1000, 3)
                                End If
                                If (Not IsDBNull(dtLecturas3.Rows(0).Item("P4Maximetro"))) Then
                                    dtLecturas3.Rows(0).Item("P4Maximetro") = RoundSys(dtLecturas3.Rows(0).Item("P4Maximetro") / 1000, 3)
                                End If
                            End If
                        Case Is = 25
                            ' Period 5 gets the same handling as TARIFA 24.
                            dtLecturas3.Rows(0).Item("P5ActivaActual") = dtLecturas.Rows(idt_lecturas).Item("ACTIVAABS")
                            dtLecturas3.Rows(0).Item("P5SalidaActual") = dtLecturas.Rows(idt_lecturas).Item("ExcedenteAbs")
                            If Reactiva = True Then
                                dtLecturas3.Rows(0).Item("P5ReactivaActual") = IIf(IsDBNull(dtLecturas.Rows(idt_lecturas).Item("REACTIVA1ABS")), 0,
                                    dtLecturas.Rows(idt_lecturas).Item("REACTIVA1ABS")) + IIf((tipoReactiva),
                                        IIf(IsDBNull(dtLecturas.Rows(idt_lecturas).Item("REACTIVA2ABS")), 0, dtLecturas.Rows(idt_lecturas).Item("REACTIVA2ABS")), 0)
                            End If
                            If Maximetro = True Then
                                dtLecturas3.Rows(0).Item("P5Maximetro") = CDbl(dtLecturas.Rows(idt_lecturas).Item("MAXIMA"))
                                If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") Is DBNull.Value Then
                                    If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") = 0 Then
                                        dtLecturas3.Rows(0).Item("P5MaximetroAei") = CDbl(dtLecturas.Rows(idt_lecturas).Item("EXCESOS"))
                                        dtLecturas3.Rows(0).Item("Exceso") = "S"
                                    Else
                                        If dtLecturas3.Rows(0).Item("Exceso") Is DBNull.Value _
                                             OrElse dtLecturas3.Rows(0).Item("Exceso") IsNot DBNull.Value AndAlso
                                               dtLecturas3.Rows(0).Item("Exceso") <> "S" Then
                                            dtLecturas3.Rows(0).Item("Exceso") = "N"
                                        End If
                                        dtLecturas3.Rows(0).Item("P5MaximetroAei") = DBNull.Value
                                    End If
                                End If
                                If (Not IsDBNull(dtLecturas3.Rows(0).Item("P5MaximetroAei"))) Then
                                    dtLecturas3.Rows(0).Item("P5MaximetroAei") = RoundSys(dtLecturas3.Rows(0).Item("P5MaximetroAei") / 1000, 3)
                                End If
                                If (Not IsDBNull(dtLecturas3.Rows(0).Item("P5Maximetro"))) Then
                                    dtLecturas3.Rows(0).Item("P5Maximetro") = RoundSys(dtLecturas3.Rows(0).Item("P5Maximetro") / 1000, 3)
                                End If
                            End If
                        Case Is = 26
                            ' Period 6 gets the same handling. This is the last tariff that takes
                            ' its values from its own row.
                            dtLecturas3.Rows(0).Item("P6ActivaActual") = dtLecturas.Rows(idt_lecturas).Item("ACTIVAABS")
                            dtLecturas3.Rows(0).Item("P6SalidaActual") = dtLecturas.Rows(idt_lecturas).Item("ExcedenteAbs")
                            If Reactiva = True Then
                                dtLecturas3.Rows(0).Item("P6ReactivaActual") = IIf(IsDBNull(dtLecturas.Rows(idt_lecturas).Item("REACTIVA1ABS")), 0,
                                    dtLecturas.Rows(idt_lecturas).Item("REACTIVA1ABS")) + IIf((tipoReactiva),
                                        IIf(IsDBNull(dtLecturas.Rows(idt_lecturas).Item("REACTIVA2ABS")), 0, dtLecturas.Rows(idt_lecturas).Item("REACTIVA2ABS")), 0)
                            End If
                            If Maximetro = True Then
                                dtLecturas3.Rows(0).Item("P6Maximetro") = CDbl(dtLecturas.Rows(idt_lecturas).Item("MAXIMA"))
                                If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") Is DBNull.Value Then
                                    If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") = 0 Then
                                        dtLecturas3.Rows(0).Item("P6MaximetroAei") = CDbl(dtLecturas.Rows(idt_lecturas).Item("EXCESOS"))
                                        dtLecturas3.Rows(0).Item("Exceso") = "S"
                                    Else
                                        If dtLecturas3.Rows(0).Item("Exceso") Is DBNull.Value _
                                             OrElse dtLecturas3.Rows(0).Item("Exceso") IsNot DBNull.Value AndAlso
                                               dtLecturas3.Rows(0).Item("Exceso") <> "S" Then
                                            dtLecturas3.Rows(0).Item("Exceso") = "N"
                                        End If
                                        dtLecturas3.Rows(0).Item("P6MaximetroAei") = DBNull.Value
                                    End If
                                End If
                                If (Not IsDBNull(dtLecturas3.Rows(0).Item("P6MaximetroAei"))) Then
                                    dtLecturas3.Rows(0).Item("P6MaximetroAei") = RoundSys(dtLecturas3.Rows(0).Item("P6MaximetroAei") / 1000, 3)
                                End If
                                If (Not IsDBNull(dtLecturas3.Rows(0).Item("P6Maximetro"))) Then
                                    dtLecturas3.Rows(0).Item("P6Maximetro") = RoundSys(dtLecturas3.Rows(0).Item("P6Maximetro") / 1000, 3)
                                End If
                            End If
                        Case Is = 30
                            ' With periodos other than 3, a TARIFA 30 row stores nothing.
                            If (periodos = 3) Then
                                ' Periods 1 to 3 are read from fixed rows 1, 2 and 3 of
                                ' dtLecturas, not from the current row. So dtLecturas must hold at
                                ' least four rows in that order when a TARIFA 30 row is present
                                ' and periodos = 3.
                                dtLecturas3.Rows(0).Item("P1ActivaActual") = dtLecturas.Rows(1).Item("ACTIVAABS")
                                ' For TARIFA 30 the exported reading is taken from EXCESOS, not
                                ' from ExcedenteAbs as in the other tariffs.
                                dtLecturas3.Rows(0).Item("P1SalidaActual") = dtLecturas.Rows(1).Item("EXCESOS")
                                ' For example, rows 1, 2 and 3 with ACTIVAABS 100, 200 and 300
                                ' give P1, P2 and P3 ActivaActual of 100, 200 and 300, wherever
                                ' the TARIFA 30 row itself sits.
                                dtLecturas3.Rows(0).Item("P2ActivaActual") = dtLecturas.Rows(2).Item("ACTIVAABS")
                                dtLecturas3.Rows(0).Item("P2SalidaActual") = dtLecturas.Rows(2).Item("EXCESOS")
                                dtLecturas3.Rows(0).Item("P3ActivaActual") = dtLecturas.Rows(3).Item("ACTIVAABS")
                                dtLecturas3.Rows(0).Item("P3SalidaActual") = dtLecturas.Rows(3).Item("EXCESOS")
                                If Reactiva = True Then
                                    ' For TARIFA 30 the second reactive term is REACTIVA4ABS,
                                    ' where the other tariffs use REACTIVA2ABS. Null values count
                                    ' as 0.
                                    dtLecturas3.Rows(0).Item("P1ReactivaActual") = IIf(IsDBNull(dtLecturas.Rows(1).Item("REACTIVA1ABS")), 0,
                                        dtLecturas.Rows(1).Item("REACTIVA1ABS")) + IIf((tipoReactiva),
                                            IIf(IsDBNull(dtLecturas.Rows(1).Item("REACTIVA4ABS")), 0, dtLecturas.Rows(1).Item("REACTIVA4ABS")), 0)

                                    ' Each of the three periods takes its reactive value from its
                                    ' own fixed row, with the same null-as-0 rule.
                                    dtLecturas3.Rows(0).Item("P2ReactivaActual") = IIf(IsDBNull(dtLecturas.Rows(2).Item("REACTIVA1ABS")), 0,
                                         dtLecturas.Rows(2).Item("REACTIVA1ABS")) + IIf((tipoReactiva),
                                             IIf(IsDBNull(dtLecturas.Rows(2).Item("REACTIVA4ABS")), 0, dtLecturas.Rows(2).Item("REACTIVA4ABS")), 0)

                                    dtLecturas3.Rows(0).Item("P3ReactivaActual") = IIf(IsDBNull(dtLecturas.Rows(3).Item("REACTIVA1ABS")), 0,
                                        dtLecturas.Rows(3).Item("REACTIVA1ABS")) + IIf((tipoReactiva),
                                            IIf(IsDBNull(dtLecturas.Rows(3).Item("REACTIVA4ABS")), 0, dtLecturas.Rows(3).Item("REACTIVA4ABS")), 0)
                                End If
                                If Maximetro = True Then
                                    ' MAXIMA of rows 1 to 3 goes through CDbl, so a null value in
                                    ' any of them raises an error that ends the function through
                                    ' error1.
                                    dtLecturas3.Rows(0).Item("P1Maximetro") = CDbl(dtLecturas.Rows(1).Item("MAXIMA"))
                                    dtLecturas3.Rows(0).Item("P2Maximetro") = CDbl(dtLecturas.Rows(2).Item("MAXIMA"))
                                    dtLecturas3.Rows(0).Item("P3Maximetro") = CDbl(dtLecturas.Rows(3).Item("MAXIMA"))
                                    ' The excess flag for all three periods depends only on
                                    ' EXCESOS of the TARIFA 30 row itself. Rows 1 to 3 are only
                                    ' used for the values.
                                    If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") Is DBNull.Value Then
                                        If Not dtLecturas.Rows(idt_lecturas).Item("EXCESOS") = 0 Then
                                            ' The stored excess values come from rows 1 to 3, even
                                            ' though the decision to store them comes from the
                                            ' TARIFA 30 row. A zero EXCESOS in one of those rows
                                            ' is still stored, as 0.
                                            dtLecturas3.Rows(0).Item("P1MaximetroAei") = CDbl(dtLecturas.Rows(1).Item("EXCESOS"))
                                            dtLecturas3.Rows(0).Item("P2MaximetroAei") = CDbl(dtLecturas.Rows(2).Item("EXCESOS"))
                                            dtLecturas3.Rows(0).Item("P3MaximetroAei") = CDbl(dtLecturas.Rows(3).Item("EXCESOS"))
                                            dtLecturas3.Rows(0).Item("Exceso") = "S"
                                        Else
                                            If dtLecturas3.Rows(0).Item("Exceso") Is DBNull.Value _
                                                 OrElse dtLecturas3.Rows(0).Item("Exceso") IsNot DBNull.Value AndAlso
                                                   dtLecturas3.Rows(0).Item("Exceso") <> "S" Then
                                                dtLecturas3.Rows(0).Item("Exceso") = "N"
                                            End If
                                            ' A zero excess on the TARIFA 30 row clears all three
                                            ' periods at once.
                                            dtLecturas3.Rows(0).Item("P1MaximetroAei") = DBNull.Value
                                            dtLecturas3.Rows(0).Item("P2MaximetroAei") = DBNull.Value
                                            dtLecturas3.Rows(0).Item("P3MaximetroAei") = DBNull.Value
                                        End If
                                    End If
                                    ' Uses the same scaling as the single tariffs, divided by 1000
                                    ' with 3 places.
                                    If (Not IsDBNull(dtLecturas3.Rows(0).Item("P1MaximetroAei"))) Then
                                        dtLecturas3.Rows(0).Item("P1MaximetroAei") = RoundSys(dtLecturas3.Rows(0).Item("P1MaximetroAei") / 1000, 3)
                                    End If
                                    If (Not IsDBNull(dtLecturas3.Rows(0).Item("P2MaximetroAei"))) Then
                                        dtLecturas3.Rows(0).Item("P2MaximetroAei") = RoundSys(dtLecturas3.Rows(0).Item("P2MaximetroAei") / 1000, 3)
                                    End If
                                    If (Not IsDBNull(dtLecturas3.Rows(0).Item("P3MaximetroAei"))) Then
                                        dtLecturas3.Rows(0).Item("P3MaximetroAei") = RoundSys(dtLecturas3.Rows(0).Item("P3MaximetroAei") / 1000, 3)
                                    End If

                                    If (Not IsDBNull(dtLecturas3.Rows(0).Item("P1Maximetro"))) Then
                                        dtLecturas3.Rows(0).Item("P1Maximetro") = RoundSys(dtLecturas3.Rows(0).Item("P1Maximetro") / 1000, 3)
                                    End If
                                    If (Not IsDBNull(dtLecturas3.Rows(0).Item("P2Maximetro"))) Then
                                        dtLecturas3.Rows(0).Item("P2Maximetro") = RoundSys(dtLecturas3.Rows(0).Item("P2Maximetro") / 1000, 3)
                                    End If
                                    If (Not IsDBNull(dtLecturas3.Rows(0).Item("P3Maximetro"))) Then
                                        dtLecturas3.Rows(0).Item("P3Maximetro") = RoundSys(dtLecturas3.Rows(0).Item("P3Maximetro") / 1000, 3)
                                    End If
                                End If
                            End If
                    End Select
                Next
            End If
            ' The meter multipliers and counter digit counts come from the subscriber record. They
            ' are read after the readings are filled and before any consumption is computed.
            Dim consulta4 As New SqlCommand("SELECT CODABONADO, EMPPEAJE, acfactura, ncc_acti, n_cc_reac, CTEACTI, CTE_REAC FROM " _
                                            & "ABONADOS WHERE EMPRESA=@EMPRESA AND CODABONADO=@CODABONADO", db)
            consulta4.CommandTimeout = 0
            consulta4.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            consulta4.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteTraspaso
            Dim consulta41 As New SqlDataAdapter(consulta4)
            Dim dtLecturas4 As New DataTable
            ' The column names used below differ in case from the SELECT list, as with EmpPeaje
            ' and NCC_ACTI. DataRow lookups by name ignore case, so they still find the columns.
            consulta41.Fill(dtLecturas4)
            ' Defaults used when ABONADOS gives no value: multiplier 1 and 10 counter digits, for
            ' both active and reactive energy.
            Dim cteI1, nccI1, cteR1, nccR1 As Integer
            cteI1 = 1
            nccI1 = 10
            cteR1 = 1
            nccR1 = 10
            ' The subscriber values are read only when exactly one ABONADOS row matches. Otherwise
            ' the defaults stay, and Comercializadora is not set.
            If dtLecturas4.Rows.Count = 1 Then
                ' EmpPeaje is copied as stored, DBNull included.
                dtLecturas3.Rows(0).Item("Comercializadora") = dtLecturas4.Rows(0).Item("EmpPeaje")
                If Not dtLecturas4(0)("CTEACTI") Is DBNull.Value Then
                    ' Assigning to an Integer rounds a fractional multiplier to the nearest whole
                    ' number, with ties to even. So a stored 2.5 gives 2 and 3.5 gives 4.
                    cteI1 = dtLecturas4.Rows(0).Item("CTEACTI")
                End If
                If Not dtLecturas4(0)("CTE_REAC") Is DBNull.Value Then
                    cteR1 = dtLecturas4.Rows(0).Item("CTE_REAC")
                End If
                If Not dtLecturas4(0)("NCC_ACTI") Is DBNull.Value Then
                    ' The digit count sets the rollover limit 10^digits. For example, 5 digits
                    ' give 100000, and the default 10 gives 10000000000.
                    nccI1 = dtLecturas4.Rows(0).Item("NCC_ACTI")
                End If
                If Not dtLecturas4(0)("N_CC_REAC") Is DBNull.Value Then
                    nccR1 = dtLecturas4.Rows(0).Item("N_CC_REAC")
                End If
            End If
            ' Consumption is worked out for all six periods, including ones the contract does not
            ' use. With Actual 0 and Anterior 0 they come out as 0.
            For i = 1 To 6
                ' Periods still holding a DBNull Actual get consumption 0. A null Anterior is
                ' treated as 0, so the whole Actual reading counts as consumption.
                If Not (dtLecturas3.Rows(0).Item("P" & CStr(i) & "ActivaActual")) Is DBNull.Value Then
                    If (dtLecturas3.Rows(0).Item("P" & CStr(i) & "ActivaAnterior")) Is DBNull.Value Then
                        ' Writing 0 back also changes the stored Anterior, not only the
                        ' calculation.
                        dtLecturas3.Rows(0).Item("P" & CStr(i) & "ActivaAnterior") = 0
                    End If
                    ' The consumption is the Actual reading minus the Anterior reading, multiplied
                    ' by the subscriber's active multiplier. For example, 1500 minus 1200 with
                    ' cteI1 = 2 gives 600.
                    If dtLecturas3.Rows(0).Item("P" & CStr(i) & "ActivaActual") >= dtLecturas3.Rows(0).Item("P" & CStr(i) & "ActivaAnterior") Then
                        dtLecturas3.Rows(0).Item("P" & CStr(i) & "ActivaConsumo") = (dtLecturas3.Rows(0).Item("P" & CStr(i) & "ActivaActual") -
                            dtLecturas3.Rows(0).Item("P" & CStr(i) & "ActivaAnterior")) * cteI1
                    Else
                        ' A lower Actual than Anterior is taken as a counter rollover at 10^nccI1.
                        ' For example, with nccI1 = 5, Anterior 99990 and Actual 20 give (100000 -
                        ' 99990 + 20) = 30, times cteI1. The default of 10 digits applies when
                        ' ABONADOS gives no value.
                        dtLecturas3.Rows(0).Item("P" & CStr(i) & "ActivaConsumo") = (10 ^ nccI1 - dtLecturas3.Rows(0).Item("P" & CStr(i) & "ActivaAnterior") + _
                            dtLecturas3.Rows(0).Item("P" & CStr(i) & "ActivaActual")) * cteI1
                    End If
                Else
                    ' A DBNull Actual keeps its DBNull. Only the consumption is set to 0.
                    dtLecturas3.Rows(0).Item("P" & CStr(i) & "ActivaConsumo") = 0
                End If
                ' Exported energy follows the same pattern and also fills ExcedenteP<i>.
                If Not (dtLecturas3.Rows(0).Item("P" & CStr(i) & "SalidaActual")) Is DBNull.Value Then
                    If (dtLecturas3.Rows(0).Item("P" & CStr(i) & "SalidaAnterior")) Is DBNull.Value Then
                        dtLecturas3.Rows(0).Item("P" & CStr(i) & "SalidaAnterior") = 0
                    End If
                    ' For example, SalidaAnterior 40 and SalidaActual 70 with cteI1 = 3 give 90
                    ' for both SalidaConsumo and ExcedenteP<i>.
                    If dtLecturas3.Rows(0).Item("P" & CStr(i) & "SalidaActual") >= dtLecturas3.Rows(0).Item("P" & CStr(i) & "SalidaAnterior") Then
                        dtLecturas3.Rows(0).Item("P" & CStr(i) & "SalidaConsumo") = (dtLecturas3.Rows(0).Item("P" & CStr(i) & "SalidaActual") -
                            dtLecturas3.Rows(0).Item("P" & CStr(i) & "SalidaAnterior")) * cteI1
                        ' ExcedenteP<i> always receives the same value as P<i>SalidaConsumo, in
                        ' every branch, including the 0 branch.
                        dtLecturas3.Rows(0).Item("ExcedenteP" & CStr(i)) = (dtLecturas3.Rows(0).Item("P" & CStr(i) & "SalidaActual") -
                            dtLecturas3.Rows(0).Item("P" & CStr(i) & "SalidaAnterior")) * cteI1
                    Else
                        ' Exported energy uses the active multiplier and the active digit count
                        ' (cteI1, nccI1), not the reactive ones. Rollover works as for active
                        ' energy.
                        dtLecturas3.Rows(0).Item("P" & CStr(i) & "SalidaConsumo") = (10 ^ nccI1 - dtLecturas3.Rows(0).Item("P" & CStr(i) & "SalidaAnterior") + _
                            dtLecturas3.Rows(0).Item("P" & CStr(i) & "SalidaActual")) * cteI1
                        ' For example, nccI1 = 4, Anterior 9990 and Actual 15 give (10000 - 9990 +
                        ' 15) = 25, times cteI1, in both columns.
                        dtLecturas3.Rows(0).Item("ExcedenteP" & CStr(i)) = (10 ^ nccI1 - dtLecturas3.Rows(0).Item("P" & CStr(i) & "SalidaAnterior") + _
                            dtLecturas3.Rows(0).Item("P" & CStr(i) & "SalidaActual")) * cteI1
                    End If
                Else
                    dtLecturas3.Rows(0).Item("P" & CStr(i) & "SalidaConsumo") = 0
                    ' A null exported reading gives 0 in both consumption columns.
                    dtLecturas3.Rows(0).Item("ExcedenteP" & CStr(i)) = 0
                End If
                ' When Reactiva is False, a new row keeps P<i>ReactivaActual as DBNull, so its
                ' reactive consumption is 0. An existing row keeps its stored reactive values, and
                ' those go through the formula.
                If Not (dtLecturas3.Rows(0).Item("P" & CStr(i) & "ReactivaActual")) Is DBNull.Value Then
                    ' Reactive energy uses its own multiplier and digit count, read from CTE_REAC
                    ' and N_CC_REAC.
                    If (dtLecturas3.Rows(0).Item("P" & CStr(i) & "ReactivaAnterior")) Is DBNull.Value Then
                        dtLecturas3.Rows(0).Item("P" & CStr(i) & "ReactivaAnterior") = 0
                    End If
                    If dtLecturas3.Rows(0).Item("P" & CStr(i) & "ReactivaActual") >= dtLecturas3.Rows(0).Item("P" & CStr(i) & "ReactivaAnterior") Then
                        ' For example, ReactivaAnterior 500 and ReactivaActual 800 with cteR1 = 2
                        ' give 600.
                        dtLecturas3.Rows(0).Item("P" & CStr(i) & "ReactivaConsumo") = (dtLecturas3.Rows(0).Item("P" & CStr(i) & "ReactivaActual") -
                            dtLecturas3.Rows(0).Item("P" & CStr(i) & "ReactivaAnterior")) * cteR1
                    Else
                        ' Reactive rollover uses the reactive digit count nccR1 and the reactive
                        ' multiplier cteR1. For example, nccR1 = 6, Anterior 999900 and Actual 50
                        ' give 150, times cteR1.
                        dtLecturas3.Rows(0).Item("P" & CStr(i) & "ReactivaConsumo") = (10 ^ nccR1 - dtLecturas3.Rows(0).Item("P" & CStr(i) & "ReactivaAnterior") + _
                                dtLecturas3.Rows(0).Item("P" & CStr(i) & "ReactivaActual")) * cteR1
                    End If
                Else
                    ' ReactivaConsumo is set on every pass, so a stored reactive consumption never
                    ' survives unchanged.
                    dtLecturas3.Rows(0).Item("P" & CStr(i) & "ReactivaConsumo") = 0
                End If
            Next
            ' SqlCommandBuilder derives its UPDATE, INSERT and DELETE commands from the SELECT *
            ' of consulta3. The LECTURAS table therefore needs a primary key or unique column for
            ' the update to work.
            Dim commandbuilder As SqlCommandBuilder
            ' The builder reads its table and key information from consulta31's SelectCommand, the
            ' same SELECT * that loaded dtLecturas3.
            commandbuilder = New SqlCommandBuilder(consulta31)
            ' The commands are generated up front and assigned to the adapter. Update then uses
            ' the INSERT for a new row and the UPDATE for a changed existing one.
            consulta31.UpdateCommand = commandbuilder.GetUpdateCommand()
            consulta31.InsertCommand = commandbuilder.GetInsertCommand()
            consulta31.DeleteCommand = commandbuilder.GetDeleteCommand()
            ' Only rows whose state changed are written, so this is the one current-period row,
            ' inserted or updated. Any other rows that matched the SELECT stay as stored.
            consulta31.Update(dtLecturas3)
            ' False tells the caller that the current reading was saved and the previous month
            ' does not need recalculating.
            Return False
        End If
        ' mensajeerror is a local that starts empty, so this always starts a new message that
        ' names only this subscriber.
        If mensajeerror = "" Then
            ' ClienteTraspaso is appended to a fixed Spanish text that names subscribers with no
            ' previous reading.
            mensajeerror = "No se encontro lectura anterior para los siguientes clientes: " & ClienteTraspaso
        Else
            mensajeerror = mensajeerror & " , " & ClienteTraspaso
        End If
        ' True is returned when no previous-period row exists. The current period then gets no new
        ' reading, and this call has changed nothing in LECTURAS.
        Return True 'hay que recalcular la Lectura del mes anterior
        MessageBox.Show(mensajeerror, "Welnerio",
                               MessageBoxButtons.OK, MessageBoxIcon.Warning,
                               MessageBoxDefaultButton.Button1)
        Exit Function
' Every runtime error above lands here. Statements that already ran stay in effect, such as the
' renumbering UPDATE of consulta211, because no transaction wraps them.
error1:
        ' The message shows only Err.Description, without naming the subscriber being processed.
        MessageBox.Show(Err.Description, "Welnerio")
        Exit Function
    End Function
End Class

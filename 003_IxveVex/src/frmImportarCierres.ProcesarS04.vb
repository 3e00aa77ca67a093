Imports System.IO

Partial Public Class frmImportarCierres
    Inherits Form

    ''' <summary>
    ''' Imports one XML closing-report file. The file is read into a DataSet, and only a report
    ''' whose id is S04 is processed. For each meter under each concentrator, readings that close in
    ''' the month chosen on screen replace their TCONTRATOS rows. For a meter with a known customer,
    ''' the latest closing is then checked and handed to TraspasoLecturasCNuevoTNueva. The file then
    ''' goes to Procesados or to an Error folder. Because of On Error with Resume Next, a failing
    ''' statement is skipped and the run carries on.
    ''' </summary>
    Public Sub ProcesarS04(ByVal Fichero As String)
        On Error GoTo ErrorHandler

        Dim Tarifa As Integer
        Dim TipoContrato As Integer

        Dim CodClienteFichero As String = ""
        Dim HayLecturaAnterior As Boolean
        Dim FacturadaSinFactura As Boolean
        Dim NumSerie As String = ""
        Dim Facturado As Boolean = False
        Dim TablaActual As Boolean
        Dim CierreSinLecturasAnteriores As Boolean
        Dim NuevaLecturaMenor As Boolean
        Dim NuevasLecturas As Boolean

        Dim Meses As Integer

        Dim ContadoresConError As Integer = 0
        Dim dtComprobacion As New DataTable
        ' Tratando stays True for the whole run. Errors resume at the next statement, so control
        ' still reaches the reset to False near the end.
        Tratando = True
        ' The company's AplicarNuevasTarifas value is copied into the shared field. If no Empresa
        ' row matches, the field keeps whatever value it already had.
        Dim cmdEmpresaComp As New SqlClient.SqlCommand("Select AplicarNuevasTarifas from Empresa where CodigoEmpresa= @EMPRESA  ", db)
        cmdEmpresaComp.Parameters.Add("@EMPRESA", SqlDbType.NVarChar).Value = CodigoEmpresa

        Dim daEmpresaComp As New SqlClient.SqlDataAdapter(cmdEmpresaComp)
        daEmpresaComp.Fill(dtComprobacion)
        If dtComprobacion.Rows.Count > 0 Then
            AplicarNuevasTarifas = dtComprobacion.Rows(0).Item("AplicarNuevasTarifas")
        End If

        ' Facturar becomes True only in the S04 branch. Files with any other report id are
        ' therefore neither processed nor moved.
        Dim Facturar As Boolean = False
        Facturado = True

        Dim CierresConError As Integer = 0
        Dim ArchivoError As Boolean = False

        If Fichero <> "" Then

            Dim dsFichero As New DataSet
            ' ReadXml builds one table per repeated element and adds relation columns named after
            ' the parent, such as Cnc_Id, Cnt_Id and S04_Id. The loops below join rows by those
            ' columns.
            dsFichero.ReadXml(Fichero)

            If Not ArchivoError Then

                Facturado = False
                Dim dtContratos As New DataTable
                ' dtContratos gives the column layout for new rows. Only an insert command is
                ' generated, so the adapter is only ever used to add rows.
                Dim cmdContratos As New SqlClient.SqlCommand("SELECT * FROM TCONTRATOS WHERE EMPRESA=-1", dbTM)
                Dim daContratos As New SqlClient.SqlDataAdapter(cmdContratos)
                Dim cbContratos As New SqlClient.SqlCommandBuilder(daContratos)
                daContratos.Fill(dtContratos)
                daContratos.InsertCommand = cbContratos.GetInsertCommand

                ' The id is upper-cased before the Select Case, so "s04" in the file is matched
                ' too. The same text later names the readings table, its link column and the
                ' Procesados subfolder.
                Dim rptname As String = dsFichero.Tables("Report").Rows(0).Item("IdRpt").ToString.ToUpper


                Select Case rptname
                    Case "S04"
                        Facturar = False
                        FacturadaSinFactura = True
                        HayLecturaAnterior = False

                        Facturar = True
                        ArchivoError = False

                        Dim IDReport As Integer = dsFichero.Tables("Report").Rows(0).Item("Report_ID")
                        Dim Fecha As String
                        Dim añoOrg As String
                        Dim MesOrg As String

                        ' The closing of the chosen month falls on day 1 of the next one, in January of
                        ' the next year for December. The month is read from the screen because a
                        ' bimonthly meter below sets mes to the bimester for the files that follow.
                        añoOrg = año + CInt(cmbMes.SelectedItem) \ 12
                        ' For example, with año 2024 and month 3 on screen, añoOrg is "2024" and
                        ' MesOrg is "04". Readings are then kept when their Fhf text starts with
                        ' "202404". Month 12 gives "01" of the following year.
                        MesOrg = Format(CInt(cmbMes.SelectedItem) Mod 12 + 1, "00")
                        For fila As Integer = 0 To dsFichero.Tables("Cnc").Rows.Count - 1


                            ' Fecha receives the concentrator's Cnc_Id value, not a date.
                            ' CodClienteFichero receives its Id.
                            Fecha = dsFichero.Tables("Cnc").Rows(fila).Item("Cnc_Id")
                            CodClienteFichero = dsFichero.Tables("Cnc").Rows(fila).Item("Id")

                            For filaCont As Integer = 0 To dsFichero.Tables("Cnt").Rows.Count - 1
                                ' Only meters nested under the current concentrator share its
                                ' Cnc_Id. All other Cnt rows are skipped.
                                If dsFichero.Tables("Cnt").Rows(filaCont).Item("Cnc_Id").ToString <> dsFichero.Tables("Cnc").Rows(fila).Item("Cnc_Id").ToString Then Continue For

                                Dim FechaCierreIncorrecta As Boolean = False
                                ' These flags are reset for each meter, so one meter's outcome
                                ' does not leak into the next meter's error text.
                                CierreSinLecturasAnteriores = False
                                NuevaLecturaMenor = False
                                NuevasLecturas = False

                                NumSerie = dsFichero.Tables("Cnt").Rows(filaCont).Item("Id")
                                Dim CodigoAbonado As Long
                                Dim Abonado As String = ""
                                Dim Cnt_Id As String
                                ' Ctr stays 1, so the reading filter below keeps only contract 1
                                ' readings.
                                Dim Ctr As Integer = 1
                                Dim NumSerieFichero As String = dsFichero.Tables("Cnt").Rows(filaCont).Item("Id")
                                ' A result of -1 is treated further down as a customer that could
                                ' not be found. Such a meter gets its readings stored but is not
                                ' followed up.
                                CodigoAbonado = AbonadoContador(NumSerieFichero)
                                Dim cmdNombreAbonado As New SqlClient.SqlCommand("SELECT isnull(NOMBREABONADO,'') as NOMBREABONADO FROM ABONADOS WHERE EMPRESA=@EMPRESA AND CODABONADO=@CODABONADO", db)
                                cmdNombreAbonado.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                                cmdNombreAbonado.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = CodigoAbonado
                                ' ExecuteScalar needs db to be open already, because nothing in
                                ' this method opens it.
                                Abonado = cmdNombreAbonado.ExecuteScalar

                                Dim TieneErrCode As Boolean = False
                                Dim TipoError As String
                                ' The ErrCode column exists only if at least one Cnt element in
                                ' the file carries it. Its presence is checked first so that
                                ' reading the field cannot fail on files without it.
                                For columna As Integer = 0 To dsFichero.Tables("Cnt").Columns.Count - 1
                                    If dsFichero.Tables("Cnt").Columns(columna).ColumnName = "ErrCode" Then
                                        TieneErrCode = True
                                    End If
                                Next

                                ' A meter whose ErrCode holds a value is not imported at all and
                                ' ends up flagged as an incorrect closing record.
                                If Not TieneErrCode OrElse dsFichero.Tables("Cnt").Rows(filaCont).Item("ErrCode") Is DBNull.Value Then

                                    Cnt_Id = dsFichero.Tables("Cnt").Rows(filaCont).Item("Cnt_Id")
                                    Dim dvLecturas As New DataView(dsFichero.Tables(rptname))

                                    ' The filter keeps this meter's rows for contract Ctr whose
                                    ' Fhf starts with the closing year and month. Fhf text is laid
                                    ' out as year, month and day, as the Substring calls below
                                    ' show.
                                    dvLecturas.RowFilter = "Cnt_Id=" & dsFichero.Tables("Cnt").Rows(filaCont).Item("Cnt_Id") & "and Ctr=" & Ctr &
                                    "and Fhf like '" & añoOrg & MesOrg & "%'"
                                    Dim dtLecturas As DataTable = dvLecturas.ToTable

                                    For filaElemento As Integer = 0 To dtLecturas.Rows.Count - 1

                                        ' Each reading is matched on its full key of company,
                                        ' date, customer, serial, contract, tariff and period. An
                                        ' existing match is deleted before the new row is
                                        ' inserted, so importing the same file again replaces rows
                                        ' instead of duplicating them.
                                        Dim cmdExisteRegistro As New SqlClient.SqlCommand("SELECT COUNT(*) FROM TCONTRATOS WHERE EMPRESA=@EMPRESA AND FECHALECTURA=@FECHALECTURA AND CLIENTE=@CLIENTE AND NUMSERIE=@NUMSERIE AND NUMCONTRATO=@NUMCONTRATO AND TARIFA=@TARIFA AND FECHAINICIO=@FECHAINICIO AND FECHAFIN=@FECHAFIN", dbTM)
                                        cmdExisteRegistro.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                                        ' The Fhf text is turned into day/month/year before
                                        ' parsing; for example "20240401" becomes "01/04/2024".
                                        ' DateTime.Parse reads that text with the current culture,
                                        ' so the result depends on that culture's day and month
                                        ' order.
                                        cmdExisteRegistro.Parameters.Add("@FECHALECTURA", SqlDbType.DateTime).Value = DateTime.Parse(dtLecturas.Rows(filaElemento).Item("Fhf").ToString.Substring(6, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fhf").ToString.Substring(4, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fhf").ToString.Substring(0, 4))
                                        cmdExisteRegistro.Parameters.Add("@CLIENTE", SqlDbType.NVarChar).Value = CodigoAbonado
                                        cmdExisteRegistro.Parameters.Add("@NUMSERIE", SqlDbType.NVarChar).Value = dsFichero.Tables("Cnt").Rows(filaCont).Item("Id")
                                        cmdExisteRegistro.Parameters.Add("@NUMCONTRATO", SqlDbType.Float).Value = dtLecturas.Rows(filaElemento).Item("Ctr")
                                        ' The tariff code is Pt plus 20. Period 1 becomes 21 and
                                        ' period 6 becomes 26, which are the codes that
                                        ' FiltroPeriodo and guardarLecturasLog work with.
                                        cmdExisteRegistro.Parameters.Add("@TARIFA", SqlDbType.Float).Value = dtLecturas.Rows(filaElemento).Item("Pt") + 20
                                        cmdExisteRegistro.Parameters.Add("@FECHAINICIO", SqlDbType.DateTime).Value = DateTime.Parse(dtLecturas.Rows(filaElemento).Item("Fhi").ToString.Substring(6, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fhi").ToString.Substring(4, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fhi").ToString.Substring(0, 4))
                                        cmdExisteRegistro.Parameters.Add("@FECHAFIN", SqlDbType.DateTime).Value = DateTime.Parse(dtLecturas.Rows(filaElemento).Item("Fhf").ToString.Substring(6, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fhf").ToString.Substring(4, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fhf").ToString.Substring(0, 4))

                                        ' The explicit ExecuteScalar and ExecuteNonQuery calls
                                        ' need an open connection. The adapter Fill and Update
                                        ' calls open and close a closed connection by themselves.
                                        If dbTM.State <> ConnectionState.Open Then
                                            dbTM.Open()
                                        End If


                                        If cmdExisteRegistro.ExecuteScalar <> 0 Then
                                            Dim cmdEliminarRegistro As New SqlClient.SqlCommand("delete FROM TCONTRATOS WHERE EMPRESA=@EMPRESA AND FECHALECTURA=@FECHALECTURA AND CLIENTE=@CLIENTE AND NUMSERIE=@NUMSERIE AND NUMCONTRATO=@NUMCONTRATO AND TARIFA=@TARIFA AND FECHAINICIO=@FECHAINICIO AND FECHAFIN=@FECHAFIN", dbTM)
                                            cmdEliminarRegistro.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                                            cmdEliminarRegistro.Parameters.Add("@FECHALECTURA", SqlDbType.DateTime).Value = DateTime.Parse(dtLecturas.Rows(filaElemento).Item("Fhf").ToString.Substring(6, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fhf").ToString.Substring(4, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fhf").ToString.Substring(0, 4))
                                            cmdEliminarRegistro.Parameters.Add("@CLIENTE", SqlDbType.NVarChar).Value = CodigoAbonado
                                            cmdEliminarRegistro.Parameters.Add("@NUMSERIE", SqlDbType.NVarChar).Value = dsFichero.Tables("Cnt").Rows(filaCont).Item("Id")
                                            cmdEliminarRegistro.Parameters.Add("@NUMCONTRATO", SqlDbType.Float).Value = dtLecturas.Rows(filaElemento).Item("Ctr")
                                            cmdEliminarRegistro.Parameters.Add("@TARIFA", SqlDbType.Float).Value = dtLecturas.Rows(filaElemento).Item("Pt") + 20
                                            cmdEliminarRegistro.Parameters.Add("@FECHAINICIO", SqlDbType.DateTime).Value = DateTime.Parse(dtLecturas.Rows(filaElemento).Item("Fhi").ToString.Substring(6, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fhi").ToString.Substring(4, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fhi").ToString.Substring(0, 4))
                                            cmdEliminarRegistro.Parameters.Add("@FECHAFIN", SqlDbType.DateTime).Value = DateTime.Parse(dtLecturas.Rows(filaElemento).Item("Fhf").ToString.Substring(6, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fhf").ToString.Substring(4, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fhf").ToString.Substring(0, 4))
                                            cmdEliminarRegistro.ExecuteNonQuery()
                                        End If

                                        ' The new row starts with the key columns taken from the
                                        ' reading. The measured values come from the linked Value
                                        ' rows below.
                                        Dim dtrContrato As DataRow = dtContratos.NewRow

                                        dtrContrato("Empresa") = CodigoEmpresa

                                        dtrContrato("FechaLectura") = DateTime.Parse(dtLecturas.Rows(filaElemento).Item("Fhf").ToString.Substring(6, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fhf").ToString.Substring(4, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fhf").ToString.Substring(0, 4))

                                        dtrContrato("Tarifa") = dtLecturas.Rows(filaElemento).Item("Pt") + 20

                                        dtrContrato("NumContrato") = dtLecturas.Rows(filaElemento).Item("Ctr")
                                        dtrContrato("NumSerie") = NumSerieFichero

                                        dtrContrato("FechaFin") = DateTime.Parse(dtLecturas.Rows(filaElemento).Item("Fhf").ToString.Substring(6, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fhf").ToString.Substring(4, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fhf").ToString.Substring(0, 4))
                                        dtrContrato("FechaInicio") = DateTime.Parse(dtLecturas.Rows(filaElemento).Item("Fhi").ToString.Substring(6, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fhi").ToString.Substring(4, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fhi").ToString.Substring(0, 4))
                                        dtrContrato("Cliente") = CodigoAbonado

                                        dtrContrato("Telemedida") = "TG"


                                        ' Value rows belong to this reading through the column
                                        ' named after the report, for example S04_Id. If several
                                        ' rows match, the last non-null value for each field is
                                        ' the one kept.
                                        Dim dvValor As New DataView(dsFichero.Tables("Value"))

                                        dvValor.RowFilter = rptname & "_Id=" & dtLecturas.Rows(filaElemento).Item(rptname & "_Id")
                                        Dim dtvalor As DataTable = dvValor.ToTable

                                        For filaValor As Integer = 0 To dtvalor.Rows.Count - 1

                                            ' Each measure is copied only when present, so a
                                            ' missing value leaves the column at its default
                                            ' instead of writing DBNull over an earlier Value row.
                                            If Not dtvalor.Rows(filaValor).Item("AIa") Is DBNull.Value Then

                                                dtrContrato("ActivaAbs") = dtvalor.Rows(filaValor).Item("AIa")
                                            End If

                                            If Not dtvalor.Rows(filaValor).Item("AIi") Is DBNull.Value Then

                                                dtrContrato("ActivaInc") = dtvalor.Rows(filaValor).Item("AIi")
                                            End If

                                            If Not dtvalor.Rows(filaValor).Item("AEa") Is DBNull.Value Then

                                                dtrContrato("ExcedenteAbs") = dtvalor.Rows(filaValor).Item("AEa")
                                            End If

                                            If Not dtvalor.Rows(filaValor).Item("AEi") Is DBNull.Value Then

                                                dtrContrato("ExcedenteInc") = dtvalor.Rows(filaValor).Item("AEi")
                                            End If

                                            If Not dtvalor.Rows(filaValor).Item("R1A") Is DBNull.Value Then

                                                dtrContrato("Reactiva1Abs") = dtvalor.Rows(filaValor).Item("R1A")
                                            End If

                                            If Not dtvalor.Rows(filaValor).Item("R1i") Is DBNull.Value Then

                                                dtrContrato("Reactiva1Inc") = dtvalor.Rows(filaValor).Item("R1i")
                                            End If

                                            If Not dtvalor.Rows(filaValor).Item("R4a") Is DBNull.Value Then

                                                dtrContrato("Reactiva2Abs") = dtvalor.Rows(filaValor).Item("R4a")
                                            End If

                                            If Not dtvalor.Rows(filaValor).Item("R4i") Is DBNull.Value Then

                                                dtrContrato("Reactiva2Inc") = dtvalor.Rows(filaValor).Item("R4i")
                                            End If

                                            ' Mx and Fx come from the reading row itself, so each
                                            ' pass gives the same result. With no Value rows at
                                            ' all, Maxima and FechaMaxima stay unset.
                                            If Not dtLecturas.Rows(filaElemento).Item("Mx") Is DBNull.Value Then

                                                dtrContrato("Maxima") = dtLecturas.Rows(filaElemento).Item("Mx")
                                            End If

                                            If Not dtLecturas.Rows(filaElemento).Item("Fx") Is DBNull.Value Then

                                                Dim fechaMaxima As DateTime
                                                ' TryParse leaves FechaMaxima unset when the rebuilt
                                                ' text is not a valid date. However, an Fx shorter
                                                ' than eight characters makes Substring throw, which
                                                ' goes to ErrorHandler.
                                                If DateTime.TryParse(dtLecturas.Rows(filaElemento).Item("Fx").ToString.Substring(6, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fx").ToString.Substring(4, 2) & "/" & dtLecturas.Rows(filaElemento).Item("Fx").ToString.Substring(0, 4), fechaMaxima) Then

                                                    dtrContrato("FechaMaxima") = fechaMaxima
                                                End If

                                            End If

                                        Next

                                        dtContratos.Rows.Add(dtrContrato)

                                        ' Update runs after each Add and inserts only the rows
                                        ' still marked as added. Rows already written are accepted
                                        ' by the adapter and are not sent again.
                                        daContratos.Update(dtContratos)

                                    Next

                                    ' Only meters linked to a customer go on to check their
                                    ' previous closing.
                                    If CodigoAbonado <> -1 Then

                                        ' Each ISNULL supplies a default for a missing setting,
                                        ' for example contract type 1, monthly billing and no
                                        ' self-consumption. Only the first returned row is used.
                                        Dim cmdContadores As New SqlClient.SqlCommand("SELECT distinct ISNULL(TIPOCONTRATOTM,1) AS TIPOCONTRATO,TarifaXML,TarifaREE,ISNULL(ContadorTD,0) as ContadorTD,ISNULL(RepartoReal,0) as RepartoReal , ISNULL(ACFACTURA,1) AS DISCRI, ISNULL(MAXISN,'N0') AS MAXISN,ISNULL(CONTREAC,'NO') AS REACSN, ISNULL(P.MESES,1) AS MESES ,ISNULL(CONDABO,'') AS CONDABO ,ISNULL(TipoAutoconsumo,00) as TipoAutoconsumo 
                                    FROM ABONADOS A LEFT JOIN PERIODOS P ON A.EMPRESA=P.EMPRESA AND A.PERIODOFACTURACION=P.TIPO 
                                    left join TarifasAccesoCNE T on a.TarifaPeaje = T.Codigo 
                                    left join contadores c on a.empresa = c.EMPRESA and a.CodAbonado = c.ABONADO 
                                        WHERE A.EMPRESA=@empresa AND A.CODABONADO=@abonado", db)
                                        cmdContadores.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                                        cmdContadores.Parameters.Add("@abonado", SqlDbType.Int).Value = CodigoAbonado
                                        Dim daContadores As New SqlClient.SqlDataAdapter(cmdContadores)
                                        Dim dtContadores As New DataTable

                                        daContadores.Fill(dtContadores)
                                        Dim TarifaPeaje As String = ""
                                        Dim TarifaREE As String = ""
                                        Dim esReparto As Boolean = False

                                        Dim esTD As Boolean = False
                                        Dim TipoTelelectura As String = "N"
                                        Dim FiltroC As String = ""
                                        Dim ValidacionHorario As Boolean
                                        Dim Reactivas As Boolean
                                        If dtContadores.Rows.Count >= 1 Then
                                            ' TipoContrato is declared for the whole method. If no
                                            ' customer row is found, it keeps the previous meter's
                                            ' value and FiltroC stays empty.
                                            TipoContrato = dtContadores.Rows(0).Item("TipoContrato")
                                            TarifaPeaje = dtContadores.Rows(0).Item("TarifaXML")
                                            TarifaREE = dtContadores.Rows(0).Item("TarifaREE").ToString
                                            esTD = dtContadores.Rows(0).Item("ContadorTD")
                                            esReparto = dtContadores.Rows(0).Item("RepartoReal")
                                            Select Case dtContadores.Rows(0).Item("TipoAutoconsumo").ToString
                                                Case "00"
                                                    TipoTelelectura = "N"
                                                    FiltroC = " and ( NUMCONTRATO=" & TipoContrato & ") "

                                                Case "32", "33", "42", "43", "52", "55", "56", "57", "58", "63", "64", "71", "72", "73", "74"
                                                    TipoTelelectura = "C"
                                                    FiltroC = " and (NUMCONTRATO=" & TipoContrato & " Or NUMCONTRATO= 3) "
                                                Case Else
                                                    TipoTelelectura = "I"
                                                    FiltroC = " and (NUMCONTRATO=" & TipoContrato & " Or  NUMCONTRATO= 3) "
                                            End Select


                                            ' Reactive energy is processed unless CONTREAC is "NO"
                                            ' or empty; the ISNULL above already turns NULL into
                                            ' "NO".
                                            Reactivas = IIf(dtContadores.Rows(0).Item("ReacSN").ToString.ToUpper = "NO" Or dtContadores.Rows(0).Item("ReacSN").ToString.ToUpper = "", False, True)


                                            Meses = dtContadores.Rows(0).Item("MESES")
                                        End If


                                        ValidacionHorario = True

                                        Dim FiltroPeriodo As String

                                        ' A Tarifa of 1 keeps only code 20. Any other value,
                                        ' including the default 0, keeps codes 21 to 26.
                                        If Tarifa = 1 Then
                                            FiltroPeriodo = " and tarifa=20"
                                        Else
                                            FiltroPeriodo = " AND TARIFA >=21 AND TARIFA <=26 "
                                        End If

                                        ' The end date used is the latest FECHAFIN held in
                                        ' dtContratos for this serial, taken from rows added
                                        ' during this run. If no reading was inserted for the
                                        ' serial, Compute returns DBNull and the parse raises into
                                        ' ErrorHandler. Rows whose start and end fall on the same
                                        ' day are excluded, and the dates are compared as
                                        ' dd/MM/yyyy text.
                                        Dim SqlContratos As New SqlClient.SqlCommand("SELECT * FROM TCONTRATOS WHERE EMPRESA=@EMPRESA " & FiltroC & FiltroPeriodo & " AND  CONVERT(NVARCHAR(10),FECHAFIN,103) <>  CONVERT(NVARCHAR(10),FECHAINICIO,103) AND CONVERT(NVARCHAR(10),FECHAFIN,103)='" & Format(DateTime.Parse(dtContratos.Compute("MAX(FECHAFIN)", "NUMSERIE='" & NumSerie & "'")), "dd/MM/yyyy") & "'  AND NUMSERIE=@NUMSERIE  order by tarifa asc", dbTM)

                                        SqlContratos.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                                        SqlContratos.Parameters.Add("@TIPOCON", SqlDbType.Int).Value = TipoContrato
                                        SqlContratos.Parameters.Add("@FECHA", SqlDbType.DateTime).Value = Format(DateTime.Parse(dtContratos.Compute("MAX(FECHAFIN)", "NUMSERIE='" & NumSerie & "'")), "dd/MM/yyyy")
                                        SqlContratos.Parameters.Add("@NUMSERIE", SqlDbType.NVarChar).Value = NumSerie

                                        Dim daContratosOld As New SqlClient.SqlDataAdapter(SqlContratos)
                                        Dim dtContratosOld As New DataTable

                                        daContratosOld.Fill(dtContratosOld)

                                        ' The follow-up runs only when a closing row was found,
                                        ' the customer's settings were read, and CONDABO is not
                                        ' BAJA. Every other case is reported as Error Lecturas.
                                        If dtContratosOld.Rows.Count > 0 AndAlso dtContadores.Rows.Count > 0 AndAlso dtContadores.Rows(0).Item("CONDABO").ToString.ToUpper <> "BAJA" Then

                                            ' A valid closing ends on day 1 of a month, as
                                            ' CalcularPeriodoEnBaseFecha-style periods expect. For
                                            ' example, an end of 15/04/2024 is flagged, while
                                            ' 01/04/2024 goes on to the transfer.
                                            If DateTime.Parse(dtContratosOld.Rows(0).Item("FECHAFIN")).Day <> 1 Then

                                                NuevaLecturaMenor = True
                                            Else
                                                ' año and mes are form-level fields. For monthly
                                                ' billing mes is left as it is; otherwise it takes
                                                ' mesBim. Later files in the same run start from
                                                ' these values.
                                                año = CInt(txtanio.Text)
                                                If Meses = 1 Then
                                                    mes = mes
                                                Else
                                                    mes = mesBim
                                                End If
                                                ' The year and month passed are taken from the
                                                ' closing end date, not from the screen. The Boolean
                                                ' result is kept in NuevasLecturas and decides the
                                                ' Sin lectura anterior outcome below.
                                                NuevasLecturas = TraspasoLecturasCNuevoTNueva(dtContratosOld, dtContratosOld.Rows(0).Item("FECHAFIN"), dtContratosOld.Rows(0).Item("FECHAFIN").Year, dtContratosOld.Rows(0).Item("FECHAFIN").Month, CodigoAbonado, dtContadores.Rows(0).Item("TipoContrato"), dtContadores.Rows(0).Item("Discri"), Reactivas, ValidacionHorario, dtContadores.Rows(0).Item("MESES"), True, TarifaPeaje, NumSerie, TipoTelelectura)

                                            End If

                                        Else
                                            CierreSinLecturasAnteriores = True
                                        End If


                                    End If
                                Else
                                    FechaCierreIncorrecta = True
                                End If


                                ' The checks are made in a fixed order and the first true one sets
                                ' the message. For example, an unknown customer is reported as
                                ' such even if other flags are set.
                                TipoError = "OK"

                                If CodigoAbonado = -1 Then
                                    TipoError = "No se encontró el cliente"
                                ElseIf CierreSinLecturasAnteriores Then
                                    TipoError = "Error Lecturas"
                                ElseIf FechaCierreIncorrecta Then
                                    TipoError = "Error en el registro del cierre en el Fichero XML"
                                ElseIf NuevaLecturaMenor Then
                                    TipoError = "Fecha de cierre incorrecta"
                                ElseIf NuevasLecturas Then
                                    TipoError = "Sin lectura anterior"
                                Else
                                    TipoError = "OK"
                                End If


                                ' Every meter whose outcome is not OK adds one to CierresConError.
                                If TipoError <> "OK" Then
                                    CierresConError = CierresConError + 1
                                End If

                            Next


                        Next

                End Select

                ' A processed S04 file is moved to Procesados under a folder named after the
                ' report. A file of the same name already there is deleted first, so the newest
                ' import wins.
                Dim fs As New FileInfo(Fichero)
                Dim NombreFichero As String = fs.Name
                If Facturar = True AndAlso Not ArchivoError Then
                    If Not Directory.Exists(rutaImportarManual & "Procesados\" & rptname & "\") Then
                        Directory.CreateDirectory(rutaImportarManual & "Procesados\" & rptname & "\")
                    End If

                    If File.Exists(rutaImportarManual & "Procesados\" & rptname & "\" & NombreFichero) Then
                        File.Delete(rutaImportarManual & "Procesados\" & rptname & "\" & NombreFichero)
                    End If
                    File.Move(Fichero, rutaImportarManual & "Procesados\" & rptname & "\" & NombreFichero)
                End If

                If rptname Is Nothing Then
                    rptname = "DESCONOCIDO"
                End If

            End If

            ' ArchivoError is set only by ErrorHandler. Any runtime error during the run therefore
            ' sends the file to the Error folder under the application path and shows a message
            ' naming it.
            If ArchivoError Then
                ' The last segment after a backslash is used as the file name. A path without
                ' backslashes is used whole.
                Dim NombreFichero() As String = Fichero.Split("\")
                Dim ruta As String = NombreFichero(NombreFichero.Count - 1)

                If Not Directory.Exists(AppPath(True) & "FicherosS04\Procesados\Error\") Then
                    Directory.CreateDirectory(AppPath(True) & "FicherosS04\Procesados\Error\")
                End If

                If File.Exists(AppPath(True) & "FicherosS04\Procesados\Error\" & ruta) Then
                    File.Delete(AppPath(True) & "FicherosS04\Procesados\Error\" & ruta)
                End If
                File.Move(Fichero, AppPath(True) & "FicherosS04\Procesados\Error\" & ruta)
                ContadoresConError = ContadoresConError + 1
                MessageBox.Show("El fichero " & ruta & " no se pudo procesar", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If

        End If

        If ContadoresConError > 0 Then
        End If

        Tratando = False
        Exit Sub

' After recording the failure, Resume Next continues right after the failing statement, so the
' remaining meters are still processed. Inside the S04 branch FacturadaSinFactura is True and
' HayLecturaAnterior is False, so the meter being handled is also marked as Error Lecturas.
ErrorHandler:

        ArchivoError = True
        If HayLecturaAnterior = True Then
            TablaActual = True
        Else

            If FacturadaSinFactura = True Then
                CierreSinLecturasAnteriores = True
            End If
        End If
        Resume Next
    End Sub

End Class

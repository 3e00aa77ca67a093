' Builds a monthly XML report of switching-request statistics for one company and saves it under
' the application path. A grouped SQL query over the request-control table yields one row per
' province, distributor, issuing retailer, process family, client size band and access tariff.
' Each row becomes a report entry, gets an unpaid-debt count and optional detail sections chosen
' by the digits in Datos.tipoFichero, and is kept only if it carries some data. When
' CrearDistribuidora is 1, pre-summed rows from TablaPropia are appended. The message is
' serialized, passed to eliminarEtiquetasVacias and validated; the file is kept only when it has
' entries and passes validation.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Text
Imports C1.Win.C1TrueDBGrid
Imports ClosedXML.Excel
Imports Ionic.Zip
Imports IxveVex.IxveVex

Partial Public Class frmFormulariosOCSUM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the period and company from Datos and uses the form's connection db. Every step runs
    ''' inside one Try, so any exception ends the method with only its message shown. The exits
    ''' taken before the XML is written leave no file behind.
    ''' </summary>
    Public Sub CrearFicherosolicitudes()
        Try
            ' Groups requests dated up to @fechaFin, with no lower bound, so a group whose only
            ' requests predate the period still appears; the in-range sums and Solicitud tell such
            ' groups apart. Solicitud is the minimum of '1' (in range) and '2' (earlier), so it is
            ' '1' when at least one request falls in the period. The tariff comes from a joined
            ' history row with cambiotd=1 dated after the request, else from the current client.
            ' A3 requests dated inside a supply suspension window are excluded. The group by
            ' repeats each select expression, so both must change together.
            Dim sql As String = "Select 1 as Tipo," & _
                                CampoProvincia & " as ProvinciaSum," & _
                                "TablaProvincias.[prov-nom]," & _
                                "ISNULL(EmpresasDistribuidoras.Entidad,'')" & _
                                " as Entidad,FicherosXMLControlSolicitud.EmpresaEmisora," & _
                                "ISNULL(Comercializadoras.Entidad,'')" & _
                                " as EntidadEntrante,Comercializadoras.Nombre as NombreEmisora,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) " & _
                                "as CodigoProceso, " & _
                                "(Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else " & _
                                "(Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 " & _
                                "else 1 end) end) end) end) as TipoCliente," & _
                                "(case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje" & _
                                " else [abonados historico].tarifapeaje end) as TarifaPeaje" & _
                                ",TarifasPeajes.Texto as TextoTarifa" & _
                                ",TarifasAccesoCNE.TarifaXML," & _
                                "sum(case when FicherosXMLControlSolicitud.FechaSolicitud between @fechaIni and @fechaFin then 1 else 0 end)" & _
                                " as TotalSolicitudes," & _
                                "sum(case when FicherosXMLControlSolicitud.FechaSolicitud between @fechaIni and @fechaFin " & _
                                "then (case ficherosxmlcontrolsolicitud.codigoproceso when 'A3' then (case ficherosxmlcontrolsolicitud.codigopaso when '06'" & _
                                " then  1 else 0 end) else (case ficherosxmlcontrolsolicitud.codigopaso when '08' then  1 else 0 end) end) else 0 end)" & _
                                " as TotalAnuladas, " & _
                                "min(case when FicherosXMLControlSolicitud.FechaSolicitud between @fechaIni and @fechaFin " & _
                                "then '1' else '2' end) as Solicitud " & _
                                "from FicherosXMLControlSolicitud left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa" & _
                                " and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] " & _
                                "on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and" & _
                                " ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso" & _
                                " left join TablaProvincias on " & _
                                "Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] left join " & _
                                "EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo " & _
                                " left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and " & _
                                "FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo left join TarifasPeajes " & _
                                "on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and " & _
                                "(case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo " & _
                                "left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa " & _
                                "and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo where FicherosXMLControlSolicitud.empresa=@CodigoEmpresa" & _
                                " and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1') and " & _
                                "(FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro)))" & _
                                " and FicherosXMLControlSolicitud.FechaSolicitud <= @fechaFin " & _
                                "group by  " & CampoProvincia & ",TablaProvincias.[prov-nom]" & _
                                ",ISNULL(EmpresasDistribuidoras.Entidad,''),FicherosXMLControlSolicitud.EmpresaEmisora,ISNULL(Comercializadoras.Entidad,'')," & _
                                "Comercializadoras.Nombre,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) , " & _
                                "(Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50" & _
                                " then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 " & _
                                "then 2 else 1 end) end) end) end),TarifasPeajes.TExto,TarifasAccesoCNE.TarifaXML,(case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end) "

            ' The dates and company are bound as parameters, but CampoProvincia is spliced into
            ' the text, so it must be a valid SQL expression that also works inside the group by.
            Dim cmdSol As New SqlCommand(sql, db)
            cmdSol.Parameters.AddWithValue("@fechaIni", Datos.fechaIni)
            cmdSol.Parameters.AddWithValue("@fechaFin", Datos.fechaFin)
            cmdSol.Parameters.AddWithValue("@CodigoEmpresa", Datos.CodigoEmpresa)
            Dim dasol As New SqlDataAdapter(cmdSol)
            Dim dtsolic As New DataTable
            ' Fill opens and closes db by itself if it finds it closed, but ExecuteScalar later in
            ' the loop does not, so db must already be open when this method runs.
            dasol.Fill(dtsolic)

            Dim dtsolic2 As New DataTable
            Dim sql2 As String
            ' dtsolic2 keeps the empty table created above unless CrearDistribuidora is 1. All
            ' three variants read TablaPropia, sum the five counters per report key, and sort by
            ' province, incoming retailer, outgoing retailer and change type.
            If CrearDistribuidora = 1 Then
                ' Both flags set takes every Tipo; AltaDirecta alone drops Tipo 1 rows; with
                ' AltaDirecta not 1, Tipo 2 and Tipo 3 rows are dropped whatever
                ' CambiosSuministros holds.
                If AltaDirecta = 1 And CambiosSuministros = 1 Then
                    sql2 = "Select Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa,sum(Solicitudes) as Solicitudes,sum(Anuladas) as Anuladas,sum(Reposiciones) as Reposiciones,sum(Salientes) as Salientes,sum(Impagados) as Impagados from " & TablaPropia & " group by Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa order by Provincia,CEntrada,CSalida,TipoCambio"
                ElseIf AltaDirecta = 1 Then
                    sql2 = "Select Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa,sum(Solicitudes) as Solicitudes,sum(Anuladas) as Anuladas,sum(Reposiciones) as Reposiciones,sum(Salientes) as Salientes,sum(Impagados) as Impagados from " & TablaPropia & " where Tipo<>1 group by Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa order by Provincia,CEntrada,CSalida,TipoCambio"
                Else
                    sql2 = "Select Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa,sum(Solicitudes) as Solicitudes,sum(Anuladas) as Anuladas,sum(Reposiciones) as Reposiciones,sum(Salientes) as Salientes,sum(Impagados) as Impagados from " & TablaPropia & " where Tipo<>2 and Tipo<>3 group by Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa order by Provincia,CEntrada,CSalida,TipoCambio"
                End If
                ' TablaPropia is concatenated in as a table name, so it must name an existing
                ' table or view holding every grouped and summed column.
                Dim cmdSol2 As New SqlCommand(sql2, db)
                Dim dasol2 As New SqlDataAdapter(cmdSol2)
                dtsolic2 = New DataTable
                dasol2.Fill(dtsolic2)
            End If



            ' With no rows to report, the method stops before building the message, so no file is
            ' written. When CrearDistribuidora is 1, rows from either source are enough to
            ' continue.
            If CrearDistribuidora = 0 Then
                If dtsolic.Rows.Count = 0 Then
                    MsgBox("No hay Solicitudes")
                    Exit Sub
                End If
            Else
                If dtsolic.Rows.Count + dtsolic2.Rows.Count = 0 Then
                    MsgBox("No hay Solicitudes")
                    Exit Sub
                End If
            End If


            ' Header fields are fixed except the agent code, taken from Entidad, and the period.
            Dim mensaje = New MensajeSolicitudesRealizadas
            mensaje.Cabecera = New MensajeSolicitudesRealizadasCabecera
            mensaje.Cabecera.TipoAgente = MensajeSolicitudesRealizadasCabeceraTipoAgente.C
            mensaje.Cabecera.CodigoAgente = Entidad
            ' The period is the year and month of fechaFin as six digits. Date.Parse uses the
            ' current culture, so fechaFin must be a date string that culture accepts. The same
            ' value reappears in the file name.
            mensaje.Cabecera.Periodo = Date.Parse(fechaFin).ToString("yyyyMM")
            mensaje.Cabecera.TipoMercado = MensajeSolicitudesRealizadasCabeceraTipoMercado.E

            ' Each aggregated row yields at most one entry. sin_totales starts True only when the
            ' row has in-range requests and is switched on later by any unpaid debt or kept detail
            ' item; the entry is added only if it ends True.
            mensaje.SolicitudesRealizadas = New List(Of MensajeSolicitudesRealizadasDatosSolicitudes)
            For Each rwDatos As DataRow In dtsolic.Rows
                Dim sin_totales As Boolean
                ' Solicitud arrives as the string '1' or '2', and VB converts it for the
                ' comparison with 1. A group whose requests are all dated before fechaIni
                ' therefore starts with sin_totales False.
                If rwDatos.Item("Solicitud") = 1 Then sin_totales = True Else sin_totales = False

                Dim datosSolicitudes = New MensajeSolicitudesRealizadasDatosSolicitudes()
                ' Province codes above 52 and missing codes both become "00000". Otherwise the
                ' code is padded to two digits and then filled on the right to five: 8 becomes
                ' "08" and then "08000", and 28 becomes "28000".
                If Not IsDBNull(rwDatos.Item("ProvinciaSum")) Then
                    If rwDatos.Item("ProvinciaSum") > 52 Then
                        datosSolicitudes.Provincia = "00000"
                    Else
                        Dim cod1 As String = rwDatos.Item("ProvinciaSum").ToString.PadLeft(2, "0")
                        datosSolicitudes.Provincia = cod1.PadRight(5, "0")
                    End If
                Else
                    datosSolicitudes.Provincia = "00000"
                End If
                datosSolicitudes.Distribuidor = rwDatos.Item("Entidad").ToString
                ' Tipo 1 or 4 rows report this company as incoming retailer with outgoing "0"; any
                ' other Tipo swaps the roles. The main query sets Tipo to 1 on every row it
                ' returns.
                If rwDatos.Item("Tipo") = 1 Or rwDatos.Item("Tipo") = 4 Then
                    datosSolicitudes.Comer_entrante = Entidad
                    datosSolicitudes.Comer_saliente = "0"
                Else
                    datosSolicitudes.Comer_entrante = "0"
                    datosSolicitudes.Comer_saliente = Entidad
                End If
                ' The query already folds C1 and C2 into 'C', so only three codes arrive here: A3
                ' maps to C4, E1 to C6, and the rest to C3.
                If rwDatos.Item("CodigoProceso").ToString = "A3" Then
                    datosSolicitudes.TipoCambio = "C4"
                ElseIf rwDatos.Item("CodigoProceso").ToString = "E1" Then
                    datosSolicitudes.TipoCambio = "C6"
                Else
                    datosSolicitudes.TipoCambio = "C3"
                End If
                ' TipoCliente is the query's band for pckw_ab: up to 15 gives 5, up to 50 gives 4,
                ' up to 450 gives 3, up to 10000 gives 2, and above that 1. A null power counts as
                ' 0 and gives 5; a power of 30 yields 4.
                datosSolicitudes.TipoPunto = rwDatos.Item("TipoCliente").ToString
                ' The reported tariff code is derived from the tariff text by getCodTarifa, while
                ' the detail lookups below receive TarifaXML instead.
                Dim cod_tarifa = getCodTarifa(rwDatos.Item("TextoTarifa").ToString)
                datosSolicitudes.TarifaATR = cod_tarifa
                ' TotalSolicitudes counts only requests dated between fechaIni and fechaFin, so a
                ' group seen only before the period reports 0 sent even for Tipo 1 or 4.
                If rwDatos.Item("Tipo") = 1 Or rwDatos.Item("Tipo") = 4 Then
                    datosSolicitudes.TotalSolicitudesEnviadas = rwDatos.Item("TotalSolicitudes").ToString
                Else
                    datosSolicitudes.TotalSolicitudesEnviadas = "0"
                End If
                ' TotalAnuladas counts in-range requests whose step code is '06' for A3 and '08'
                ' for every other process. It is reported only for Tipo 1 rows that have in-range
                ' requests; otherwise it is zero.
                If rwDatos.Item("Tipo") = 1 And sin_totales = True Then
                    datosSolicitudes.SolicitudesAnuladas = rwDatos.Item("TotalAnuladas").ToString
                Else
                    datosSolicitudes.SolicitudesAnuladas = "0"
                End If
                datosSolicitudes.Reposiciones = "0"
                ' For Tipo 1 the in-range count is reported as requests sent and not repeated as
                ' outgoing clients; other types report it only as outgoing clients.
                If rwDatos.Item("Tipo") = 1 Then
                    datosSolicitudes.ClientesSalientes = "0"
                Else
                    datosSolicitudes.ClientesSalientes = rwDatos.Item("TotalSolicitudes").ToString
                End If

                ' filtro rebuilds the current row's grouping key as SQL conditions, so the
                ' unpaid-debt subquery counts only clients of this exact group. Where a key value
                ' is null it uses "is null", because a comparison with a null parameter never
                ' matches.
                Dim filtro As String = ""
                ' The text comparison decides which province column the key came from. The filter
                ' matches the grouping only when CampoProvincia is exactly this expression, or
                ' otherwise one whose values equal isnull(Abonados.ProvinciaSum,0).
                If CampoProvincia = "isnull(TablaProvincias.CodigoIne,'0')" Then
                    If Not IsDBNull(rwDatos.Item("ProvinciaSum")) Then
                        filtro = " and isnull(TablaProvincias.CodigoIne,'0')=@ProvinciaSum"
                    Else
                        filtro = " and TablaProvincias.codigoine is null"
                    End If
                Else
                    If Not IsDBNull(rwDatos.Item("ProvinciaSum")) Then
                        filtro = " and isnull(Abonados.ProvinciaSum,0)=@ProvinciaSum"
                    Else
                        filtro = " and Abonados.ProvinciaSum is null"
                    End If
                End If
                ' Entidad goes through the same ISNULL as in the select, so an empty-string
                ' distributor matches requests with no distributor joined.
                filtro += " and ISNULL(EmpresasDistribuidoras.Entidad,'')=@Entidad"

                ' Tipo 1 or 4 rows filter columns of FicherosXMLControlSolicitud, the table their
                ' subquery reads; other types filter FicherosXMLControl, read by the other
                ' subquery. A group coded 'C' stands for both C1 and C2, so it cannot match
                ' @CodigoProceso and both codes are spelled out instead.
                If rwDatos.Item("Tipo") = 1 Or rwDatos.Item("Tipo") = 4 Then
                    filtro += " and FicherosXMLControlSolicitud.empresaemisora=@EmpresaEmisora"
                    If rwDatos.Item("CodigoProceso") = "A3" Or rwDatos.Item("CodigoProceso") = "E1" Then
                        filtro += " and FicherosXMLControlSolicitud.CodigoProceso=@CodigoProceso"
                    Else
                        filtro += " and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2') "
                    End If
                Else
                    filtro += " and FicherosXMLControl.empresaemisora=@EmpresaEmisora"
                    If rwDatos.Item("CodigoProceso") = "A3" Or rwDatos.Item("CodigoProceso") = "E1" Then
                        filtro += " and FicherosXMLControl.CodigoProceso=@CodigoProceso"
                    Else
                        filtro += " and (FicherosXMLControl.CodigoProceso='C1' or FicherosXMLControl.CodigoProceso='C2') "
                    End If

                End If
                ' The client size band is recomputed with the same thresholds as the main query
                ' and compared with the row's TipoCliente.
                filtro += " and (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50" & _
                    " then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 " & _
                    "then 2 else 1 end) end) end) end)=@TipoCliente"
                ' The tariff test uses the same history-or-current choice as the grouping, and "is
                ' null" when the group had no tariff.
                If IsDBNull(rwDatos.Item("TarifaPeaje")) = False Then
                    filtro += " and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje" & _
                            " else [abonados historico].tarifapeaje" & _
                            " end)=@TarifaPeaje"
                Else
                    filtro += " and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje" & _
                            " else [abonados historico].tarifapeaje" & _
                            " end) is null"
                End If

                ' Both subqueries repeat the main query's joins and A3 suspension exclusion, but
                ' keep only requests dated between fechaIni and fechaFin. The outer count takes
                ' the company's Impagados rows whose Estado_impagado is not 'P' (a null state
                ' counts as not 'P') for clients in that list. count(*) counts records, so one
                ' client with three unpaid records adds 3.
                Dim cmdSolImp As SqlCommand
                If rwDatos.Item("Tipo") = 1 Or rwDatos.Item("Tipo") = 4 Then
                    cmdSolImp = New SqlCommand("Select count(*) as Cuenta from Impagados where codigo_empresa=@CodigoEmpresa and isnull(Estado_impagado,'')<>'P' and Codigo_Cliente in (Select Abonados.codabonado from FicherosXMLControlSolicitud left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo  left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo where FicherosXMLControlSolicitud.empresa=@CodigoEmpresa and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro))) and FicherosXMLControlSolicitud.FechaSolicitud between @fechaIni and @fechaFin " & filtro & ")", db)
                Else
                    ' Same count with FicherosXMLControl as the driving table, used for rows whose
                    ' Tipo is neither 1 nor 4.
                    cmdSolImp = New SqlCommand("Select count(*) as Cuenta from Impagados where codigo_empresa=@CodigoEmpresa and isnull(Estado_impagado,'')<>'P' and Codigo_Cliente in (Select Abonados.codabonado from FicherosXMLControl left join Abonados on FicherosXMLControl.empresa=Abonados.empresa and FicherosXMLControl.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrol.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrol.codigocliente=[abonados historico].codabonado and ficherosxmlcontrol.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo  left join Comercializadoras on FicherosXMLControl.empresa=Comercializadoras.empresa and FicherosXMLControl.empresaEmisora=Comercializadoras.codigo left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo where FicherosXMLControl.empresa=@CodigoEmpresa and (FicherosXMLControl.CodigoProceso='C1' or FicherosXMLControl.CodigoProceso='C2' or FicherosXMLControl.CodigoProceso='A3' or ficherosxmlcontrol.codigoproceso='E1' ) and (FicherosXMLControl.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrol.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControl.fechasolicitud>abonados.fechafinsuspensionsuministro))) and FicherosXMLControl.FechaSolicitud between @fechaIni and @fechaFin " & filtro & ")", db)
                End If
                ' Every parameter is added even when filtro does not use it. A null key value is
                ' bound as DBNull but never read, since the filter tests "is null" instead.
                cmdSolImp.Parameters.AddWithValue("@CodigoEmpresa", Datos.CodigoEmpresa)
                cmdSolImp.Parameters.AddWithValue("@fechaIni", Datos.fechaIni)
                cmdSolImp.Parameters.AddWithValue("@fechaFin", Datos.fechaFin)
                cmdSolImp.Parameters.AddWithValue("@ProvinciaSum", rwDatos.Item("ProvinciaSum"))
                cmdSolImp.Parameters.AddWithValue("@Entidad", rwDatos.Item("Entidad"))
                cmdSolImp.Parameters.AddWithValue("@EmpresaEmisora", rwDatos.Item("EmpresaEmisora"))
                cmdSolImp.Parameters.AddWithValue("@CodigoProceso", rwDatos.Item("CodigoProceso"))
                cmdSolImp.Parameters.AddWithValue("@TipoCliente", rwDatos.Item("TipoCliente"))
                cmdSolImp.Parameters.AddWithValue("@TarifaPeaje", rwDatos.Item("TarifaPeaje"))

                ' count(*) yields one numeric row. A nonzero count is reported and makes the entry
                ' worth emitting even when it had no in-range requests.
                Dim CueImp = cmdSolImp.ExecuteScalar
                If CueImp IsNot Nothing Then
                    If CueImp <> 0 Then
                        datosSolicitudes.NumImpagados = CueImp.ToString
                        If sin_totales = False Then
                            sin_totales = True
                        End If
                    Else
                        datosSolicitudes.NumImpagados = "0"
                    End If
                Else
                    datosSolicitudes.NumImpagados = "0"
                End If

                ' Each digit in Datos.tipoFichero turns on one detail section: 2 pending reply, 3
                ' accepted, 4 rejected, 5 pending activation, 6 activated. Each lookup receives
                ' the province as text (a null becomes an empty string), the mapped distributor,
                ' change type and point type, the issuing retailer and TarifaXML.
                If Datos.tipoFichero.Contains("2") Then
                    Dim listPendientesRespuesta = getPendientes(rwDatos.Item("ProvinciaSum").ToString, datosSolicitudes.Distribuidor, rwDatos.Item("EmpresaEmisora").ToString, datosSolicitudes.TipoCambio, datosSolicitudes.TipoPunto, rwDatos.Item("TarifaXML").ToString)
                    datosSolicitudes.DetallePendientesRespuesta = New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetallePendientesRespuesta)
                    For Each item In listPendientesRespuesta
                        ' Items with no count are dropped, and any kept item forces the entry into
                        ' the message. The list is created even when nothing is kept, so an
                        ' emitted entry may carry an empty section.
                        If Not IsNothing(item.NumSolicitudesPendientes) Then
                            If sin_totales = False Then
                                sin_totales = True
                            End If
                            datosSolicitudes.DetallePendientesRespuesta.Add(item)
                        End If
                    Next
                End If

                ' Same pattern for accepted requests, keyed on NumSolicitudesAceptadas being set.
                If Datos.tipoFichero.Contains("3") Then
                    Dim listAceptadas = GetAceptadas(rwDatos.Item("ProvinciaSum").ToString, datosSolicitudes.Distribuidor, rwDatos.Item("EmpresaEmisora").ToString, datosSolicitudes.TipoCambio, datosSolicitudes.TipoPunto, rwDatos.Item("TarifaXML").ToString)
                    datosSolicitudes.DetalleAceptadas = New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas)
                    For Each item In listAceptadas
                        If Not IsNothing(item.NumSolicitudesAceptadas) Then
                            If sin_totales = False Then
                                sin_totales = True
                            End If

                            datosSolicitudes.DetalleAceptadas.Add(item)
                        End If
                    Next
                End If

                ' Same pattern for rejected requests, keyed on NumSolicitudesRechazadas.
                If Datos.tipoFichero.Contains("4") Then
                    Dim listRechazadas = GetRechazadas(rwDatos.Item("ProvinciaSum").ToString, datosSolicitudes.Distribuidor, rwDatos.Item("EmpresaEmisora").ToString, datosSolicitudes.TipoCambio, datosSolicitudes.TipoPunto, rwDatos.Item("TarifaXML").ToString)
                    datosSolicitudes.DetalleRechazadas = New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleRechazadas)
                    For Each item In listRechazadas
                        If Not IsNothing(item.NumSolicitudesRechazadas) Then
                            If sin_totales = False Then
                                sin_totales = True
                            End If
                            datosSolicitudes.DetalleRechazadas.Add(item)
                        End If
                    Next
                End If

                ' Same pattern for requests pending activation, keyed on
                ' NumSolicitudesPdteActivacion.
                If Datos.tipoFichero.Contains("5") Then
                    Dim listPdteActivacion = GetPendienteActivacion(rwDatos.Item("ProvinciaSum").ToString, datosSolicitudes.Distribuidor, rwDatos.Item("EmpresaEmisora").ToString, datosSolicitudes.TipoCambio, datosSolicitudes.TipoPunto, rwDatos.Item("TarifaXML").ToString)
                    datosSolicitudes.DetallePdteActivacion = New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetallePdteActivacion)
                    For Each item In listPdteActivacion
                        If Not IsNothing(item.NumSolicitudesPdteActivacion) Then
                            If sin_totales = False Then
                                sin_totales = True
                            End If
                            datosSolicitudes.DetallePdteActivacion.Add(item)
                        End If
                    Next
                End If

                ' Same pattern for activated requests, keyed on NumSolicitudesActivadas.
                If Datos.tipoFichero.Contains("6") Then
                    Dim listActivadas = GetActivacion(rwDatos.Item("ProvinciaSum").ToString, datosSolicitudes.Distribuidor, rwDatos.Item("EmpresaEmisora").ToString, datosSolicitudes.TipoCambio, datosSolicitudes.TipoPunto, rwDatos.Item("TarifaXML").ToString)
                    datosSolicitudes.DetalleActivadas = New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas)
                    For Each item In listActivadas
                        If Not IsNothing(item.NumSolicitudesActivadas) Then
                            If sin_totales = False Then
                                sin_totales = True
                            End If
                            datosSolicitudes.DetalleActivadas.Add(item)
                        End If
                    Next
                End If

                ' An entry with no in-range requests, no unpaid debts and no kept detail item is
                ' discarded here.
                If sin_totales Then
                    mensaje.SolicitudesRealizadas.Add(datosSolicitudes)
                End If
            Next

            ' Rows from TablaPropia already carry summed counters and their own retailer codes, so
            ' they skip the unpaid-debt query and the sin_totales gate.
            If CrearDistribuidora = 1 Then
                For Each rwDatos As DataRow In dtsolic2.Rows

                    Dim datosSolicitudes = New MensajeSolicitudesRealizadasDatosSolicitudes()
                    ' Same province rule as above: above 52 or null gives "00000", and otherwise
                    ' 5, for example, becomes "05000".
                    If Not IsDBNull(rwDatos.Item("Provincia")) Then
                        If rwDatos.Item("Provincia") > 52 Then
                            datosSolicitudes.Provincia = "00000"
                        Else
                            Dim cod1 As String = rwDatos.Item("Provincia").ToString.PadLeft(2, "0")
                            datosSolicitudes.Provincia = cod1.PadRight(5, "0")
                        End If
                    Else
                        datosSolicitudes.Provincia = "00000"
                    End If
                    datosSolicitudes.Distribuidor = rwDatos.Item("Distribuidor").ToString
                    ' The incoming retailer comes straight from the row rather than from Entidad,
                    ' so direct rows can name any retailer.
                    datosSolicitudes.Comer_entrante = rwDatos.Item("CEntrada").ToString

                    ' Tested on the raw TipoCambio before mapping: A3, C4 and E1 have no outgoing
                    ' retailer.
                    If rwDatos.Item("TipoCambio").ToString = "A3" Or rwDatos.Item("TipoCambio").ToString = "C4" Or rwDatos.Item("TipoCambio").ToString = "E1" Then
                        datosSolicitudes.Comer_saliente = "0"
                    Else
                        datosSolicitudes.Comer_saliente = rwDatos.Item("CSalida").ToString
                    End If

                    ' Unlike the first loop, the raw code here may already be C4, so both A3 and
                    ' C4 map to C4; E1 maps to C6 and anything else to C3.
                    If rwDatos.Item("TipoCambio").ToString = "A3" Or rwDatos.Item("TipoCambio").ToString = "C4" Then
                        datosSolicitudes.TipoCambio = "C4"
                    ElseIf rwDatos.Item("TipoCambio").ToString = "E1" Then
                        datosSolicitudes.TipoCambio = "C6"
                    Else
                        datosSolicitudes.TipoCambio = "C3"
                    End If
                    datosSolicitudes.TipoPunto = rwDatos.Item("TipoPunto").ToString
                    Dim cod_tarifa = getCodTarifa(rwDatos.Item("NombreTarifa").ToString)
                    datosSolicitudes.TarifaATR = cod_tarifa
                    ' Solicitudes feeds both requests sent and outgoing clients, and the unpaid
                    ' count is copied from the summed Impagados column instead of being queried.
                    datosSolicitudes.TotalSolicitudesEnviadas = rwDatos.Item("Solicitudes").ToString
                    datosSolicitudes.SolicitudesAnuladas = rwDatos.Item("Anuladas").ToString
                    datosSolicitudes.Reposiciones = "0"
                    datosSolicitudes.ClientesSalientes = rwDatos.Item("Solicitudes").ToString

                    datosSolicitudes.NumImpagados = rwDatos.Item("Impagados").ToString

                    ' Each direct lookup returns one item per delay band with data, or none, so a
                    ' section with no data stays empty.
                    If Datos.tipoFichero.Contains("2") Then
                        datosSolicitudes.DetallePendientesRespuesta = getPendientesDirectas(rwDatos.Item("Provincia"), rwDatos.Item("Distribuidor"), rwDatos.Item("CEntrada"), rwDatos.Item("CSalida"), rwDatos.Item("TipoCambio"), rwDatos.Item("TipoPunto"), rwDatos.Item("Tarifa"))
                    End If

                    If Datos.tipoFichero.Contains("3") Then
                        datosSolicitudes.DetalleAceptadas = GetAceptadasDirectas(rwDatos.Item("Provincia"), rwDatos.Item("Distribuidor"), rwDatos.Item("CEntrada"), rwDatos.Item("CSalida"), rwDatos.Item("TipoCambio"), rwDatos.Item("TipoPunto"), rwDatos.Item("Tarifa"))
                    End If

                    If Datos.tipoFichero.Contains("4") Then
                        datosSolicitudes.DetalleRechazadas = GetRechazadasDirectas(rwDatos.Item("Provincia"), rwDatos.Item("Distribuidor"), rwDatos.Item("CEntrada"), rwDatos.Item("CSalida"), rwDatos.Item("TipoCambio"), rwDatos.Item("TipoPunto"), rwDatos.Item("Tarifa"))
                    End If

                    If Datos.tipoFichero.Contains("5") Then
                        datosSolicitudes.DetallePdteActivacion = GetPendienteActivacionDirectas(rwDatos.Item("Provincia"), rwDatos.Item("Distribuidor"), rwDatos.Item("CEntrada"), rwDatos.Item("CSalida"), rwDatos.Item("TipoCambio"), rwDatos.Item("TipoPunto"), rwDatos.Item("Tarifa"))
                    End If

                    If Datos.tipoFichero.Contains("6") Then
                        datosSolicitudes.DetalleActivadas = GetActivacionDirectas(rwDatos.Item("Provincia"), rwDatos.Item("Distribuidor"), rwDatos.Item("CEntrada"), rwDatos.Item("CSalida"), rwDatos.Item("TipoCambio"), rwDatos.Item("TipoPunto"), rwDatos.Item("Tarifa"))
                    End If
                    ' Direct rows are added unconditionally, even when every counter is zero.
                    mensaje.SolicitudesRealizadas.Add(datosSolicitudes)

                Next
            End If

            ' The name joins "SI_", Entidad, "_E_", the yyyyMM period and "_00". A second run for
            ' the same agent and month overwrites the earlier file, because StreamWriter truncates
            ' an existing file.
            Dim NombreFichero As String = "SI_" & Entidad & "_E_" & Date.Parse(fechaFin).ToString("yyyyMM") & "_00"
            ' AppPath(True) is joined directly to the folder name, so it must end in a separator.
            ' The FicherosOCSUM folder must exist, or StreamWriter throws into the Catch.
            Dim Fichero As String = Datos.AppPath(True) & "FicherosOCSUM\" & NombreFichero & ".xml"

            ' The writer is disposed at End Using, so the file is complete and closed before
            ' eliminarEtiquetasVacias and validarXML open it.
            Using sw As New StreamWriter(Fichero)
            Dim xmlHelper As New XmlHelper()
            Dim serializedXML As String = xmlHelper.Serialize(New XmlSerializer(mensaje.GetType()), mensaje, Encoding.UTF8)
            sw.Write(serializedXML)
            End Using

            ' eliminarEtiquetasVacias runs before validation, so validarXML checks the file as
            ' that call leaves it. The file is written and processed even when no entries were
            ' collected, and is then removed just below.
            eliminarEtiquetasVacias(Fichero)
            If mensaje.SolicitudesRealizadas.Count > 0 Then
                ' A file that fails validarXML is deleted, so only files that passed remain on
                ' disk.
                If Not validarXML(Fichero) Then
                    MessageBox.Show("Hubo un error generando el fichero", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    File.Delete(Fichero)

                Else
                    MessageBox.Show("Fichero creado correctamente." + vbCrLf + "Ruta: " + Fichero + "", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If
            Else
                ' No entry survived the filters, so the written file is removed and the user is
                ' told there were no requests.
                File.Delete(Fichero)
                MsgBox("No hay Solicitudes.")
                Exit Sub
            End If

        Catch ex As Exception
            ' Any failure, from SQL, date parsing, file access or a lookup, ends here with only
            ' the message shown, and a file already written is left as it is.
            MessageBox.Show(ex.Message)
        End Try
    End Sub


End Class

' Counts pending switching requests for the response messages, grouped by province, distributor,
' retailer, change type, point type, tariff and delay band, and returns per-band totals as
' response objects. getPendientes reads the request and reply tables. On its first use it fills a
' work table for the current company and user with requests that are unanswered or were accepted
' only after the end date, aggregates them, and caches the result in the form's dvPendientes view.
' Each later call only refilters that view. getPendientesDirectas reads Datos.TablaPropia again on
' every call, choosing rows by the Datos.AltaDirecta and Datos.CambiosSuministros switches. Both
' methods use the same delay bands of up to 5 days, 6 to 15, and more than 15, and both take their
' cut-off from Datos.fechaFin through @FechaFin.
Imports C1.Win.C1TrueDBGrid
Imports ClosedXML.Excel
Imports WinSCP
Imports IxveVex.IxveVex
Partial Public Class frmFormulariosOCSUM
    Inherits System.Windows.Forms.Form

#Region "WebServices"
    ''' <summary>
    ''' Returns one entry per delay band that has rows for the given province, distributor entity,
    ''' incoming retailer, change type (C3, C4 or C6), point type and tariff, or a single empty
    ''' entry when nothing matches. Only the first build runs the SQL. The arguments shape the view
    ''' filter and never reach the queries.
    ''' </summary>
    Function getPendientes(ByVal Provincia As String, ByVal Distribuidor As String, ByVal ComerEntrante As String, ByVal TipoCambio As String, _
                            ByVal TipoPunto As String, ByVal Tarifa As String) As List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetallePendientesRespuesta)
        Try
            ' The view is built only when dvPendientes is Nothing. Later calls just change its
            ' filter, so the counts keep the @FechaFin of the call that built it.
            If dvPendientes Is Nothing Then
                Dim Tabla As String
                'cargar coleccion
                Tabla = "TmpPendientes" & Trim(Datos.CodigoEmpresa) & Trim(Datos.CodigoUsuario)

                ' Dropping first lets the SELECT INTO below create the table afresh. When no table
                ' exists yet the drop fails, and the empty Catch lets the build go on.
                Dim cmdTmpElec As New SqlClient.SqlCommand("Drop table " & Tabla, Datos.db)
                ' A timeout of 0 puts no time limit on the long statements run through this
                ' command.
                cmdTmpElec.CommandTimeout = 0
                ' The parameter is added once and stays on this command object while its
                ' CommandText is replaced, so both statements below see the same @FechaFin. A
                ' Nothing date is sent as an empty string.
                cmdTmpElec.Parameters.AddWithValue("@FechaFin", If(Datos.fechaFin, ""))
                Try
                    cmdTmpElec.ExecuteNonQuery()
                Catch ex As Exception

                End Try
                ' The first set holds C1, C2, A3 and E1 requests up to @FechaFin that have no
                ' matching FicherosXMLControl row, that is, no recorded reply. An A3 request is
                ' left out when the customer has a supply suspension that started on or before the
                ' request and either has no end or ends on or after it. FechaAcepta is today's
                ' date as dd/MM/yyyy text, so the delay of these requests runs up to today.
                ' DISTINCT removes the duplicates the left joins bring in.
                cmdTmpElec.CommandText = "Select distinct ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino," _
                                                       & "FicherosXMLControlSolicitud.CodigoProceso, ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud ," _
                                                       & " ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ,ficherosxmlcontrolsolicitud.fechasolicitud," _
                                                       & " ficherosxmlcontrolsolicitud.[version],'" & Now.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture) & "' as FechaAcepta into " & Tabla & " from FicherosXMLControlSolicitud " _
                                                       & "left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado " _
                                                       & "left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso " _
                                                       & "left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] " _
                                                       & "left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo  " _
                                                       & "LEFT JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] " _
                                                       & "left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo " _
                                                       & "left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo " _
                                                       & "left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo " _
                                                       & "where FicherosXMLControl.Empresa is null and FicherosXMLControlSolicitud.empresa=" & Datos.CodigoEmpresa & " and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro))) and FicherosXMLControlSolicitud.FechaSolicitud <= @FechaFin"
                ' SELECT INTO creates Tabla with the columns of this select, so the insert below
                ' must give the same ten columns in the same order.
                cmdTmpElec.ExecuteNonQuery()

                ' The second set holds requests that have a step '02' reply whose FechaAceptacion
                ' is later than @FechaFin, so they still count as pending at that date. The value
                ' text is cut by position: characters 9-10, 6-7 and 1-4 become day/month/year.
                ' Grouping by the request key with MAX keeps one row per request, carrying its
                ' latest acceptance date.
                cmdTmpElec.CommandText = "insert into " & Tabla & " Select ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,FicherosXMLControlSolicitud.CodigoProceso , ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ,ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version]," _
                                        & "max(substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4))" _
                                        & " as FechaAcepta from FicherosXMLControlSolicitud " _
                                        & "left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado " _
                                       & "left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso " _
                                        & "left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] " _
                                        & "left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo  " _
                                        & "inner JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] " _
                                        & "inner join FicherosXMLDatos on FicherosXMLDatos.empresa=FicherosXMLControl.empresa and FicherosXMLDatos.codigoproceso=FicherosXMLControl.codigoproceso and FicherosXMLDatos.codigopaso=ficherosxmlcontrol.codigopaso and FicherosXMLDatos.codigosolicitud=FicherosXMLControl.codigosolicitud and FicherosXMLDatos.secuenciasolicitud=ficherosxmlcontrol.secuenciasolicitud and left(FicherosXMLDatos.codigocups,20)=left(FicherosXMLControl.codigocups,20) and FicherosXMLDatos.FechaSolicitud=FicherosXMLControl.FechaSolicitud and FicherosXMLDatos.Version=FicherosXMLControl.Version  " _
                                        & "left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo " _
                                         & "left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo " _
                                     & "left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo " _
                                        & "where FicherosXMLControlSolicitud.empresa=" & Datos.CodigoEmpresa & " and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) and FicherosXMLControlSolicitud.FechaSolicitud <= @FechaFin and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro))) and FicherosXMLControl.CodigoPaso='02'" _
                                        & " and convert(datetime,substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4)) > @FechaFin and FicherosXMLDatos.Descripcion='FechaAceptacion' group by ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,FicherosXMLControlSolicitud.CodigoProceso , ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ,ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version] "
                ' The sets cannot overlap, because the first needs no FicherosXMLControl match and
                ' the second needs one. Tabla therefore holds one row per request key, which the
                ' count below joins back to the request table.
                cmdTmpElec.ExecuteNonQuery()

                ' Counts requests per group. TipoCliente comes from pckw_ab, with null taken as 0:
                ' up to 15 gives 5, up to 50 gives 4, up to 450 gives 3, up to 10000 gives 2, and
                ' above that gives 1. For example, 100 gives 3. Retraso is the number of days from
                ' the request to FechaAcepta: up to 5 gives 1, 6 to 15 gives 2, and more gives 3.
                ' For example, 9 days gives 2. The group by repeats each expression and must stay
                ' in step with the select list. CampoProvincia is inserted as SQL text, so it must
                ' be valid in both places. Each request counts once, however many reply rows the
                ' joins bring with it.
                Dim cm As New SqlClient.SqlCommand("Select " & CampoProvincia & " as Provinciasum,TablaProvincias.[prov-nom],ISNULL(EmpresasDistribuidoras.Entidad,'') as Entidad," _
                                                & "FicherosXMLControlSolicitud.EmpresaEmisora,ISNULL(Comercializadoras.Entidad,'') as EntidadEntrante,Comercializadoras.Nombre as NombreEmisora,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) as CodigoProceso, (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 else 1 end) end) end) end) as TipoCliente,TarifasPeajes.Texto as TextoTarifa,TarifasAccesoCNE.TarifaXML,count(distinct convert(nvarchar(10),ficherosxmlcontrolsolicitud.EMPRESA) + '-' + CONVERT(nvarchar(10),ficherosxmlcontrolsolicitud.empresaemisora) + '-' + CONVERT(nvarchar(10),ficherosxmlcontrolsolicitud.empresadestino) + '-' + (case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) + '-' + ficherosxmlcontrolsolicitud.codigopaso + '-' + ficherosxmlcontrolsolicitud.codigosolicitud + '-' + ficherosxmlcontrolsolicitud.secuenciasolicitud + '-' + ficherosxmlcontrolsolicitud.codigocups + '-' + convert(nvarchar(10),ficherosxmlcontrolsolicitud.fechasolicitud,103) + '-' + ficherosxmlcontrolsolicitud.[version]) as TotalSolicitudes, (case when datediff(D,FicherosXMLControlSolicitud.fechasolicitud," & Tabla & ".FechaAcepta) <= 5 then 1 else (case when datediff(D,FicherosXMLControlSolicitud.fechasolicitud," & Tabla & ".FechaAcepta) <= 15 then 2 else 3 end ) end) as Retraso from " & Tabla _
                                                & " inner join FicherosXMLControlSolicitud on " & Tabla & ".empresa=FicherosXMLControlSolicitud.empresa and " & Tabla & ".Empresaemisora=FicherosXMLControlSolicitud.empresaemisora and " & Tabla & ".empresadestino=FicherosXMLControlSolicitud.empresadestino and " & Tabla & ".codigoproceso=FicherosXMLControlSolicitud.CodigoProceso and " & Tabla & ".codigopaso=FicherosXMLControlSolicitud.codigopaso and " & Tabla & ".codigosolicitud=FicherosXMLControlSolicitud.codigosolicitud and " & Tabla & ".secuenciasolicitud=FicherosXMLControlSolicitud.secuenciasolicitud and " & Tabla & ".codigocups=FicherosXMLControlSolicitud.codigocups and " & Tabla & ".fechasolicitud=FicherosXMLControlSolicitud.fechasolicitud and " & Tabla & ".version=FicherosXMLControlSolicitud.version " _
                                                & "left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado " _
                                  & "left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso " _
                                                & "left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] " _
                                                & "left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo  " _
                                                & "LEFT JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] " _
                                                & "left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo " _
                                                & "left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo " _
                                     & "left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo " _
                                                 & "group by " & CampoProvincia & ",TablaProvincias.[prov-nom],ISNULL(EmpresasDistribuidoras.Entidad,''),FicherosXMLControlSolicitud.EmpresaEmisora," _
                                        & "ISNULL(Comercializadoras.Entidad,''),Comercializadoras.Nombre,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end), (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 else 1 end) end) end) end),TarifasPeajes.TExto,TarifasAccesoCNE.TarifaXML,(case when datediff(D,FicherosXMLControlSolicitud.fechasolicitud," & Tabla & ".FechaAcepta) <= 5 then 1 else (case when datediff(D,FicherosXMLControlSolicitud.fechasolicitud," & Tabla & ".FechaAcepta) <= 15 then 2 else 3 end ) end) ", Datos.db)
                ' The count query has no parameters. It reads only Tabla and the base tables, so
                ' the date cut-off is already fixed by what Tabla contains.
                Dim dp = New SqlClient.SqlDataAdapter(cm)
                Dim TSol = New DataTable
                dp.Fill(TSol)
                ' Process classes are renamed after the fetch: A3 becomes C4, E1 becomes C6, and
                ' the merged C1/C2 class 'C' becomes C3. Callers must pass these new codes as
                ' TipoCambio.
                For Each dwTSol As DataRow In TSol.Rows
                    If dwTSol.Item("CodigoProceso").ToString = "A3" Then
                        dwTSol.Item("CodigoProceso") = "C4" 'alta
                    ElseIf dwTSol.Item("CodigoProceso").ToString = "E1" Then
                        dwTSol.Item("CodigoProceso") = "C6" 'baja
                    Else
                        dwTSol.Item("CodigoProceso") = "C3" 'Todo lo demás
                    End If
                Next
                ' The view is stored only after every step above has succeeded. A failure anywhere
                ' earlier leaves dvPendientes Nothing, so the next call builds again.
                dvPendientes = New DataView(TSol)
            End If

            Dim Filtro As String
            Dim CS As New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetallePendientesRespuesta)
            ' Bands run 1, 2, 3 in order, so entries come out in that order, and a band with no
            ' matching rows adds nothing.
            For i As Integer = 1 To 3
                Dim SS As New MensajeSolicitudesRealizadasDatosSolicitudesDetallePendientesRespuesta

                ' Rows of the band that differ only in names or tariff texts outside the filter are
                ' added up.
                Filtro = "ProvinciaSum = '" & Provincia & "' and Entidad = '" & Distribuidor & "' and EmpresaEmisora = '" & ComerEntrante & _
                "' and CodigoProceso = '" & TipoCambio & "' and TipoCliente = '" & TipoPunto & "' and TarifaXML = '" & Tarifa & "' and Retraso=" & i & ""

                dvPendientes.RowFilter = Filtro
                ' ToTable copies the rows that pass the filter. An empty copy means the band has
                ' nothing to report.
                If dvPendientes.ToTable.Rows.Count = 0 Then
                Else
                    ' The filter fixes Retraso to i, so the first row's band always equals i: 1
                    ' gives "00", 2 gives "05" and 3 gives "15".
                    If dvPendientes.ToTable.Rows(0).Item("Retraso") = 1 Then
                        SS.TipoRetraso = "00"
                    ElseIf dvPendientes.ToTable.Rows(0).Item("Retraso") = 2 Then
                        SS.TipoRetraso = "05"
                    Else
                        SS.TipoRetraso = "15"
                    End If
                    ' Compute runs on the whole table with the same filter text, so all rows of
                    ' the band are summed. For example, two rows with 3 and 4 requests give "7".
                    SS.NumSolicitudesPendientes = dvPendientes.Table.Compute("Sum(TotalSolicitudes)", Filtro).ToString
                    CS.Add(SS)
                End If
            Next
            ' When no band matches, one default entry is returned, so a successful call never
            ' yields an empty list.
            If Not CS.Any Then
                CS.Add(New MensajeSolicitudesRealizadasDatosSolicitudesDetallePendientesRespuesta)
            End If
            Return CS
        Catch ex As Exception
            ' On any error the message is shown and an empty list is returned, unlike the single
            ' default entry on success.
            MessageBox.Show(ex.Message)
            Return New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetallePendientesRespuesta)

        End Try
    End Function

    ''' <summary>
    ''' Returns the pending totals from Datos.TablaPropia for one combination of province,
    ''' distributor, incoming and outgoing retailer, change type, point type and tariff, one
    ''' per delay band that has rows.
    ''' </summary>
    Function getPendientesDirectas(ByVal Provincia As String, ByVal Distribuidor As String, ByVal CEntrada As String, ByVal CSalida As String, ByVal TipoCambio As String, ByVal TipoPunto As String, ByVal Tarifa As String) As List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetallePendientesRespuesta)
        ' lista is created before the Try so that the method returns a list on both the success
        ' and error paths.
        Dim lista As New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetallePendientesRespuesta)
        Try
            ' Invariant culture keeps this text independent of the machine's settings. The value
            ' is used in place of a null FechaAceptacion, so unaccepted rows have their delay
            ' measured up to now. For example, a request made 20 days ago with no acceptance falls
            ' in band 3.
            Dim fech As String = Now.ToString("yyyyMMdd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
            Dim cmTotales As SqlClient.SqlCommand
            ' The switches choose the rows. When both are 1, every tipo is taken. When only
            ' AltaDirecta is 1, tipo 1 is left out. Otherwise tipo 2 and 3 are left out. The three
            ' statements differ only in that condition, so any change to columns or bands must be
            ' made in all three.
            If Datos.AltaDirecta = 1 And Datos.CambiosSuministros = 1 Then
                ' Only rows with a non-zero PdteRespuesta that are unaccepted or were accepted by
                ' @FechaFin are summed. The Retraso expression is repeated in the group by and
                ' must stay identical to the one in the select list.
                cmTotales = New SqlClient.SqlCommand("Select Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa,sum(PdteRespuesta) as PdteRespuesta, " _
                                                            & "(case when datediff(D," & Datos.TablaPropia & ".fechasolicitud,isnull(" & Datos.TablaPropia & ".FechaAceptacion,'" & fech & "')) <= 5 then 1 else " _
                                                            & "(case when datediff(D," & Datos.TablaPropia & ".fechasolicitud,isnull(" & Datos.TablaPropia & ".FechaAceptacion,'" & fech & "')) <= 15 then 2 else 3 end ) end) as Retraso from " & Datos.TablaPropia _
                                                            & " where PdteRespuesta<>0 and (FechaAceptacion is null or FechaAceptacion<= @FechaFin) group by Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa, " _
                                                            & "(case when datediff(D," & Datos.TablaPropia & ".fechasolicitud,isnull(" & Datos.TablaPropia & ".FechaAceptacion,'" & fech & "')) <= 5 then 1 else " _
                                                            & "(case when datediff(D," & Datos.TablaPropia & ".fechasolicitud,isnull(" & Datos.TablaPropia & ".FechaAceptacion,'" & fech & "')) <= 15 then 2 else 3 end ) end) ",
                                                       Datos.db)
            ElseIf Datos.AltaDirecta = 1 Then
                cmTotales = New SqlClient.SqlCommand("Select Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa,sum(PdteRespuesta) as PdteRespuesta, " _
                                                            & "(case when datediff(D," & Datos.TablaPropia & ".fechasolicitud,isnull(" & Datos.TablaPropia & ".FechaAceptacion,'" & fech & "')) <= 5 then 1 else " _
                                                            & "(case when datediff(D," & Datos.TablaPropia & ".fechasolicitud,isnull(" & Datos.TablaPropia & ".FechaAceptacion,'" & fech & "')) <= 15 then 2 else 3 end ) end) as Retraso from " & Datos.TablaPropia _
                                                            & " where tipo<>1 and (PdteRespuesta<>0 and (FechaAceptacion is null or FechaAceptacion<= @FechaFin)) group by Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa, " _
                                                            & "(case when datediff(D," & Datos.TablaPropia & ".fechasolicitud,isnull(" & Datos.TablaPropia & ".FechaAceptacion,'" & fech & "')) <= 5 then 1 else " _
                                                            & "(case when datediff(D," & Datos.TablaPropia & ".fechasolicitud,isnull(" & Datos.TablaPropia & ".FechaAceptacion,'" & fech & "')) <= 15 then 2 else 3 end ) end) ",
                                                     Datos.db)
            Else
                cmTotales = New SqlClient.SqlCommand("Select Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa,sum(PdteRespuesta) as PdteRespuesta, " _
                                            & "(case when datediff(D," & Datos.TablaPropia & ".fechasolicitud,isnull(" & Datos.TablaPropia & ".FechaAceptacion,'" & fech & "')) <= 5 then 1 else " _
                                            & "(case when datediff(D," & Datos.TablaPropia & ".fechasolicitud,isnull(" & Datos.TablaPropia & ".FechaAceptacion,'" & fech & "')) <= 15 then 2 else 3 end ) end) as Retraso from " & Datos.TablaPropia _
                                            & " where tipo<>2 and tipo<>3 and (PdteRespuesta<>0 and (FechaAceptacion is null or FechaAceptacion<= @FechaFin)) group by Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa, " _
                                            & "(case when datediff(D," & Datos.TablaPropia & ".fechasolicitud,isnull(" & Datos.TablaPropia & ".FechaAceptacion,'" & fech & "')) <= 5 then 1 else " _
                                            & "(case when datediff(D," & Datos.TablaPropia & ".fechasolicitud,isnull(" & Datos.TablaPropia & ".FechaAceptacion,'" & fech & "')) <= 15 then 2 else 3 end ) end) ",
                                       Datos.db)

            End If
            ' All three statements use @FechaFin, so the parameter is added once after the choice.
            ' A Nothing date is sent as an empty string.
            cmTotales.Parameters.AddWithValue("@FechaFin", If(Datos.fechaFin, ""))
            Dim dap = New SqlClient.SqlDataAdapter(cmTotales)
            Dim Sol = New DataTable
            ' Sol holds one row per combination of the grouping columns and band, each with
            ' PdteRespuesta summed.
            dap.Fill(Sol)
            ' Rebuilt on every call, kept apart from the view getPendientes keeps in dvPendientes.
            Dim dvPendientes As New DataView(Sol)

            Dim Filtro As String

            ' Each delay band with rows gives one entry, in band order, with the band's rows added
            ' up. No match gives no entry.
            Filtro = "Provincia = '" & Provincia & "' and Distribuidor = '" & Distribuidor & "' and CEntrada = '" & CEntrada & "' and CSalida='" & CSalida & "' and TipoCambio = '" & TipoCambio & "' and TipoPunto = '" & TipoPunto & "' and Tarifa = '" & Tarifa & "' "

            ' These are the same three bands as in getPendientes, but the counts come straight
            ' from the pending figures in the filtered rows.
            For x As Integer = 1 To 3
                dvPendientes.RowFilter = Filtro & " and Retraso=" & x
                ' The count is of rows that pass the filter. A band with none adds no entry, and
                ' when no band matches the list stays empty, with no default entry.
                If dvPendientes.Count = 0 Then Continue For
                Dim SS As New MensajeSolicitudesRealizadasDatosSolicitudesDetallePendientesRespuesta
                ' TipoRetraso turns the band number x into the code placed in the response.
                SS.TipoRetraso = TipoRetraso(x)
                ' Reusing the view's RowFilter as the Compute filter keeps the sum to the rows
                ' just counted. The name columns are grouped but not filtered, so several rows can
                ' add up in one band.
                SS.NumSolicitudesPendientes = Sol.Compute("Sum(PdteRespuesta)", dvPendientes.RowFilter).ToString
                lista.Add(SS)
            Next

        Catch ex As Exception
            ' Any failure, in the query or the filter, shows the message and discards the entries
            ' built so far.
            MessageBox.Show(ex.Message)
            lista = New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetallePendientesRespuesta)

        End Try
        ' Both the success and error paths return here.
        Return lista
    End Function



#End Region


End Class

' Builds, once per form instance, a grouped count of requests for processes C1, C2, A3 and E1 that
' are still pending at the cut-off fechaFin, then answers filtered lookups against that count. On
' the first call GetPendienteActivacion writes the candidate requests into a work table named per
' company and user, prunes it with four DELETE passes, and fills in reading dates, an elapsed day
' count TM and an allowed day count DiasPlazo for each row. It saves those values back through a
' command builder. A final grouped query then counts requests by province, distributor, incoming
' retailer, process class, power band, tariff and delay band, and the result is cached in
' dvPendientesActivacion. Each call, the first included, filters that cached view once per delay
' band and turns the matches into message entries. CodigoEmpresa, CodigoUsuario, fechaFin and
' CampoProvincia must hold their values before the first call, because the build reads them only
' then.
Imports IxveVex.opennaeu
Imports IxveVex.IxveVex
Imports System.Data.SqlClient
Partial Public Class frmFormulariosOCSUM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns up to three entries, one for each delay band (Retraso 1, 2 or 3) that has rows
    ''' matching the given province, distributor entity, incoming retailer code, mapped process code
    ''' (C3, C4 or C6), client band and TarifaXML. The arguments are used only in the in-memory
    ''' filter and never in the SQL that builds the cache. When no band matches, the list holds one
    ''' default-constructed entry. On any exception the list is empty, after a message box is shown.
    ''' </summary>
    Public Function GetPendienteActivacion(ByVal Provincia As String, ByVal Distribuidor As String, ByVal ComerEntrante As String, ByVal TipoCambio As String, ByVal TipoPunto As String, ByVal Tarifa As String) As List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetallePdteActivacion)
        ' A single Try covers both the build and the filtering, so a failure in either part ends
        ' in the message box at the bottom.
        Try
            ' The build runs only while the cached view is Nothing. The first call therefore pays
            ' for every query, and later calls reuse the same grouped rows whatever their
            ' arguments, based on the fechaFin value in force at that first call.
            If dvPendientesActivacion Is Nothing Then
                ' Both codes are trimmed and appended, giving each company and user their own work
                ' table. For example, company "01" and user "7" give TmpPendActiva017.
                Dim NombreTabla As String = "TmpPendActiva" & Trim(CodigoEmpresa) & Trim(CodigoUsuario)
                ' The table name is joined into every statement as text, because SQL identifiers
                ' cannot be passed as parameters. The table is dropped first because SELECT INTO
                ' fails when its target table already exists, for instance one left by an earlier
                ' build.
                Dim cmd As New SqlCommand("Drop table " + NombreTabla + "", db)
                ' A value of 0 removes the time limit. The same command object is reused for every
                ' statement up to the final Fill, and only its CommandText changes.
                cmd.CommandTimeout = 0
                ' @Empresa and @FechaFin stay attached through each later CommandText. Statements
                ' that do not reference them, such as the DROP and the ALTERs, still send them as
                ' declared parameters.
                cmd.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                ' fechaFin is the cut-off. The seed and every pruning pass compare their dated
                ' items against it with <=.
                cmd.Parameters.AddWithValue("@FechaFin", fechaFin)
                Try
                    ' The drop fails whenever the table does not exist, as on the very first
                    ' build. The empty Catch discards that error and any other error from this
                    ' statement.
                    cmd.ExecuteNonQuery()
                Catch
                End Try
                ' Seeds the work table with one row per request key. A request qualifies when its
                ' process is C1, C2, A3 or E1. An A3 request also needs a subscriber with no
                ' suspension flag, or a request date before the suspension start or after a set
                ' suspension end. It must have a step '02' FechaAceptacion on or before @FechaFin,
                ' and that step's data key must not be in the set of step-'02' rows that carry a
                ' CodigoMotivo item. CUPS codes are matched on their first 20 characters only.
                ' GROUP BY removes the duplicates that arise when several data or history rows
                ' join to one request.
                cmd.CommandText = "Select  ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,ficherosxmlcontrolsolicitud.codigoproceso, " & _
                "ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ," & _
                "ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version] " & _
                "into " + NombreTabla + " " & _
                "from FicherosXMLControlSolicitud " & _
                "inner JOIN FicherosXMLControl as ControlA on FicherosXMLControlSolicitud.Empresa=ControlA.Empresa and FicherosXMLControlSolicitud.Codigoproceso=ControlA.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=ControlA.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(ControlA.CodigoCups,20) " & _
                "and FicherosXMLControlSolicitud.[version]=ControlA.[Version] " & _
                "left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado " & _
                "left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso " & _
                "left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] " & _
                "inner join FicherosXMLDatos as DatosA on ControlA.empresa=DatosA.empresa and ControlA.codigoproceso=DatosA.codigoproceso and ControlA.codigopaso=DatosA.codigopaso and ControlA.codigosolicitud=DatosA.codigosolicitud and ControlA.secuenciasolicitud=DatosA.secuenciasolicitud and left(ControlA.codigocups,20)=left(DatosA.codigocups,20) and ControlA.FechaSolicitud=DatosA.FechaSolicitud and ControlA.Version=DatosA.Version  " & _
                "where FicherosXMLControlSolicitud.empresa=@Empresa and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) " & _
                "and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro))) " & _
                "and ControlA.CodigoPaso='02' and convert(datetime,SUBSTRING(DatosA.valor,9,2) + '/' + SUBSTRING(DatosA.valor,6,2) + '/' + left(DatosA.valor,4)) <=  @FechaFin and DatosA.Descripcion='FechaAceptacion' and convert(nvarchar(10),DatosA.EmpresaEmisora) + '-' + convert(nvarchar(10),DatosA.EmpresaDestino) + '-' + DatosA.CodigoProceso + '-' + DatosA.CodigoPaso + '-' + Datosa.CodigoSolicitud + '-' + DatosA.SecuenciaSolicitud + '-' + DatosA.CodigoCups + '-' + convert(nvarchar(10),DatosA.FechaSolicitud,103) + '-' + DatosA.Version not in " & _
                "(Select convert(nvarchar(10),DatosM.EmpresaEmisora) + '-' + convert(nvarchar(10),DatosM.EmpresaDestino) + '-' + DatosM.CodigoProceso + '-' + DatosM.CodigoPaso + '-' + DatosM.CodigoSolicitud + '-' + DatosM.SecuenciaSolicitud + '-' + DatosM.CodigoCups + '-' + convert(nvarchar(10),DatosM.FechaSolicitud,103) + '-' + DatosM.Version from " & _
                "FicherosXMLControlSolicitud " & _
                "inner JOIN FicherosXMLControl as ControlM on FicherosXMLControlSolicitud.Empresa=ControlM.Empresa and FicherosXMLControlSolicitud.Codigoproceso=ControlM.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=ControlM.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(ControlM.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=ControlM.[Version] " & _
                "inner join FicherosXMLDatos as DatosM on ControlM.empresa=DatosM.empresa and ControlM.codigoproceso=DatosM.codigoproceso and ControlM.codigopaso=DatosM.codigopaso and ControlM.codigosolicitud=DatosM.codigosolicitud and ControlM.secuenciasolicitud=DatosM.secuenciasolicitud and left(ControlM.codigocups,20)=left(DatosM.codigocups,20) and ControlM.FechaSolicitud=DatosM.FechaSolicitud and ControlM.Version=DatosM.Version  " & _
                "where FicherosXMLControlSolicitud.empresa=@Empresa and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) " & _
                "and ControlM.CodigoPaso='02' and DatosM.Descripcion='CodigoMotivo') " & _
                "group by  ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,ficherosxmlcontrolsolicitud.codigoproceso, " & _
                "ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ," & _
                "ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version] "
                ' The dated value is read as year from characters 1–4, month from 6–7 and day from
                ' 9–10, rebuilt as day/month/year text, and converted under the session's date
                ' settings before it is compared with @FechaFin. The next three passes use the
                ' same conversion.
                cmd.ExecuteNonQuery()
                ' Besides keeping keys unique, the primary key lets the SqlCommandBuilder below
                ' generate the UPDATE used by da.Update, because the builder needs a key to locate
                ' each row it writes.
                cmd.CommandText = "ALTER TABLE " + NombreTabla + " ADD CONSTRAINT " & _
               "PK_" + NombreTabla + " PRIMARY KEY CLUSTERED (Empresa, empresaemisora, empresadestino, codigoproceso, codigopaso, codigosolicitud,secuenciasolicitud, codigocups, fechasolicitud, [version])"
                ' The key holds every grouped column, FechaSolicitud and Version included, so
                ' each kept request is unique.
                cmd.ExecuteNonQuery()
                ' First pruning pass. It removes requests that have a step '05', or for C2 a step
                ' '07', whose Fecha or FechaActivacion is on or before @FechaFin. The left joins
                ' to subscribers, provinces, distributors, retailers and tariffs add no condition.
                ' When several joined rows match, the same work row is still deleted only once.
                ' The A3 suspension test is repeated so that the same requests are in scope as in
                ' the seed.
                cmd.CommandText = "Delete from " + NombreTabla + " " & _
                "from " + NombreTabla + " inner join FicherosXMLControlSolicitud on " + NombreTabla + ".empresa=FicherosXMLControlSolicitud.empresa and " + NombreTabla + ".empresaemisora=ficherosxmlcontrolsolicitud.EmpresaEmisora and " + NombreTabla + ".empresadestino=ficherosxmlcontrolsolicitud.empresadestino and " + NombreTabla + ".codigoproceso=ficherosxmlcontrolsolicitud.codigoproceso and " + NombreTabla + ".codigopaso=ficherosxmlcontrolsolicitud.codigoPaso and " & _
                "" + NombreTabla + ".codigosolicitud=ficherosxmlcontrolsolicitud.codigosolicitud and " + NombreTabla + ".secuenciasolicitud=ficherosxmlcontrolsolicitud.secuenciasolicitud and " + NombreTabla + ".codigocups=ficherosxmlcontrolsolicitud.codigocups and " + NombreTabla + ".fechasolicitud=ficherosxmlcontrolsolicitud.fechasolicitud and " & _
                "" + NombreTabla + ".version=ficherosxmlcontrolsolicitud.[version] " & _
                "left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado " & _
                "left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso " & _
                "left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] " & _
                "left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo " & _
                " inner JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] inner join FicherosXMLDatos on FicherosXMLDatos.empresa=FicherosXMLControl.empresa and FicherosXMLDatos.codigoproceso=FicherosXMLControl.codigoproceso and FicherosXMLDatos.codigopaso=ficherosxmlcontrol.codigopaso and FicherosXMLDatos.codigosolicitud=FicherosXMLControl.codigosolicitud and FicherosXMLDatos.secuenciasolicitud=ficherosxmlcontrol.secuenciasolicitud and left(FicherosXMLDatos.codigocups,20)=left(FicherosXMLControl.codigocups,20) and FicherosXMLDatos.FechaSolicitud=FicherosXMLControl.FechaSolicitud and FicherosXMLDatos.Version=FicherosXMLControl.Version  " & _
                "left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo " & _
                "left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo " & _
                "left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo " & _
                "where FicherosXMLControlSolicitud.empresa=@Empresa and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) " & _
                "and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro))) " & _
                "and (FicherosXMLControl.CodigoPaso='05' or (FicherosXMLControl.codigoproceso='C2' and FicherosXMLControl.CodigoPaso='07')) and convert(datetime,substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4)) <= @FechaFin and (FicherosXMLDatos.Descripcion='Fecha' or FicherosXMLDatos.Descripcion='FechaActivacion') "

                ' Each statement runs as its own batch. A failure here or later ends the build and
                ' goes to the outer Catch, which leaves the cache Nothing, so the next call starts
                ' over from the drop.
                cmd.ExecuteNonQuery()
                ' Second pruning pass. It removes requests that have a step '04' for A3 or for any
                ' process starting with C, or a step '10' for C1 or C2, when the Fecha or
                ' FechaRechazo of that step is on or before @FechaFin. Here the join from the work
                ' table to the request table leaves out CodigoPaso, so any request row with the
                ' same key fields links to the work row.
                cmd.CommandText = "Delete from " + NombreTabla + " " & _
                "from " + NombreTabla + " inner join FicherosXMLControlSolicitud on " + NombreTabla + ".empresa=FicherosXMLControlSolicitud.empresa and " + NombreTabla + ".empresaemisora=ficherosxmlcontrolsolicitud.EmpresaEmisora and " + NombreTabla + ".empresadestino=ficherosxmlcontrolsolicitud.empresadestino and " + NombreTabla + ".codigoproceso=ficherosxmlcontrolsolicitud.codigoproceso and " & _
                "" + NombreTabla + ".codigosolicitud=ficherosxmlcontrolsolicitud.codigosolicitud and " + NombreTabla + ".secuenciasolicitud=ficherosxmlcontrolsolicitud.secuenciasolicitud and " + NombreTabla + ".codigocups=ficherosxmlcontrolsolicitud.codigocups and " + NombreTabla + ".fechasolicitud=ficherosxmlcontrolsolicitud.fechasolicitud and " & _
                "" + NombreTabla + ".version=ficherosxmlcontrolsolicitud.[version] " & _
                "left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado " & _
                "left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso " & _
                "left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] " & _
                "left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo " & _
                " inner JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] inner join FicherosXMLDatos on FicherosXMLDatos.empresa=FicherosXMLControl.empresa and FicherosXMLDatos.codigoproceso=FicherosXMLControl.codigoproceso and FicherosXMLDatos.codigopaso=ficherosxmlcontrol.codigopaso and FicherosXMLDatos.codigosolicitud=FicherosXMLControl.codigosolicitud and FicherosXMLDatos.secuenciasolicitud=ficherosxmlcontrol.secuenciasolicitud and left(FicherosXMLDatos.codigocups,20)=left(FicherosXMLControl.codigocups,20) and FicherosXMLDatos.FechaSolicitud=FicherosXMLControl.FechaSolicitud and FicherosXMLDatos.Version=FicherosXMLControl.Version  " & _
                "left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo " & _
                "left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo " & _
                "left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo " & _
                "where FicherosXMLControlSolicitud.empresa=@Empresa and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) " & _
                "and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro))) " & _
                "and ( (FicherosXMLControl.CodigoProceso='A3' and FicherosXMLControl.CodigoPaso='04') or (left(FicherosXMLControl.CodigoProceso,1)='C' and FicherosXMLControl.CodigoPaso='04') or (FicherosXMLControl.CodigoProceso='C1' and FicherosXMLControl.CodigoPaso='10') or (FicherosXMLControl.CodigoProceso='C2' and FicherosXMLControl.CodigoPaso='10')) and " & _
                "convert(datetime,substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4)) <= @FechaFin and (FicherosXMLDatos.Descripcion='Fecha' or FicherosXMLDatos.Descripcion='FechaRechazo' ) "

                ' After this pass, requests with a dated step '04' or '10' in range are gone,
                ' whatever their step '02' data said.
                cmd.ExecuteNonQuery()
                ' Third pruning pass. It removes A3 requests at step '06' and C1 or C2 requests at
                ' step '08' whose FechaSolicitud data item is on or before @FechaFin. This pass
                ' tests the step on FicherosXMLControlSolicitud rather than on FicherosXMLControl,
                ' so the step must belong to one of the request rows joined to the work row.
                cmd.CommandText = "Delete from " + NombreTabla + " " & _
                "from " + NombreTabla + " inner join FicherosXMLControlSolicitud on " + NombreTabla + ".empresa=FicherosXMLControlSolicitud.empresa and " + NombreTabla + ".empresaemisora=ficherosxmlcontrolsolicitud.EmpresaEmisora and " + NombreTabla + ".empresadestino=ficherosxmlcontrolsolicitud.empresadestino and " + NombreTabla + ".codigoproceso=ficherosxmlcontrolsolicitud.codigoproceso and " & _
                "" + NombreTabla + ".codigosolicitud=ficherosxmlcontrolsolicitud.codigosolicitud and " + NombreTabla + ".secuenciasolicitud=ficherosxmlcontrolsolicitud.secuenciasolicitud and " + NombreTabla + ".codigocups=ficherosxmlcontrolsolicitud.codigocups and " + NombreTabla + ".fechasolicitud=ficherosxmlcontrolsolicitud.fechasolicitud and " & _
                "" + NombreTabla + ".version=ficherosxmlcontrolsolicitud.[version] " & _
                "left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado " & _
                "left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso " & _
                "left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] " & _
                "left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo " & _
                " inner JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] inner join FicherosXMLDatos on FicherosXMLDatos.empresa=FicherosXMLControl.empresa and FicherosXMLDatos.codigoproceso=FicherosXMLControl.codigoproceso and FicherosXMLDatos.codigopaso=ficherosxmlcontrol.codigopaso and FicherosXMLDatos.codigosolicitud=FicherosXMLControl.codigosolicitud and FicherosXMLDatos.secuenciasolicitud=ficherosxmlcontrol.secuenciasolicitud and left(FicherosXMLDatos.codigocups,20)=left(FicherosXMLControl.codigocups,20) and FicherosXMLDatos.FechaSolicitud=FicherosXMLControl.FechaSolicitud and FicherosXMLDatos.Version=FicherosXMLControl.Version  " & _
                "left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo " & _
                "left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo " & _
                "left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo " & _
                "where FicherosXMLControlSolicitud.empresa=@Empresa and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) " & _
                "and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro))) " & _
                "and ( (FicherosXMLControlSolicitud.CodigoProceso='A3' and FicherosXMLControlSolicitud.CodigoPaso='06') or (FicherosXMLControlSolicitud.CodigoProceso='C1' and FicherosXMLControlSolicitud.CodigoPaso='08') or (FicherosXMLControlSolicitud.CodigoProceso='C2' and FicherosXMLControlSolicitud.CodigoPaso='08') " & _
                ") and convert(datetime,substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4)) <= @FechaFin and (FicherosXMLDatos.Descripcion='FechaSolicitud' ) "

                cmd.ExecuteNonQuery()

                ' Fourth pruning pass. It removes requests that have a step '02', an A3 step '07',
                ' or a C1 or C2 step '09' or '11' with a Fecha or FechaRechazo on or before
                ' @FechaFin; a C step '09' may also use its FechaAceptacion. The removal happens
                ' only when that data row's step key is also in the subquery set of such steps
                ' that have a CodigoMotivo item or are a C step '09'. A step '02' row therefore
                ' counts here only when it has a CodigoMotivo.
                cmd.CommandText = "Delete from " + NombreTabla + " " & _
                "from " + NombreTabla + " inner join FicherosXMLControlSolicitud on " + NombreTabla + ".empresa=FicherosXMLControlSolicitud.empresa and " + NombreTabla + ".empresaemisora=ficherosxmlcontrolsolicitud.EmpresaEmisora and " + NombreTabla + ".empresadestino=ficherosxmlcontrolsolicitud.empresadestino and " + NombreTabla + ".codigoproceso=ficherosxmlcontrolsolicitud.codigoproceso and " & _
                "" + NombreTabla + ".codigosolicitud=ficherosxmlcontrolsolicitud.codigosolicitud and " + NombreTabla + ".secuenciasolicitud=ficherosxmlcontrolsolicitud.secuenciasolicitud and " + NombreTabla + ".codigocups=ficherosxmlcontrolsolicitud.codigocups and " + NombreTabla + ".fechasolicitud=ficherosxmlcontrolsolicitud.fechasolicitud and " & _
                "" + NombreTabla + ".version=ficherosxmlcontrolsolicitud.[version] " & _
                "left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado " & _
                "left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso " & _
                "left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] " & _
                "left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo " & _
                " inner JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] inner join FicherosXMLDatos on FicherosXMLDatos.empresa=FicherosXMLControl.empresa and FicherosXMLDatos.codigoproceso=FicherosXMLControl.codigoproceso and FicherosXMLDatos.codigopaso=ficherosxmlcontrol.codigopaso and FicherosXMLDatos.codigosolicitud=FicherosXMLControl.codigosolicitud and FicherosXMLDatos.secuenciasolicitud=ficherosxmlcontrol.secuenciasolicitud and left(FicherosXMLDatos.codigocups,20)=left(FicherosXMLControl.codigocups,20) and FicherosXMLDatos.FechaSolicitud=FicherosXMLControl.FechaSolicitud and FicherosXMLDatos.Version=FicherosXMLControl.Version  " & _
                "left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo " & _
                "left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo " & _
                "left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo " & _
                "where FicherosXMLControlSolicitud.empresa=@Empresa and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) " & _
                "and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro))) " & _
                "and ((FicherosXMLControl.CodigoProceso='A3' and FicherosXMLControl.CodigoPaso='07') or (ficherosxmlcontrol.codigopaso='02') or (FicherosXMLControl.CodigoProceso='C1' and FicherosXMLControl.CodigoPaso='09') or (FicherosXMLControl.CodigoProceso='C2' and FicherosXMLControl.CodigoPaso='09') or (FicherosXMLControl.CodigoProceso='C1' and FicherosXMLControl.CodigoPaso='11') or (FicherosXMLControl.CodigoProceso='C2' and FicherosXMLControl.CodigoPaso='11')) and convert(datetime,substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4)) <= @FechaFin and (FicherosXMLDatos.Descripcion='Fecha'  or FicherosXMLDatos.Descripcion='FechaRechazo' or (ficherosxmldatos.descripcion='FechaAceptacion' and left(ficherosxmldatos.codigoproceso,1)='C' and ficherosxmldatos.codigopaso='09')) and convert(nvarchar(10),FicherosXMLDatos.EmpresaEmisora) + '-' + convert(nvarchar(10),FicherosXMLDatos.EmpresaDestino) + '-' + FicherosXMLDatos.CodigoProceso + '-' + FicherosXMLDatos.CodigoPaso + '-' + FicherosXMLDatos.CodigoSolicitud + '-' + FicherosXMLDatos.SecuenciaSolicitud + '-' + FicherosXMLDatos.CodigoCups + '-' + convert(nvarchar(10),FicherosXMLDatos.FechaSolicitud,103) + '-' + FicherosXMLDatos.Version in " & _
                "(Select convert(nvarchar(10),DatosM.EmpresaEmisora) + '-' + convert(nvarchar(10),DatosM.EmpresaDestino) + '-' + DatosM.CodigoProceso + '-' + DatosM.CodigoPaso + '-' + DatosM.CodigoSolicitud + '-' + DatosM.SecuenciaSolicitud + '-' + DatosM.CodigoCups + '-' + convert(nvarchar(10),DatosM.FechaSolicitud,103) + '-' + DatosM.Version from " & _
                "FicherosXMLControlSolicitud " & _
                "inner JOIN FicherosXMLControl as ControlM on FicherosXMLControlSolicitud.Empresa=ControlM.Empresa and FicherosXMLControlSolicitud.Codigoproceso=ControlM.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=ControlM.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(ControlM.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=ControlM.[Version] " & _
                "inner join FicherosXMLDatos as DatosM on ControlM.empresa=DatosM.empresa and ControlM.codigoproceso=DatosM.codigoproceso and ControlM.codigopaso=DatosM.codigopaso and ControlM.codigosolicitud=DatosM.codigosolicitud and ControlM.secuenciasolicitud=DatosM.secuenciasolicitud and left(ControlM.codigocups,20)=left(DatosM.codigocups,20) and ControlM.FechaSolicitud=DatosM.FechaSolicitud and ControlM.Version=DatosM.Version  " & _
                "where FicherosXMLControlSolicitud.empresa=@Empresa and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) " & _
                "and ((ControlM.CodigoProceso='A3' and ControlM.CodigoPaso='07') or (ControlM.codigopaso='02') or (ControlM.CodigoProceso='C1' and ControlM.CodigoPaso='09') or (ControlM.CodigoProceso='C2' and ControlM.CodigoPaso='09') or (ControlM.CodigoProceso='C1' and ControlM.CodigoPaso='11') or (ControlM.CodigoProceso='C2' and ControlM.CodigoPaso='11'))  and (DatosM.Descripcion='CodigoMotivo' or (left(datosm.codigoproceso,1)='C' and datosm.codigopaso='09')) " & _
                ")"
                ' Every row left in the work table is a request that none of the four passes
                ' matched at this cut-off.
                cmd.ExecuteNonQuery()

                ' The four added columns start out null. The two UPDATEs below give every row TM 0
                ' and DiasPlazo 15 before any row-specific value is set, and rows the loop leaves
                ' alone carry these defaults into the grouped query.
                cmd.CommandText = "Alter table " + NombreTabla + " add FechaAceptacion datetime"
                cmd.ExecuteNonQuery()
                ' FechaLectura is filled only from step-'02' reading items. Whether it is null
                ' later decides whether subscriber power sets DiasPlazo.
                cmd.CommandText = "Alter table " + NombreTabla + " add FechaLectura datetime"
                cmd.ExecuteNonQuery()
                ' TM holds a day count from the request date to either the step-'05' Fecha or the
                ' cut-off. The grouped query sums it and compares it with DiasPlazo.
                cmd.CommandText = "Alter table " + NombreTabla + " add TM float"
                cmd.ExecuteNonQuery()
                ' DiasPlazo holds the allowed day count. The grouped query subtracts TM from it to
                ' choose the delay band.
                cmd.CommandText = "Alter table " + NombreTabla + " add DiasPlazo int"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "update " + NombreTabla + " set TM=0"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "update " + NombreTabla + " set DiasPlazo=15"
                cmd.ExecuteNonQuery()

                ' Reloads the pruned table together with its new columns. The adapter keeps cmd,
                ' still carrying @Empresa and @FechaFin, as its select command. The command
                ' builder derives its UPDATE from that select and the primary key.
                cmd.CommandText = "Select * from " + NombreTabla + ""
                Dim da As New SqlDataAdapter(cmd)
                Dim objCommandBuilder As New SqlCommandBuilder(da)
                Dim dtSolicitudes As New DataTable
                ' With no rows left, the loop does nothing and the grouped query returns nothing,
                ' so every band is skipped and one default entry is returned.
                da.Fill(dtSolicitudes)
                ' Each request is enriched in memory, and changes reach the work table only when
                ' da.Update runs. Each of those calls sends every modified row in dtSolicitudes,
                ' not just the current one.
                For Each rSolicitudes As DataRow In dtSolicitudes.Rows
                    ' cambiotd becomes True only when the first indicator value read is S or L. It
                    ' selects the power-based DiasPlazo further down.
                    Dim cambiotd As Boolean = False
                    ' Reads the IndActivacionLectura or IndActivacion item for this exact request
                    ' key. The query has no ORDER BY, and only its first returned row is used.
                    Dim cmdDatos As New SqlCommand("Select Valor from FicherosXMLDatosSolicitud where empresa=@Empresa and EmpresaEmisora=@EmpresaEmisora and EmpresaDestino=@EmpresaDestino and Codigoproceso=@CodigoProceso and CodigoPaso=@CodigoPaso and CodigoSolicitud=@CodigoSolicitud and SecuenciaSolicitud=@SecuenciaSolicitud and codigocups=@CodigoCups and FechaSolicitud=@FechaSolicitud and version=@Version and (Descripcion='IndActivacionLectura' or Descripcion='IndActivacion') ", db)
                    cmdDatos.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                    ' Every key column comes from the work row, so the lookup matches the full
                    ' key, including sequence, request date and version.
                    cmdDatos.Parameters.AddWithValue("@EmpresaEmisora", rSolicitudes.Item("EmpresaEmisora"))
                    cmdDatos.Parameters.AddWithValue("@EmpresaDestino", rSolicitudes.Item("EmpresaDestino"))
                    cmdDatos.Parameters.AddWithValue("@CodigoProceso", rSolicitudes.Item("CodigoProceso"))
                    cmdDatos.Parameters.AddWithValue("@CodigoPaso", rSolicitudes.Item("CodigoPaso"))
                    cmdDatos.Parameters.AddWithValue("@CodigoSolicitud", rSolicitudes.Item("CodigoSolicitud"))
                    cmdDatos.Parameters.AddWithValue("@SecuenciaSolicitud", rSolicitudes.Item("SecuenciaSolicitud"))
                    cmdDatos.Parameters.AddWithValue("@CodigoCups", rSolicitudes.Item("CodigoCUPS"))
                    ' The request date is sent as dd/MM/yyyy text, which the server converts back
                    ' to a date for the equality test. The other key lookups below send it the
                    ' same way.
                    cmdDatos.Parameters.AddWithValue("@FechaSolicitud", Format(CDate(rSolicitudes.Item("FechaSolicitud")), "dd/MM/yyyy"))
                    cmdDatos.Parameters.AddWithValue("@Version", rSolicitudes.Item("Version"))
                    Dim daDatos As New SqlDataAdapter(cmdDatos)
                    Dim dtIndLectura As New DataTable
                    daDatos.Fill(dtIndLectura)
                    If dtIndLectura.Rows.Count <> 0 Then
                        If Not IsDBNull(dtIndLectura.Rows(0).Item("Valor")) Then
                            ' Any other value, including empty text, leaves cambiotd False.
                            If dtIndLectura.Rows(0).Item("Valor") = "S" Or dtIndLectura.Rows(0).Item("Valor") = "L" Then
                                cambiotd = True
                            End If
                        End If
                    End If
                    ' Loads every step row of the request, matched on process, request code, the
                    ' first 20 CUPS characters and version, but not on issuer, sequence or date.
                    ' The rows are ordered by date and then by step, so the last row is the latest
                    ' step. Subscriber name and address columns come along with
                    ' FicherosXMLControl.*, but only the step, key and date columns are read here.
                    cmdDatos = New SqlCommand("Select Abonados.CodAbonado, Abonados.NombreAbonado, isnull(DOMICILIOS.nombreCalle,'') + '  ' + (case convert(nvarchar(10),isnull(ABONADOS.NumDomicilio,'')) when 0 then '' else convert(nvarchar(10),isnull(ABONADOS.NumDomicilio,'')) End) + ' ' +  isnull(ABONADOS.extnumerodomici1,'') + ' ' +  isnull(ABONADOS.AmpExtension1,'') as Domicilio, FicherosXMLControl.* from (FicherosXMLControl left join Abonados on FicherosXMLControl.empresa=Abonados.empresa and FicherosXMLControl.CodigoCliente=Abonados.Codabonado) left join Domicilios on Abonados.empresa=Domicilios.empresa and Abonados.Ciudad=Domicilios.ciudad and Abonados.Domicilio=Domicilios.Codigo where FicherosXMLControl.empresa=@Empresa and Codigoproceso=@CodigoProceso and CodigoSolicitud=@CodigoSolicitud and left(codigocups,20)=@Cups20 and version=@Version order by fechasolicitud,CodigoPaso ", db)
                    cmdDatos.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                    cmdDatos.Parameters.AddWithValue("@CodigoProceso", rSolicitudes.Item("CodigoProceso"))
                    cmdDatos.Parameters.AddWithValue("@CodigoSolicitud", rSolicitudes.Item("CodigoSolicitud"))
                    ' Substring(0, 20) throws when a stored CUPS is shorter than 20 characters.
                    ' That exception ends the build through the outer Catch.
                    cmdDatos.Parameters.AddWithValue("@Cups20", rSolicitudes.Item("CodigoCUPS").ToString.Substring(0, 20))
                    cmdDatos.Parameters.AddWithValue("@Version", rSolicitudes.Item("Version"))
                    daDatos = New SqlDataAdapter(cmdDatos)
                    Dim dtPasos As New DataTable
                    daDatos.Fill(dtPasos)
                    ' A request with no step rows keeps TM 0 and DiasPlazo 15, which puts it in
                    ' Retraso band 1, since 15 − 0 > 0.
                    If dtPasos.Rows.Count <> 0 Then
                        ' Dates are taken only from the first step-'02' row in date-then-step
                        ' order. Any later step-'02' rows are ignored.
                        Dim drPasos() As DataRow = dtPasos.Select("CodigoPaso='02'")
                        If drPasos.Length <> 0 Then
                            Dim cmdFechaSolicitud As SqlCommand
                            ' A return value of 0 from NuevosFormatosXML() selects the query
                            ' without FechaUltimaLecturaFirme. Any other value adds that item to
                            ' the readings searched.
                            If NuevosFormatosXML() = 0 Then
                                cmdFechaSolicitud = New SqlCommand("Select Descripcion,valor from FicherosXMLDatos where empresa=@Empresa and EmpresaEmisora=@EmpresaEmisora and EmpresaDestino=@EmpresaDestino and Codigoproceso=@CodigoProceso and CodigoPaso=@CodigoPaso and CodigoSolicitud=@CodigoSolicitud and SecuenciaSolicitud=@SecuenciaSolicitud and codigocups=@CodigoCups and FechaSolicitud=@FechaSolicitud and version=@Version and (Descripcion='FechaAceptacion' or Descripcion='FechaUltimaLectura') ORDER BY DESCRIPCION", db)
                            Else
                                cmdFechaSolicitud = New SqlCommand("Select Descripcion,valor from FicherosXMLDatos where empresa=@Empresa and EmpresaEmisora=@EmpresaEmisora and EmpresaDestino=@EmpresaDestino and Codigoproceso=@CodigoProceso and CodigoPaso=@CodigoPaso and CodigoSolicitud=@CodigoSolicitud and SecuenciaSolicitud=@SecuenciaSolicitud and codigocups=@CodigoCups and FechaSolicitud=@FechaSolicitud and version=@Version and (Descripcion='FechaAceptacion' or Descripcion='FechaUltimaLecturaFirme' or Descripcion='FechaUltimaLectura') ORDER BY DESCRIPCION", db)
                            End If
                            ' The key values come from the step-'02' row itself rather than the
                            ' work row, because that row's sequence and date identify the
                            ' step-'02' data.
                            cmdFechaSolicitud.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                            cmdFechaSolicitud.Parameters.AddWithValue("@EmpresaEmisora", drPasos(0).Item("EmpresaEmisora"))
                            cmdFechaSolicitud.Parameters.AddWithValue("@EmpresaDestino", drPasos(0).Item("EmpresaDestino"))
                            cmdFechaSolicitud.Parameters.AddWithValue("@CodigoProceso", drPasos(0).Item("CodigoProceso"))
                            cmdFechaSolicitud.Parameters.AddWithValue("@CodigoPaso", drPasos(0).Item("CodigoPaso"))
                            cmdFechaSolicitud.Parameters.AddWithValue("@CodigoSolicitud", drPasos(0).Item("CodigoSolicitud"))
                            cmdFechaSolicitud.Parameters.AddWithValue("@SecuenciaSolicitud", drPasos(0).Item("SecuenciaSolicitud"))
                            cmdFechaSolicitud.Parameters.AddWithValue("@CodigoCups", drPasos(0).Item("CodigoCUPS"))
                            cmdFechaSolicitud.Parameters.AddWithValue("@FechaSolicitud", Format(CDate(drPasos(0).Item("FechaSolicitud")), "dd/MM/yyyy"))
                            cmdFechaSolicitud.Parameters.AddWithValue("@Version", drPasos(0).Item("Version"))
                            Dim da2 As New SqlDataAdapter(cmdFechaSolicitud)
                            Dim dtfechasolicitud As New DataTable
                            da2.Fill(dtfechasolicitud)
                            ' Rows arrive sorted by Descripcion, and FechaUltimaLecturaFirme sorts
                            ' after FechaUltimaLectura. When both are present, the Firme value is
                            ' written last and wins. If it falls outside the accepted years, the
                            ' earlier plain reading is kept.
                            For Each rfechasolicitud As DataRow In dtfechasolicitud.Rows
                                If Not IsDBNull(rfechasolicitud("Valor")) Then
                                    If IsDate(rfechasolicitud("Valor")) Then
                                        ' IsDate guards the CDate calls in the year checks. Values
                                        ' that do not read as dates are skipped, so FechaLectura
                                        ' and FechaAceptacion stay null unless a valid value is
                                        ' found.
                                        If rfechasolicitud("Descripcion") = "FechaUltimaLectura" Or rfechasolicitud("Descripcion") = "FechaUltimaLecturaFirme" Then
                                            Dim FechaLecturaPrevia As Object = rSolicitudes("FechaLectura")
                                            rSolicitudes("FechaLectura") = rfechasolicitud("Valor")
                                            ' A year outside 1900–3000 restores the earlier value,
                                            ' null when there was none, so the FechaLectura checks
                                            ' below treat the reading as missing.
                                            If Year(CDate(rSolicitudes("FechaLectura"))) < 1900 Or Year(CDate(rSolicitudes("FechaLectura"))) > 3000 Then
                                                rSolicitudes("FechaLectura") = FechaLecturaPrevia
                                            End If
                                        Else
                                            ' The only other Descripcion the query returns is
                                            ' FechaAceptacion. A year outside 1900–3000 sets it
                                            ' back to null.
                                            rSolicitudes("FechaAceptacion") = rfechasolicitud("Valor")
                                            If Year(CDate(rSolicitudes("FechaAceptacion"))) < 1900 Or Year(CDate(rSolicitudes("FechaAceptacion"))) > 3000 Then
                                                rSolicitudes("FechaAceptacion") = DBNull.Value
                                            End If
                                        End If

                                    End If
                                End If
                            Next
                        End If
                        ' Looks at the latest step row. The first pass deleted requests whose step
                        ' '05' was dated on or before the cut-off, so any step '05' reaching this
                        ' branch was not dated in range by those items.
                        If dtPasos.Rows.Item(dtPasos.Rows.Count - 1).Item("CodigoPaso") = "05" Then
                            ' Reads the Fecha item of that last step. TM is then measured from the
                            ' request date to it.
                            Dim cmdFechaSolicitud As New SqlCommand("Select valor from FicherosXMLDatos where empresa=@Empresa and EmpresaEmisora=@EmpresaEmisora and EmpresaDestino=@EmpresaDestino and Codigoproceso=@CodigoProceso and CodigoPaso=@CodigoPaso and CodigoSolicitud=@CodigoSolicitud and SecuenciaSolicitud=@SecuenciaSolicitud and codigocups=@CodigoCups and FechaSolicitud=@FechaSolicitud and version=@Version and (Descripcion='Fecha') ORDER BY DESCRIPCION", db)
                            cmdFechaSolicitud.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                            ' Key values come from the last step row, whose sequence and date
                            ' identify that step's data.
                            cmdFechaSolicitud.Parameters.AddWithValue("@EmpresaEmisora", dtPasos.Rows.Item(dtPasos.Rows.Count - 1).Item("EmpresaEmisora"))
                            cmdFechaSolicitud.Parameters.AddWithValue("@EmpresaDestino", dtPasos.Rows.Item(dtPasos.Rows.Count - 1).Item("EmpresaDestino"))
                            cmdFechaSolicitud.Parameters.AddWithValue("@CodigoProceso", dtPasos.Rows.Item(dtPasos.Rows.Count - 1).Item("CodigoProceso"))
                            cmdFechaSolicitud.Parameters.AddWithValue("@CodigoPaso", dtPasos.Rows.Item(dtPasos.Rows.Count - 1).Item("CodigoPaso"))
                            cmdFechaSolicitud.Parameters.AddWithValue("@CodigoSolicitud", dtPasos.Rows.Item(dtPasos.Rows.Count - 1).Item("CodigoSolicitud"))
                            cmdFechaSolicitud.Parameters.AddWithValue("@SecuenciaSolicitud", dtPasos.Rows.Item(dtPasos.Rows.Count - 1).Item("SecuenciaSolicitud"))
                            cmdFechaSolicitud.Parameters.AddWithValue("@CodigoCups", dtPasos.Rows.Item(dtPasos.Rows.Count - 1).Item("CodigoCUPS"))
                            cmdFechaSolicitud.Parameters.AddWithValue("@FechaSolicitud", Format(CDate(dtPasos.Rows.Item(dtPasos.Rows.Count - 1).Item("FechaSolicitud")), "dd/MM/yyyy"))
                            cmdFechaSolicitud.Parameters.AddWithValue("@Version", dtPasos.Rows.Item(dtPasos.Rows.Count - 1).Item("Version"))
                            Dim da2 As New SqlDataAdapter(cmdFechaSolicitud)
                            Dim dtfechasolicitud As New DataTable
                            da2.Fill(dtfechasolicitud)
                            ' When there is no Fecha row, or its value is null or not a date, TM
                            ' and DiasPlazo keep their defaults and the da.Update here is skipped.
                            ' Edits already made to this row are then sent by a later row's
                            ' update, if one runs.
                            If dtfechasolicitud.Rows.Count <> 0 Then
                                If Not IsDBNull(dtfechasolicitud.Rows(0).Item("Valor")) Then
                                    If IsDate(dtfechasolicitud.Rows(0).Item("Valor")) Then
                                        ' When cambiotd is set and a reading date exists,
                                        ' DiasPlazo comes from subscriber power as 62 or 31.
                                        ' Otherwise it is 15. TM is an absolute day count in every
                                        ' branch; for example, a request date ten days before
                                        ' Fecha gives TM 10.
                                        If cambiotd Then
                                            If Not IsDBNull(rSolicitudes.Item("FechaLectura")) Then
                                                ' Finds the subscriber's power through the work row
                                                ' and its request row. isnull turns a missing
                                                ' subscriber or missing power into 0, which selects
                                                ' 62 days. Only the first returned row is read.
                                                Dim cmdPotencia As New SqlCommand("Select Abonados.codabonado,isnull(Abonados.pckw_ab,0) as Potencia  from " + NombreTabla + " inner join FicherosXMLControlSolicitud on " + NombreTabla + ".empresa=FicherosXMLControlSolicitud.empresa and " + NombreTabla + ".Empresaemisora=FicherosXMLControlSolicitud.empresaemisora and " + NombreTabla + ".empresadestino=FicherosXMLControlSolicitud.empresadestino and " + NombreTabla + ".codigoproceso=FicherosXMLControlSolicitud.codigoproceso and " + NombreTabla + ".codigopaso=FicherosXMLControlSolicitud.codigopaso and " _
                                                & "" + NombreTabla + ".codigosolicitud=FicherosXMLControlSolicitud.codigosolicitud and " + NombreTabla + ".secuenciasolicitud=FicherosXMLControlSolicitud.secuenciasolicitud and " + NombreTabla + ".codigocups=FicherosXMLControlSolicitud.codigocups and " + NombreTabla + ".fechasolicitud=FicherosXMLControlSolicitud.fechasolicitud and " + NombreTabla + ".version=FicherosXMLControlSolicitud.version " _
                                                & "left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado " _
                                                & "left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso " _
                                                & "left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] where " + NombreTabla + ".empresa=@Empresa and " + NombreTabla + ".empresaemisora=@EmpresaEmisora and " + NombreTabla + ".EmpresaDestino=@EmpresaDestino and " + NombreTabla + ".CodigoProceso=@CodigoProceso and " + NombreTabla + ".CodigoPaso=@CodigoPaso and " + NombreTabla + ".CodigoSolicitud=@CodigoSolicitud and " + NombreTabla + ".SecuenciaSolicitud=@SecuenciaSolicitud and " + NombreTabla + ".CodigoCups=@CodigoCups and " + NombreTabla + ".FechaSolicitud=@FechaSolicitud and " + NombreTabla + ".version=@Version", db)
                                                cmdPotencia.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                                                cmdPotencia.Parameters.AddWithValue("@EmpresaEmisora", rSolicitudes.Item("EmpresaEmisora"))
                                                cmdPotencia.Parameters.AddWithValue("@EmpresaDestino", rSolicitudes.Item("EmpresaDestino"))
                                                cmdPotencia.Parameters.AddWithValue("@CodigoProceso", rSolicitudes.Item("CodigoProceso"))
                                                cmdPotencia.Parameters.AddWithValue("@CodigoPaso", rSolicitudes.Item("CodigoPaso"))
                                                cmdPotencia.Parameters.AddWithValue("@CodigoSolicitud", rSolicitudes.Item("CodigoSolicitud"))
                                                cmdPotencia.Parameters.AddWithValue("@SecuenciaSolicitud", rSolicitudes.Item("SecuenciaSolicitud"))
                                                cmdPotencia.Parameters.AddWithValue("@CodigoCups", rSolicitudes.Item("CodigoCups"))
                                                cmdPotencia.Parameters.AddWithValue("@FechaSolicitud", Format(CDate(rSolicitudes.Item("FechaSolicitud")), "dd/MM/yyyy"))
                                                cmdPotencia.Parameters.AddWithValue("@Version", rSolicitudes.Item("Version"))
                                                Dim da3 As New SqlDataAdapter(cmdPotencia)
                                                Dim dtPotencia As New DataTable
                                                da3.Fill(dtPotencia)
                                                ' When no row comes back, DiasPlazo keeps the
                                                ' default of 15 but TM is still computed.
                                                If dtPotencia.Rows.Count <> 0 Then
                                                    ' The cut here includes exactly 15 kW, matching
                                                    ' TipoCliente in the final query, which puts 15 kW
                                                    ' in class 5.
                                                    If dtPotencia.Rows(0).Item("Potencia") <= 15 Then
                                                        rSolicitudes("DiasPlazo") = 62
                                                    Else
                                                        rSolicitudes("DiasPlazo") = 31
                                                    End If
                                                End If
                                                ' Measures TM to the step-'05' Fecha even though
                                                ' that date lies after the cut-off. Math.Abs makes
                                                ' the order of the two dates irrelevant.
                                                rSolicitudes("TM") = Math.Abs(DateDiff("d", rSolicitudes.Item("FechaSolicitud"), dtfechasolicitud.Rows(0).Item("Valor")))
                                            ElseIf Not IsDBNull(rSolicitudes.Item("FechaSolicitud")) Then
                                                rSolicitudes("TM") = Math.Abs(DateDiff("d", rSolicitudes.Item("FechaSolicitud"), dtfechasolicitud.Rows(0).Item("Valor")))
                                                rSolicitudes("DiasPlazo") = 15
                                            End If
                                        Else
                                            ' A request that is not flagged by cambiotd always
                                            ' gets DiasPlazo 15 in this branch.
                                            If Not IsDBNull(rSolicitudes.Item("FechaSolicitud")) Then
                                                rSolicitudes("TM") = Math.Abs(DateDiff("d", rSolicitudes.Item("FechaSolicitud"), dtfechasolicitud.Rows(0).Item("Valor")))
                                                rSolicitudes("DiasPlazo") = 15
                                            End If
                                        End If
                                        ' Saves this row, together with any earlier unsaved edits,
                                        ' so the grouped query below reads the new TM and
                                        ' DiasPlazo.
                                        da.Update(dtSolicitudes)
                                    End If
                                End If

                            End If
                        Else
                            ' The latest step is not 05, so the request is still open. TM is
                            ' measured up to @FechaFin.
                            If cambiotd Then
                                ' This follows the same rule as in the step-'05' branch: cambiotd
                                ' with a reading date lets power decide DiasPlazo, but here TM is
                                ' counted to the cut-off.
                                If Not IsDBNull(rSolicitudes.Item("FechaLectura")) Then
                                    ' The work row is joined back through the request table to the
                                    ' subscriber. Only the first returned row decides, and a
                                    ' missing subscriber reads as power 0.
                                    Dim cmdPotencia As New SqlCommand("Select Abonados.codabonado,isnull(Abonados.pckw_ab,0) as Potencia  from " + NombreTabla + " inner join FicherosXMLControlSolicitud on " + NombreTabla + ".empresa=FicherosXMLControlSolicitud.empresa and " + NombreTabla + ".Empresaemisora=FicherosXMLControlSolicitud.empresaemisora and " + NombreTabla + ".empresadestino=FicherosXMLControlSolicitud.empresadestino and " + NombreTabla + ".codigoproceso=FicherosXMLControlSolicitud.codigoproceso and " + NombreTabla + ".codigopaso=FicherosXMLControlSolicitud.codigopaso and " _
                                    & "" + NombreTabla + ".codigosolicitud=FicherosXMLControlSolicitud.codigosolicitud and " + NombreTabla + ".secuenciasolicitud=FicherosXMLControlSolicitud.secuenciasolicitud and " + NombreTabla + ".codigocups=FicherosXMLControlSolicitud.codigocups and " + NombreTabla + ".fechasolicitud=FicherosXMLControlSolicitud.fechasolicitud and " + NombreTabla + ".version=FicherosXMLControlSolicitud.version " _
                                    & "left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado " _
                                    & "left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso " _
                                    & "left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] where " + NombreTabla + ".empresa=@Empresa and " + NombreTabla + ".empresaemisora=@EmpresaEmisora and " + NombreTabla + ".EmpresaDestino=@EmpresaDestino and " + NombreTabla + ".CodigoProceso=@CodigoProceso and " + NombreTabla + ".CodigoPaso=@CodigoPaso and " + NombreTabla + ".CodigoSolicitud=@CodigoSolicitud and " + NombreTabla + ".SecuenciaSolicitud=@SecuenciaSolicitud and " + NombreTabla + ".CodigoCups=@CodigoCups and " + NombreTabla + ".FechaSolicitud=@FechaSolicitud and " + NombreTabla + ".version=@Version", db)
                                    cmdPotencia.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                                    cmdPotencia.Parameters.AddWithValue("@EmpresaEmisora", rSolicitudes.Item("EmpresaEmisora"))
                                    cmdPotencia.Parameters.AddWithValue("@EmpresaDestino", rSolicitudes.Item("EmpresaDestino"))
                                    cmdPotencia.Parameters.AddWithValue("@CodigoProceso", rSolicitudes.Item("CodigoProceso"))
                                    cmdPotencia.Parameters.AddWithValue("@CodigoPaso", rSolicitudes.Item("CodigoPaso"))
                                    cmdPotencia.Parameters.AddWithValue("@CodigoSolicitud", rSolicitudes.Item("CodigoSolicitud"))
                                    cmdPotencia.Parameters.AddWithValue("@SecuenciaSolicitud", rSolicitudes.Item("SecuenciaSolicitud"))
                                    cmdPotencia.Parameters.AddWithValue("@CodigoCups", rSolicitudes.Item("CodigoCups"))
                                    cmdPotencia.Parameters.AddWithValue("@FechaSolicitud", Format(CDate(rSolicitudes.Item("FechaSolicitud")), "dd/MM/yyyy"))
                                    cmdPotencia.Parameters.AddWithValue("@Version", rSolicitudes.Item("Version"))
                                    Dim da2 As New SqlDataAdapter(cmdPotencia)
                                    Dim dtPotencia As New DataTable
                                    da2.Fill(dtPotencia)
                                    If dtPotencia.Rows.Count <> 0 Then
                                        ' This uses the same power cut as above: 15 kW or less
                                        ' gives 62 days, more gives 31, and no row leaves 15. For
                                        ' example, a power of 10 gives 62 and 20 gives 31.
                                        If dtPotencia.Rows(0).Item("Potencia") <= 15 Then
                                            rSolicitudes("DiasPlazo") = 62
                                        Else
                                            rSolicitudes("DiasPlazo") = 31
                                        End If
                                    End If
                                    ' The cut-off is formatted day first and parsed back through the
                                    ' current culture, which drops the time so only whole days are
                                    ' compared.
                                    rSolicitudes("TM") = Math.Abs(DateDiff("d", rSolicitudes.Item("FechaSolicitud"), Format(CDate(fechaFin), "dd/MM/yyyy")))
                                ElseIf Not IsDBNull(rSolicitudes.Item("FechaSolicitud")) Then
                                    ' Math.Abs is applied here, unlike in the branch for requests
                                    ' without cambiotd below.
                                    rSolicitudes("TM") = Math.Abs(DateDiff("d", rSolicitudes.Item("FechaSolicitud"), Format(CDate(fechaFin), "dd/MM/yyyy")))
                                    rSolicitudes("DiasPlazo") = 15
                                End If
                            Else
                                ' Requests without cambiotd get a signed TM counted to the
                                ' cut-off. A request ten days before it gives TM 10 and band 1,
                                ' and one twenty days before gives TM 20 and band 2, since 20 − 15
                                ' = 5 ≤ 15.
                                If Not IsDBNull(rSolicitudes.Item("FechaSolicitud")) Then
                                    ' Without Math.Abs, a request date after the cut-off gives a
                                    ' negative TM. DiasPlazo - TM is then positive, so the request
                                    ' lands in band 1.
                                    rSolicitudes("TM") = DateDiff("d", rSolicitudes.Item("FechaSolicitud"), Format(CDate(fechaFin), "dd/MM/yyyy"))
                                    rSolicitudes("DiasPlazo") = 15
                                End If
                            End If
                            ' Runs for every request with step rows whose latest step is not '05'.
                            ' When nothing in the table has changed, the update sends nothing.
                            da.Update(dtSolicitudes)
                        End If
                    End If
                Next

                ' Joins each work row back to its request and subscriber and groups them.
                ' TipoCliente bands power, with missing power counted as 0: up to 15 gives 5, up
                ' to 50 gives 4, up to 450 gives 3, up to 10000 gives 2, and anything higher gives
                ' 1. Retraso compares the two columns: with DiasPlazo 15, a TM of 10 gives 5 > 0
                ' and band 1. A TM of 15 gives 0, so band 2, and a TM of 31 gives 16 > 15, so band
                ' 3. TotalSolicitudes counts distinct request keys, so duplicate join rows are not
                ' counted twice.
                Dim cmdPendienteActiva As New SqlCommand("Select " & CampoProvincia & " as ProvinciaSum,TablaProvincias.[prov-nom],ISNULL(EmpresasDistribuidoras.Entidad,'') as Entidad,FicherosXMLControlSolicitud.EmpresaEmisora,ISNULL(Comercializadoras.Entidad,'') as EntidadEntrante,Comercializadoras.Nombre as NombreEmisora,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) as CodigoProceso, (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 else 1 end) end) end) end) as TipoCliente,TarifasPeajes.Texto as TextoTarifa,TarifasAccesoCNE.TarifaXML,count(distinct convert(nvarchar(10),ficherosxmlcontrolsolicitud.EMPRESA) + '-' + CONVERT(nvarchar(10),ficherosxmlcontrolsolicitud.empresaemisora) + '-' + CONVERT(nvarchar(10),ficherosxmlcontrolsolicitud.empresadestino) + '-' + (case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) + '-' + ficherosxmlcontrolsolicitud.codigopaso + '-' + ficherosxmlcontrolsolicitud.codigosolicitud + '-' + ficherosxmlcontrolsolicitud.secuenciasolicitud + '-' + ficherosxmlcontrolsolicitud.codigocups + '-' + convert(nvarchar(10),ficherosxmlcontrolsolicitud.fechasolicitud,103) + '-' + ficherosxmlcontrolsolicitud.[version]) as TotalSolicitudes, (case when " + NombreTabla + ".diasplazo-" + NombreTabla + ".tm > 0 then 1 else (case when " + NombreTabla + ".tm-" + NombreTabla + ".diasplazo <= 15 then 2 else 3 end ) end) as Retraso,sum(" + NombreTabla + ".tm) as TM from " + NombreTabla + " " & _
        "inner join FicherosXMLControlSolicitud on " + NombreTabla + ".empresa=FicherosXMLControlSolicitud.empresa and " + NombreTabla + ".Empresaemisora=FicherosXMLControlSolicitud.empresaemisora and " + NombreTabla + ".empresadestino=FicherosXMLControlSolicitud.empresadestino and " + NombreTabla + ".codigoproceso=FicherosXMLControlSolicitud.codigoproceso and " + NombreTabla + ".codigopaso=FicherosXMLControlSolicitud.codigopaso and " _
        & "" + NombreTabla + ".codigosolicitud=FicherosXMLControlSolicitud.codigosolicitud and " + NombreTabla + ".secuenciasolicitud=FicherosXMLControlSolicitud.secuenciasolicitud and " + NombreTabla + ".codigocups=FicherosXMLControlSolicitud.codigocups and " + NombreTabla + ".fechasolicitud=FicherosXMLControlSolicitud.fechasolicitud and " + NombreTabla + ".version=FicherosXMLControlSolicitud.version " _
        & "left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado " _
        & "left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso " _
        & "left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] " _
        & "left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo  " _
        & "left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo " _
        & "left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo " _
        & "left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo " _
        & "group by " & CampoProvincia & ",TablaProvincias.[prov-nom],ISNULL(EmpresasDistribuidoras.Entidad,''),FicherosXMLControlSolicitud.EmpresaEmisora,ISNULL(Comercializadoras.Entidad,''),Comercializadoras.Nombre,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end), (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 else 1 end) end) end) end),TarifasPeajes.TExto,TarifasAccesoCNE.TarifaXML,(case when " + NombreTabla + ".diasplazo-" + NombreTabla + ".tm > 0 then 1 else (case when " + NombreTabla + ".tm-" + NombreTabla + ".diasplazo <= 15 then 2 else 3 end ) end)  order by " & CampoProvincia & ",ISNULL(EmpresasDistribuidoras.Entidad,'')", db)
                ' CampoProvincia is placed into the select, GROUP BY and ORDER BY as SQL text, so
                ' it must name a column valid in this join. Rows are ordered by it and then by
                ' distributor entity.
                Dim daPendienteActiva As New SqlDataAdapter(cmdPendienteActiva)
                Dim dtPendienteActiva As New DataTable
                daPendienteActiva.Fill(dtPendienteActiva)
                ' Turns the grouped process class into the code that the TipoCambio argument is
                ' compared with: A3 becomes C4, E1 becomes C6, and every C process becomes C3.
                For Each r As DataRow In dtPendienteActiva.Rows
                    If r.Item("CodigoProceso").ToString = "A3" Then
                        r.Item("CodigoProceso") = "C4"
                    ElseIf r.Item("CodigoProceso").ToString = "E1" Then
                        r.Item("CodigoProceso") = "C6"
                    Else
                        r.Item("CodigoProceso") = "C3"
                    End If
                Next
                ' Caching the view completes the build. The work table stays in the database until
                ' the drop at the start of the next build.
                dvPendientesActivacion = New DataView(dtPendienteActiva)
            End If

            ' Collects one entry for each delay band that matches the arguments.
            Dim MiMensaje As New List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetallePdteActivacion)
            For x As Integer = 1 To 3
                ' Every argument is quoted as text, TipoCliente included, and the DataView
                ' converts it for comparison with the integer column. Retraso is left unquoted.
                ' Rows with a null TarifaXML never match an equality test. An argument containing
                ' a single quote makes the expression invalid, and the exception is handled by the
                ' outer Catch.
                Dim filtro As String = "ProvinciaSum = '" & Provincia & "' and Entidad = '" & Distribuidor & "' and EmpresaEmisora = '" & ComerEntrante & "' and CodigoProceso = '" & TipoCambio & "' and TipoCliente = '" & TipoPunto & "' and TarifaXML = '" & Tarifa & "' and Retraso=" & x & ""
                ' RowFilter is set on the shared cached view, so after the loop it is left on the
                ' last band's filter.
                dvPendientesActivacion.RowFilter = filtro
                Dim env As New IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetallePdteActivacion
                ' ToTable copies the rows that pass the filter. Bands with no matching rows add
                ' nothing to the list.
                If dvPendientesActivacion.ToTable.Rows.Count = 0 Then
                    Continue For
                End If
                ' Several rows can match when grouped columns outside the filter differ, such as
                ' province name, retailer name or tariff text. Their totals are added up.
                If dvPendientesActivacion.ToTable.Rows(0).Item("Retraso") = 1 Then
                    ' Retraso always equals x here because the filter fixes it. Bands 1, 2 and 3
                    ' map to TipoRetraso "00", "05" and "15".
                    env.TipoRetraso = "00"
                ElseIf dvPendientesActivacion.ToTable.Rows(0).Item("Retraso") = 2 Then
                    env.TipoRetraso = "05"
                Else
                    env.TipoRetraso = "15"
                End If
                ' Compute applies the same filter to the underlying table and adds up
                ' TotalSolicitudes across all matching rows. For example, two rows with 3 and 4
                ' give 7, stored as the text "7".
                env.NumSolicitudesPdteActivacion = dvPendientesActivacion.Table.Compute("Sum(TotalSolicitudes)", filtro).ToString
                ' NumIncidencias is set to 0 for every entry this method returns.
                env.NumIncidencias = 0
                MiMensaje.Add(env)
            Next
            ' When no band matches, a single default entry is returned instead of an empty list.
            ' An empty list comes only from the error path.
            If MiMensaje.Any = False Then
                MiMensaje.Add(New IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetallePdteActivacion)
            End If

            ' On success the list holds between one and three entries.
            Return MiMensaje
        Catch ex As Exception
            ' Shows the error text to the user. If the failure happened before the view was
            ' cached, the cache stays Nothing and the next call rebuilds everything from the drop
            ' onward.
            MessageBox.Show(ex.Message)
            Return New List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetallePdteActivacion)
        End Try
    End Function

End Class

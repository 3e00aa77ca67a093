Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports SybeVio.Threading
Imports System.Net.Mail
Imports ClosedXML.Excel
Imports ClosedXML
Imports System.Security.Cryptography.X509Certificates
Imports System.IO
Imports IxveVex.IxveVex
Imports System.Xml
Imports System.Xml.Serialization

Partial Public Class frmFormulariosOCSUM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a report of C1, C2, A3 and E1 requests that were accepted by fechaFin but not yet
    ''' activated, and writes it as an XML file. The steps run in a fixed order. First a per-user
    ''' work table is filled and pruned, then each remaining row gets a day count TM and a term
    ''' DiasPlazo, then the rows are grouped into delay bands, and finally the groups are
    ''' serialized. It reads the form fields CodigoEmpresa, CodigoUsuario, fechaFin, Entidad and
    ''' CampoProvincia, and the shared connection db, which must already be open because
    ''' ExecuteNonQuery does not open it.
    ''' </summary>
    Public Sub CrearFicheroPendienteActivacion()
        Try

            ' The table name includes the company and user codes, so users running the report at
            ' the same time each get their own table.
            Dim cadenaTemp As String = "TmpPendActiva" & Trim(CodigoEmpresa) & Trim(CodigoUsuario)
            ' The error is ignored because the table may not exist yet. A previous run that hit
            ' the empty-result exit or an exception leaves its table behind, and this drop clears
            ' it before SELECT INTO, which fails if the table already exists.
            Dim comand As New SqlCommand("Drop table " & cadenaTemp & "", db)
            ' A timeout of 0 means no time limit for every statement run through comand, including
            ' the long SELECT INTO, the three deletes and the adapter fill that reuses comand. The
            ' other commands created in the loop and for the summary keep the default 30-second
            ' timeout.
            comand.CommandTimeout = 0
            Try
                ' The empty Catch swallows every error here, not only a missing table. A
                ' connection problem therefore surfaces at the next ExecuteNonQuery and ends in
                ' the outer Catch.
                comand.ExecuteNonQuery()
            Catch ex As Exception
            End Try
            ' These parameters stay on comand and are shared by every later CommandText set on it.
            comand.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
            ' AddWithValue takes the SQL type of @FechaFin from the runtime type of fechaFin.
            ' Every later statement compares it against a Valor text rebuilt as a datetime, so
            ' both sides must convert in the same session date format.
            comand.Parameters.AddWithValue("@FechaFin", fechaFin)
            ' Takes each C1, C2, A3 or E1 request whose step 02 has a FechaAceptacion on or before
            ' @FechaFin, leaving out step 02 records that carry a CodigoMotivo. A3 requests are
            ' kept only if the subscriber has no suspension, or the request date falls before the
            ' suspension start, or falls after a non-null suspension end. Valor is read as
            ' yyyy-mm-dd and rebuilt as dd/mm/yyyy, so the conversion relies on the session date
            ' format reading day first. CUPS are compared on their first 20 characters only. GROUP
            ' BY collapses the duplicates produced by the joins.
            comand.CommandText = "Select  ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,ficherosxmlcontrolsolicitud.codigoproceso, ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ,ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version] into " & cadenaTemp & " from FicherosXMLControlSolicitud inner JOIN FicherosXMLControl as ControlA on FicherosXMLControlSolicitud.Empresa=ControlA.Empresa and FicherosXMLControlSolicitud.Codigoproceso=ControlA.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=ControlA.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(ControlA.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=ControlA.[Version] left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] inner join FicherosXMLDatos as DatosA on ControlA.empresa=DatosA.empresa and ControlA.codigoproceso=DatosA.codigoproceso and ControlA.codigopaso=DatosA.codigopaso and ControlA.codigosolicitud=DatosA.codigosolicitud and ControlA.secuenciasolicitud=DatosA.secuenciasolicitud and left(ControlA.codigocups,20)=left(DatosA.codigocups,20) and ControlA.FechaSolicitud=DatosA.FechaSolicitud and ControlA.Version=DatosA.Version  where FicherosXMLControlSolicitud.empresa=@Empresa and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro))) and ControlA.CodigoPaso='02' and convert(datetime,SUBSTRING(DatosA.valor,9,2) + '/' + SUBSTRING(DatosA.valor,6,2) + '/' + left(DatosA.valor,4)) <=  @FechaFin and DatosA.Descripcion='FechaAceptacion' and convert(nvarchar(10),DatosA.EmpresaEmisora) + '-' + convert(nvarchar(10),DatosA.EmpresaDestino) + '-' + DatosA.CodigoProceso + '-' + DatosA.CodigoPaso + '-' + Datosa.CodigoSolicitud + '-' + DatosA.SecuenciaSolicitud + '-' + DatosA.CodigoCups + '-' + convert(nvarchar(10),DatosA.FechaSolicitud,103) + '-' + DatosA.Version not in (Select convert(nvarchar(10),DatosM.EmpresaEmisora) + '-' + convert(nvarchar(10),DatosM.EmpresaDestino) + '-' + DatosM.CodigoProceso + '-' + DatosM.CodigoPaso + '-' + DatosM.CodigoSolicitud + '-' + DatosM.SecuenciaSolicitud + '-' + DatosM.CodigoCups + '-' + convert(nvarchar(10),DatosM.FechaSolicitud,103) + '-' + DatosM.Version from FicherosXMLControlSolicitud inner JOIN FicherosXMLControl as ControlM on FicherosXMLControlSolicitud.Empresa=ControlM.Empresa and FicherosXMLControlSolicitud.Codigoproceso=ControlM.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=ControlM.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(ControlM.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=ControlM.[Version] inner join FicherosXMLDatos as DatosM on ControlM.empresa=DatosM.empresa and ControlM.codigoproceso=DatosM.codigoproceso and ControlM.codigopaso=DatosM.codigopaso and ControlM.codigosolicitud=DatosM.codigosolicitud and ControlM.secuenciasolicitud=DatosM.secuenciasolicitud and left(ControlM.codigocups,20)=left(DatosM.codigocups,20) and ControlM.FechaSolicitud=DatosM.FechaSolicitud and ControlM.Version=DatosM.Version  where FicherosXMLControlSolicitud.empresa=@Empresa and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) and ControlM.CodigoPaso='02' and DatosM.Descripcion='CodigoMotivo') group by  ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,ficherosxmlcontrolsolicitud.codigoproceso, ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ,ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version] "

            ' SELECT INTO creates the work table even when nothing matches. An empty table still
            ' goes through every later step and ends with the "no pending" message, because the
            ' summary query then returns no rows.
            comand.ExecuteNonQuery()
            ' The primary key is needed because the SqlCommandBuilder below can only generate the
            ' UPDATE used by da.Update when the selected table has a key. The key holds every
            ' grouped column, fechasolicitud and version included, so each grouped row is unique.
            comand.CommandText = "ALTER TABLE " & cadenaTemp & " ADD CONSTRAINT PK_" & cadenaTemp & " PRIMARY KEY CLUSTERED (Empresa, empresaemisora, empresadestino, codigoproceso, codigopaso, codigosolicitud,secuenciasolicitud, codigocups, fechasolicitud, [version])"
            ' The key must be in place before the Select * that feeds the data adapter, otherwise
            ' the command builder cannot generate the UPDATE and da.Update throws inside the loop.
            comand.ExecuteNonQuery()
            ' Removes requests already activated: those with any process's step 05, or C2 step 07,
            ' whose Fecha or FechaActivacion is on or before @FechaFin. Only the Abonados join
            ' affects which rows match, through the A3 suspension test. The other left joins do
            ' not filter.
            comand.CommandText = "Delete from " & cadenaTemp & " from " & cadenaTemp & " inner join FicherosXMLControlSolicitud on " & cadenaTemp & ".empresa=FicherosXMLControlSolicitud.empresa and " & cadenaTemp & ".empresaemisora=ficherosxmlcontrolsolicitud.EmpresaEmisora and " & cadenaTemp & ".empresadestino=ficherosxmlcontrolsolicitud.empresadestino and " & cadenaTemp & ".codigoproceso=ficherosxmlcontrolsolicitud.codigoproceso and " & cadenaTemp & ".codigopaso=ficherosxmlcontrolsolicitud.codigoPaso and " & cadenaTemp & ".codigosolicitud=ficherosxmlcontrolsolicitud.codigosolicitud and " & cadenaTemp & ".secuenciasolicitud=ficherosxmlcontrolsolicitud.secuenciasolicitud and " & cadenaTemp & ".codigocups=ficherosxmlcontrolsolicitud.codigocups and " & cadenaTemp & ".fechasolicitud=ficherosxmlcontrolsolicitud.fechasolicitud and " & cadenaTemp & ".version=ficherosxmlcontrolsolicitud.[version] left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo  inner JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] inner join FicherosXMLDatos on FicherosXMLDatos.empresa=FicherosXMLControl.empresa and FicherosXMLDatos.codigoproceso=FicherosXMLControl.codigoproceso and FicherosXMLDatos.codigopaso=ficherosxmlcontrol.codigopaso and FicherosXMLDatos.codigosolicitud=FicherosXMLControl.codigosolicitud and FicherosXMLDatos.secuenciasolicitud=ficherosxmlcontrol.secuenciasolicitud and left(FicherosXMLDatos.codigocups,20)=left(FicherosXMLControl.codigocups,20) and FicherosXMLDatos.FechaSolicitud=FicherosXMLControl.FechaSolicitud and FicherosXMLDatos.Version=FicherosXMLControl.Version  left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo where FicherosXMLControlSolicitud.empresa=@Empresa and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro))) and (FicherosXMLControl.CodigoPaso='05' or (FicherosXMLControl.codigoproceso='C2' and FicherosXMLControl.CodigoPaso='07')) and convert(datetime,substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4)) <= @FechaFin and (FicherosXMLDatos.Descripcion='Fecha' or FicherosXMLDatos.Descripcion='FechaActivacion')  "
            ' Each delete uses the T-SQL DELETE ... FROM ... JOIN form. A work-table row is
            ' removed when at least one joined combination meets the WHERE clause, so a single
            ' qualifying step record is enough. The three deletes are independent, and running
            ' them before the loop keeps the per-row queries to the requests that are still open.
            comand.ExecuteNonQuery()
            ' Removes requests that have one of the listed steps with a Fecha or FechaRechazo on
            ' or before @FechaFin. Unlike the previous delete, this join does not match
            ' codigopaso.
            comand.CommandText = "Delete from " & cadenaTemp & " from " & cadenaTemp & " inner join FicherosXMLControlSolicitud on " & cadenaTemp & ".empresa=FicherosXMLControlSolicitud.empresa and " & cadenaTemp & ".empresaemisora=ficherosxmlcontrolsolicitud.EmpresaEmisora and " & cadenaTemp & ".empresadestino=ficherosxmlcontrolsolicitud.empresadestino and " & cadenaTemp & ".codigoproceso=ficherosxmlcontrolsolicitud.codigoproceso  and " & cadenaTemp & ".codigosolicitud=ficherosxmlcontrolsolicitud.codigosolicitud and " & cadenaTemp & ".secuenciasolicitud=ficherosxmlcontrolsolicitud.secuenciasolicitud and " & cadenaTemp & ".codigocups=ficherosxmlcontrolsolicitud.codigocups and " & cadenaTemp & ".fechasolicitud=ficherosxmlcontrolsolicitud.fechasolicitud and " & cadenaTemp & ".version=ficherosxmlcontrolsolicitud.[version] left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo  inner JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] inner join FicherosXMLDatos on FicherosXMLDatos.empresa=FicherosXMLControl.empresa and FicherosXMLDatos.codigoproceso=FicherosXMLControl.codigoproceso and FicherosXMLDatos.codigopaso=ficherosxmlcontrol.codigopaso and FicherosXMLDatos.codigosolicitud=FicherosXMLControl.codigosolicitud and FicherosXMLDatos.secuenciasolicitud=ficherosxmlcontrol.secuenciasolicitud and left(FicherosXMLDatos.codigocups,20)=left(FicherosXMLControl.codigocups,20) and FicherosXMLDatos.FechaSolicitud=FicherosXMLControl.FechaSolicitud and FicherosXMLDatos.Version=FicherosXMLControl.Version  left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo where FicherosXMLControlSolicitud.empresa=@Empresa and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro))) and ( (FicherosXMLControl.CodigoProceso='A3' and FicherosXMLControl.CodigoPaso='04') or (FicherosXMLControl.CodigoProceso='A3' and FicherosXMLControl.CodigoPaso='06') or (FicherosXMLControl.CodigoProceso='C2' and FicherosXMLControl.CodigoPaso='04') or (FicherosXMLControl.CodigoProceso='E1' and FicherosXMLControl.CodigoPaso='04') or (FicherosXMLControl.CodigoProceso='E1' and FicherosXMLControl.CodigoPaso='08') or (FicherosXMLControl.CodigoProceso='E1' and FicherosXMLControl.CodigoPaso='10') or (FicherosXMLControl.CodigoProceso='C1' and FicherosXMLControl.CodigoPaso='08') or (FicherosXMLControl.CodigoProceso='C2' and FicherosXMLControl.CodigoPaso='08') or (FicherosXMLControl.CodigoProceso='C1' and FicherosXMLControl.CodigoPaso='10') or (FicherosXMLControl.CodigoProceso='C2' and FicherosXMLControl.CodigoPaso='10')) and convert(datetime,substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4)) <= @FechaFin and (FicherosXMLDatos.Descripcion='Fecha' or FicherosXMLDatos.Descripcion='FechaRechazo' ) "
            ' A request whose rejection step is dated after @FechaFin is kept. For example, a C1
            ' request whose step 08 Fecha falls one day after the cut-off still counts as pending
            ' for this period.
            comand.ExecuteNonQuery()
            ' A step record is removed here only if it also has a CodigoMotivo entry. The
            ' concatenated key has no Descripcion, so it matches any step record of the same
            ' request that carries a CodigoMotivo row. Any process's step 02 is in the list, along
            ' with the listed later steps.
            comand.CommandText = "Delete from " & cadenaTemp & " from " & cadenaTemp & " inner join FicherosXMLControlSolicitud on " & cadenaTemp & ".empresa=FicherosXMLControlSolicitud.empresa and " & cadenaTemp & ".empresaemisora=ficherosxmlcontrolsolicitud.EmpresaEmisora and " & cadenaTemp & ".empresadestino=ficherosxmlcontrolsolicitud.empresadestino and " & cadenaTemp & ".codigoproceso=ficherosxmlcontrolsolicitud.codigoproceso  and " & cadenaTemp & ".codigosolicitud=ficherosxmlcontrolsolicitud.codigosolicitud and " & cadenaTemp & ".secuenciasolicitud=ficherosxmlcontrolsolicitud.secuenciasolicitud and " & cadenaTemp & ".codigocups=ficherosxmlcontrolsolicitud.codigocups and " & cadenaTemp & ".fechasolicitud=ficherosxmlcontrolsolicitud.fechasolicitud and " & cadenaTemp & ".version=ficherosxmlcontrolsolicitud.[version] left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo  inner JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] inner join FicherosXMLDatos on FicherosXMLDatos.empresa=FicherosXMLControl.empresa and FicherosXMLDatos.codigoproceso=FicherosXMLControl.codigoproceso and FicherosXMLDatos.codigopaso=ficherosxmlcontrol.codigopaso and FicherosXMLDatos.codigosolicitud=FicherosXMLControl.codigosolicitud and FicherosXMLDatos.secuenciasolicitud=ficherosxmlcontrol.secuenciasolicitud and left(FicherosXMLDatos.codigocups,20)=left(FicherosXMLControl.codigocups,20) and FicherosXMLDatos.FechaSolicitud=FicherosXMLControl.FechaSolicitud and FicherosXMLDatos.Version=FicherosXMLControl.Version  left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo where FicherosXMLControlSolicitud.empresa=@Empresa and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro))) and ((FicherosXMLControl.CodigoProceso='A3' and FicherosXMLControl.CodigoPaso='07') or (FicherosXMLControl.CodigoProceso='E1' and FicherosXMLControl.CodigoPaso='09') or (FicherosXMLControl.CodigoProceso='E1' and FicherosXMLControl.CodigoPaso='11') or (ficherosxmlcontrol.codigopaso='02') or (FicherosXMLControl.CodigoProceso='C1' and FicherosXMLControl.CodigoPaso='09') or (FicherosXMLControl.CodigoProceso='C2' and FicherosXMLControl.CodigoPaso='09') or (FicherosXMLControl.CodigoProceso='C1' and FicherosXMLControl.CodigoPaso='11') or (FicherosXMLControl.CodigoProceso='C2' and FicherosXMLControl.CodigoPaso='11')) and convert(datetime,substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4)) <= @FechaFin and (FicherosXMLDatos.Descripcion='Fecha') and convert(nvarchar(10),FicherosXMLDatos.EmpresaEmisora) + '-' + convert(nvarchar(10),FicherosXMLDatos.EmpresaDestino) + '-' + FicherosXMLDatos.CodigoProceso + '-' + FicherosXMLDatos.CodigoPaso + '-' + FicherosXMLDatos.CodigoSolicitud + '-' + FicherosXMLDatos.SecuenciaSolicitud + '-' + FicherosXMLDatos.CodigoCups + '-' + convert(nvarchar(10),FicherosXMLDatos.FechaSolicitud,103) + '-' + FicherosXMLDatos.Version in (Select convert(nvarchar(10),DatosM.EmpresaEmisora) + '-' + convert(nvarchar(10),DatosM.EmpresaDestino) + '-' + DatosM.CodigoProceso + '-' + DatosM.CodigoPaso + '-' + DatosM.CodigoSolicitud + '-' + DatosM.SecuenciaSolicitud + '-' + DatosM.CodigoCups + '-' + convert(nvarchar(10),DatosM.FechaSolicitud,103) + '-' + DatosM.Version from FicherosXMLControlSolicitud inner JOIN FicherosXMLControl as ControlM on FicherosXMLControlSolicitud.Empresa=ControlM.Empresa and FicherosXMLControlSolicitud.Codigoproceso=ControlM.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=ControlM.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(ControlM.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=ControlM.[Version] inner join FicherosXMLDatos as DatosM on ControlM.empresa=DatosM.empresa and ControlM.codigoproceso=DatosM.codigoproceso and ControlM.codigopaso=DatosM.codigopaso and ControlM.codigosolicitud=DatosM.codigosolicitud and ControlM.secuenciasolicitud=DatosM.secuenciasolicitud and left(ControlM.codigocups,20)=left(DatosM.codigocups,20) and ControlM.FechaSolicitud=DatosM.FechaSolicitud and ControlM.Version=DatosM.Version  where FicherosXMLControlSolicitud.empresa=@Empresa and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) and ((ControlM.CodigoProceso='A3' and ControlM.CodigoPaso='07') or (ControlM.CodigoProceso='E1' and ControlM.CodigoPaso='09') or (ControlM.CodigoProceso='E1' and ControlM.CodigoPaso='11') or (ControlM.codigopaso='02') or (ControlM.CodigoProceso='C1' and ControlM.CodigoPaso='09') or (ControlM.CodigoProceso='C2' and ControlM.CodigoPaso='09') or (ControlM.CodigoProceso='C1' and ControlM.CodigoPaso='11') or (ControlM.CodigoProceso='C2' and ControlM.CodigoPaso='11')) and DatosM.Descripcion='CodigoMotivo') "

            ' The IN list is built from the same concatenated key as the first statement, joining
            ' emitter, destination, process, step, request, sequence, CUPS, request date in style
            ' 103 and version. Changing how that key is composed in one place but not in the other
            ' would stop the two lists from matching.
            comand.ExecuteNonQuery()
            ' The columns are added after SELECT INTO because that statement creates only the
            ' selected columns.
            comand.CommandText = "Alter table " & cadenaTemp & " add FechaAceptacion datetime"
            ' The new columns are NULL on every existing row. FechaAceptacion and FechaLectura are
            ' filled only in the in-memory table dt and reach the database through da.Update. The
            ' final summary query does not read them.
            comand.ExecuteNonQuery()
            comand.CommandText = "Alter table " & cadenaTemp & " add FechaLectura datetime"
            ' FechaLectura decides whether a firm-reading request gets the 62- or 31-day term or
            ' falls back to 15 days.
            comand.ExecuteNonQuery()
            comand.CommandText = "Alter table " & cadenaTemp & " add TM float"
            ' TM holds a day count. It is summed per group in the summary query and compared with
            ' DiasPlazo to choose the delay band.
            comand.ExecuteNonQuery()
            comand.CommandText = "Alter table " & cadenaTemp & " add DiasPlazo int"
            ' DiasPlazo is the allowed number of days for the request. The loop sets it to 15, 31
            ' or 62.
            comand.ExecuteNonQuery()
            ' Rows that the loop never updates keep TM 0 and DiasPlazo 15. That gives 15 - 0 > 0
            ' and so Retraso 1 in the report.
            comand.CommandText = "update " & cadenaTemp & " set TM=0"
            comand.ExecuteNonQuery()
            comand.CommandText = "update " & cadenaTemp & " set DiasPlazo=15"
            ' Both defaults are applied in the database before the fill, so dt loads them as the
            ' starting values of every row.
            comand.ExecuteNonQuery()

            ' Select * brings in the added columns and the key, which the command builder needs to
            ' write TM and DiasPlazo back.
            comand.CommandText = "Select * from " & cadenaTemp & ""
            ' The adapter takes comand as its SelectCommand, so the @Empresa and @FechaFin
            ' parameters and the zero timeout stay attached to it.
            Dim da As New SqlDataAdapter(comand)
            ' The builder stays linked to da and supplies the UPDATE that da.Update runs. That
            ' UPDATE is derived from the schema of the Select *, so the key added earlier is what
            ' identifies each row.
            Dim cb As New SqlCommandBuilder(da)
            Dim dt As New DataTable
            ' dt is loaded once. The loop edits values in place and never adds or removes rows,
            ' which is why the For Each over dt.Rows can keep running while rows are changed.
            da.Fill(dt)
            ' For each work row the loop reads an activation indicator, the list of steps of the
            ' request, the acceptance and reading dates of step 02, and, when needed, the step 05
            ' date and the contracted power. From these it sets TM and DiasPlazo.
            For Each row As DataRow In dt.Rows
                ' A request with no indicator row, or with a null or other value, is treated as
                ' not firm and ends with the 15-day term.
                Dim LecturaFirme As Boolean = False
                ' This lookup uses the full ten-part key of the work row, with the exact CUPS
                ' rather than its first 20 characters. It reads FicherosXMLDatosSolicitud, not
                ' FicherosXMLDatos.
                Dim cmd As SqlCommand = New SqlCommand("Select Valor from FicherosXMLDatosSolicitud where empresa=@Empresa and EmpresaEmisora=@EmpresaEmisora and EmpresaDestino=@EmpresaDestino and Codigoproceso=@CodigoProceso and CodigoPaso=@CodigoPaso and CodigoSolicitud=@CodigoSolicitud and SecuenciaSolicitud=@SecuenciaSolicitud and codigocups=@CodigoCups and FechaSolicitud=@FechaSolicitud and version=@Version and (Descripcion='IndActivacionLectura' or Descripcion='IndActivacion') ", db)
                cmd.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                cmd.Parameters.AddWithValue("@EmpresaEmisora", row!EmpresaEmisora)
                cmd.Parameters.AddWithValue("@EmpresaDestino", row!EmpresaDestino)
                cmd.Parameters.AddWithValue("@CodigoProceso", row!CodigoProceso)
                cmd.Parameters.AddWithValue("@CodigoPaso", row!CodigoPaso)
                cmd.Parameters.AddWithValue("@CodigoSolicitud", row!CodigoSolicitud)
                cmd.Parameters.AddWithValue("@SecuenciaSolicitud", row!SecuenciaSolicitud)
                ' DataRow lookups by name ignore case when the name is unique, so CodigoCUPS finds
                ' the codigocups column created by SELECT INTO.
                cmd.Parameters.AddWithValue("@CodigoCups", row!CodigoCUPS)
                ' The date is passed as a dd/MM/yyyy string. It matches only when the stored
                ' FechaSolicitud has no time part and the session reads day first.
                cmd.Parameters.AddWithValue("@FechaSolicitud", Format(CDate(row!FechaSolicitud), "dd/MM/yyyy"))
                cmd.Parameters.AddWithValue("@Version", row!Version)
                Dim dap As New SqlDataAdapter(cmd)
                Dim dtp As New DataTable
                ' Each Fill here opens and closes nothing extra when db is already open, and dtp
                ' is replaced by a new table for the next lookup below.
                dap.Fill(dtp)
                If dtp.Rows.Count <> 0 Then
                    If Not IsDBNull(dtp.Rows(0)!Valor) Then
                        ' Only the first returned row is checked. A value of "S" or "L" in either
                        ' IndActivacionLectura or IndActivacion marks a firm reading.
                        If dtp.Rows(0)!Valor = "S" Or dtp.Rows(0)!Valor = "L" Then
                            ' Only this flag carries the indicator forward. It selects between the
                            ' power-based term and the fixed 15-day term in both branches below.
                            LecturaFirme = True
                        End If
                    End If
                End If
                ' All steps of the request are loaded, matched by process, request code, the first
                ' 20 CUPS characters and version. The ordering decides which step-02 row and which
                ' last step are used below.
                cmd = New SqlCommand("Select Abonados.CodAbonado, Abonados.NombreAbonado, isnull(DOMICILIOS.nombreCalle,'') + '  ' + (case convert(nvarchar(10),isnull(ABONADOS.NumDomicilio,'')) when 0 then '' else convert(nvarchar(10),isnull(ABONADOS.NumDomicilio,'')) End) + ' ' +  isnull(ABONADOS.extnumerodomici1,'') + ' ' +  isnull(ABONADOS.AmpExtension1,'') as Domicilio, FicherosXMLControl.* from (FicherosXMLControl left join Abonados on FicherosXMLControl.empresa=Abonados.empresa and FicherosXMLControl.CodigoCliente=Abonados.Codabonado) left join Domicilios on Abonados.empresa=Domicilios.empresa and Abonados.Ciudad=Domicilios.ciudad and Abonados.Domicilio=Domicilios.Codigo where FicherosXMLControl.empresa=@Empresa and Codigoproceso=@CodigoProceso and CodigoSolicitud=@CodigoSolicitud and left(codigocups,20)=@Cups20 and version=@Version order by fechasolicitud,CodigoPaso ", db)
                cmd.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                cmd.Parameters.AddWithValue("@CodigoProceso", row!CodigoProceso)
                cmd.Parameters.AddWithValue("@CodigoSolicitud", row!CodigoSolicitud)
                ' A CUPS shorter than 20 characters throws here, and the outer Catch ends the
                ' whole run.
                cmd.Parameters.AddWithValue("@Cups20", row!CodigoCUPS.ToString.Substring(0, 20))
                cmd.Parameters.AddWithValue("@Version", row!Version)
                ' dtp now holds the subscriber code, name and built address followed by every
                ' FicherosXMLControl column. The step branches below read only the control
                ' columns.
                dap = New SqlDataAdapter(cmd)
                dtp = New DataTable
                dap.Fill(dtp)
                ' A request with no step rows at all is left untouched and is not passed to
                ' da.Update here.
                If dtp.Rows.Count <> 0 Then
                    ' If several step-02 rows exist, the earliest by the ordering is used.
                    Dim dtC02() As DataRow = dtp.Select("CodigoPaso='02'")
                    ' Without a step 02 row, FechaAceptacion and FechaLectura stay NULL. A
                    ' firm-reading request then falls to the 15-day branch.
                    If dtC02.Length <> 0 Then
                        Dim CmdFA As SqlCommand
                        ' When NuevosFormatosXML() returns 0, FechaUltimaLecturaFirme is not read.
                        ' In that case only FechaUltimaLectura can fill FechaLectura.
                        If NuevosFormatosXML() = 0 Then
                            ' ORDER BY Descripcion returns FechaAceptacion first and the reading
                            ' dates after it. In the branch that asks for both reading dates,
                            ' FechaUltimaLecturaFirme sorts after FechaUltimaLectura and so
                            ' overwrites it in FechaLectura.
                            CmdFA = New SqlCommand("Select Descripcion,valor from FicherosXMLDatos where empresa=@Empresa and EmpresaEmisora=@EmpresaEmisora and EmpresaDestino=@EmpresaDestino and Codigoproceso=@CodigoProceso and CodigoPaso=@CodigoPaso and CodigoSolicitud=@CodigoSolicitud and SecuenciaSolicitud=@SecuenciaSolicitud and codigocups=@CodigoCups and FechaSolicitud=@FechaSolicitud and version=@Version and (Descripcion='FechaAceptacion' or Descripcion='FechaUltimaLectura') ORDER BY DESCRIPCION", db)
                        Else
                            CmdFA = New SqlCommand("Select Descripcion,valor from FicherosXMLDatos where empresa=@Empresa and EmpresaEmisora=@EmpresaEmisora and EmpresaDestino=@EmpresaDestino and Codigoproceso=@CodigoProceso and CodigoPaso=@CodigoPaso and CodigoSolicitud=@CodigoSolicitud and SecuenciaSolicitud=@SecuenciaSolicitud and codigocups=@CodigoCups and FechaSolicitud=@FechaSolicitud and version=@Version and (Descripcion='FechaAceptacion' or Descripcion='FechaUltimaLecturaFirme' or Descripcion='FechaUltimaLectura') ORDER BY DESCRIPCION", db)
                        End If
                        CmdFA.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                        ' These parameters come from the step 02 record, not from the work row, so
                        ' the dates read belong to that step even when the work row carries a
                        ' different step code.
                        CmdFA.Parameters.AddWithValue("@EmpresaEmisora", dtC02(0)!EmpresaEmisora)
                        CmdFA.Parameters.AddWithValue("@EmpresaDestino", dtC02(0)!EmpresaDestino)
                        CmdFA.Parameters.AddWithValue("@CodigoProceso", dtC02(0)!CodigoProceso)
                        CmdFA.Parameters.AddWithValue("@CodigoPaso", dtC02(0)!CodigoPaso)
                        CmdFA.Parameters.AddWithValue("@CodigoSolicitud", dtC02(0)!CodigoSolicitud)
                        CmdFA.Parameters.AddWithValue("@SecuenciaSolicitud", dtC02(0)!SecuenciaSolicitud)
                        CmdFA.Parameters.AddWithValue("@CodigoCups", dtC02(0)!CodigoCUPS)
                        ' The step 02 request date is passed as dd/MM/yyyy text, the same way as
                        ' in the other lookups, so it has the same day-first and no-time
                        ' requirement.
                        CmdFA.Parameters.AddWithValue("@FechaSolicitud", Format(CDate(dtC02(0)!FechaSolicitud), "dd/MM/yyyy"))
                        CmdFA.Parameters.AddWithValue("@Version", dtC02(0)!Version)
                        Dim adCL As New SqlDataAdapter(CmdFA)
                        Dim dtC As New DataTable
                        ' dtC can hold one row per matching Descripcion, or several if a
                        ' description is repeated. All of them are processed in order.
                        adCL.Fill(dtC)
                        ' Each row overwrites the field it maps to, so when a description is
                        ' repeated the last valid row returned wins.
                        For Each rowc As DataRow In dtC.Rows
                            If Not IsDBNull(rowc!Valor) Then
                                ' Values that IsDate cannot read as a date under the current
                                ' culture are skipped, and the field keeps its earlier value or
                                ' NULL.
                                If IsDate(rowc!Valor) Then
                                    If rowc!Descripcion = "FechaUltimaLectura" Or rowc!Descripcion = "FechaUltimaLecturaFirme" Then
                                        Dim FechaLecturaPrevia As Object = row!FechaLectura
                                        ' The text value is stored into a datetime column of dt,
                                        ' so the Year checks that follow read it as a date.
                                        row!FechaLectura = rowc!Valor
                                        ' Years outside 1900 to 3000 are treated as no date, and the
                                        ' earlier reading, if any, is kept.
                                        If Year(row!FechaLectura) < 1900 Or Year(row!FechaLectura) > 3000 Then row!FechaLectura = FechaLecturaPrevia
                                    Else
                                        ' Unlike FechaLectura, an out-of-range acceptance date is
                                        ' not replaced by an earlier value. It is cleared to NULL.
                                        row!FechaAceptacion = rowc!Valor
                                        If Year(row!FechaAceptacion) < 1900 Or Year(row!FechaAceptacion) > 3000 Then row!FechaAceptacion = System.DBNull.Value
                                    End If
                                End If
                            End If
                        Next
                    End If


                    ' Steps are ordered by fechasolicitud and then CodigoPaso, so the last row is
                    ' the latest step. Requests with a 05 dated on or before @FechaFin were
                    ' already deleted, so a dated 05 seen here lies after @FechaFin. TM is then
                    ' measured up to that date instead of up to @FechaFin.
                    If dtp.Rows(dtp.Rows.Count - 1)!CodigoPaso = "05" Then
                        ' The Fecha of the last step is read. ORDER BY has no effect here because
                        ' only one Descripcion is requested, and only the first returned row is
                        ' used.
                        Dim Cmd05 As SqlCommand = New SqlCommand("Select valor from FicherosXMLDatos where empresa=@Empresa and EmpresaEmisora=@EmpresaEmisora and EmpresaDestino=@EmpresaDestino and Codigoproceso=@CodigoProceso and CodigoPaso=@CodigoPaso and CodigoSolicitud=@CodigoSolicitud and SecuenciaSolicitud=@SecuenciaSolicitud and codigocups=@CodigoCups and FechaSolicitud=@FechaSolicitud and version=@Version and (Descripcion='Fecha') ORDER BY DESCRIPCION", db)
                        Cmd05.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                        ' The key values come from the last step row in dtp, not from the work
                        ' row, because the 05 record has its own step code, sequence and date.
                        Cmd05.Parameters.AddWithValue("@EmpresaEmisora", dtp.Rows(dtp.Rows.Count - 1)!EmpresaEmisora)
                        Cmd05.Parameters.AddWithValue("@EmpresaDestino", dtp.Rows(dtp.Rows.Count - 1)!EmpresaDestino)
                        Cmd05.Parameters.AddWithValue("@CodigoProceso", dtp.Rows(dtp.Rows.Count - 1)!CodigoProceso)
                        Cmd05.Parameters.AddWithValue("@CodigoPaso", dtp.Rows(dtp.Rows.Count - 1)!CodigoPaso)
                        Cmd05.Parameters.AddWithValue("@CodigoSolicitud", dtp.Rows(dtp.Rows.Count - 1)!CodigoSolicitud)
                        Cmd05.Parameters.AddWithValue("@SecuenciaSolicitud", dtp.Rows(dtp.Rows.Count - 1)!SecuenciaSolicitud)
                        Cmd05.Parameters.AddWithValue("@CodigoCups", dtp.Rows(dtp.Rows.Count - 1)!CodigoCUPS)
                        Cmd05.Parameters.AddWithValue("@FechaSolicitud", Format(CDate(dtp.Rows(dtp.Rows.Count - 1)!FechaSolicitud), "dd/MM/yyyy"))
                        Cmd05.Parameters.AddWithValue("@Version", dtp.Rows(dtp.Rows.Count - 1)!Version)
                        Dim adCL As New SqlDataAdapter(Cmd05)
                        Dim dtC05 As New DataTable
                        ' dtC05 is separate from dtC, so the step 02 dates read earlier stay in
                        ' row.
                        adCL.Fill(dtC05)
                        ' If step 05 has no Fecha row, or a null or unreadable one, TM and
                        ' DiasPlazo keep their defaults and da.Update is not called for this row.
                        ' Any date changes made above are written only by a later da.Update in the
                        ' loop.
                        If dtC05.Rows.Count <> 0 Then
                            If Not IsDBNull(dtC05.Rows(0)!Valor) Then
                                If IsDate(dtC05.Rows(0)!Valor) Then
                                    If LecturaFirme Then
                                        ' A firm-reading request whose reading date is missing, or
                                        ' was nulled as out of range, falls to the 15-day term.
                                        If Not IsDBNull(row!FechaLectura) Then
                                            ' The power lookup joins the work table back to
                                            ' FicherosXMLControlSolicitud and Abonados on the full
                                            ' key. The left joins to the history and province
                                            ' tables do not change Potencia, but they can return
                                            ' several rows, and only the first is read.
                                            Dim cmdPot As New SqlCommand("Select Abonados.codabonado,isnull(Abonados.pckw_ab,0) as Potencia  from " & cadenaTemp & " inner join FicherosXMLControlSolicitud on " & cadenaTemp & ".empresa=FicherosXMLControlSolicitud.empresa and " & cadenaTemp & ".Empresaemisora=FicherosXMLControlSolicitud.empresaemisora and " & cadenaTemp & ".empresadestino=FicherosXMLControlSolicitud.empresadestino and " & cadenaTemp & ".codigoproceso=FicherosXMLControlSolicitud.codigoproceso and " & cadenaTemp & ".codigopaso=FicherosXMLControlSolicitud.codigopaso and " & cadenaTemp & ".codigosolicitud=FicherosXMLControlSolicitud.codigosolicitud and " & cadenaTemp & ".secuenciasolicitud=FicherosXMLControlSolicitud.secuenciasolicitud and " & cadenaTemp & ".codigocups=FicherosXMLControlSolicitud.codigocups and " & cadenaTemp & ".fechasolicitud=FicherosXMLControlSolicitud.fechasolicitud and " & cadenaTemp & ".version=FicherosXMLControlSolicitud.version left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] where " & cadenaTemp & ".empresa=@Empresa and " & cadenaTemp & ".empresaemisora=@EmpresaEmisora and " & cadenaTemp & ".EmpresaDestino=@EmpresaDestino and " & cadenaTemp & ".CodigoProceso=@CodigoProceso and " & cadenaTemp & ".CodigoPaso=@CodigoPaso and " & cadenaTemp & ".CodigoSolicitud=@CodigoSolicitud and " & cadenaTemp & ".SecuenciaSolicitud=@SecuenciaSolicitud and " & cadenaTemp & ".CodigoCups=@CodigoCups and " & cadenaTemp & ".FechaSolicitud=@FechaSolicitud and " & cadenaTemp & ".version=@Version", db)
                                            cmdPot.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                                            cmdPot.Parameters.AddWithValue("@EmpresaEmisora", row!EmpresaEmisora)
                                            cmdPot.Parameters.AddWithValue("@EmpresaDestino", row!EmpresaDestino)
                                            cmdPot.Parameters.AddWithValue("@CodigoProceso", row!CodigoProceso)
                                            cmdPot.Parameters.AddWithValue("@CodigoPaso", row!CodigoPaso)
                                            cmdPot.Parameters.AddWithValue("@CodigoSolicitud", row!CodigoSolicitud)
                                            cmdPot.Parameters.AddWithValue("@SecuenciaSolicitud", row!SecuenciaSolicitud)
                                            ' The work row's own key is used here, since the query
                                            ' filters the work table itself rather than the step
                                            ' records.
                                            cmdPot.Parameters.AddWithValue("@CodigoCups", row!CodigoCups)
                                            cmdPot.Parameters.AddWithValue("@FechaSolicitud", Format(CDate(row!FechaSolicitud), "dd/MM/yyyy"))
                                            cmdPot.Parameters.AddWithValue("@Version", row!Version)

                                            Dim dP As New SqlDataAdapter(cmdPot)
                                            Dim dtPot As New DataTable
                                            dP.Fill(dtPot)
                                            ' When the lookup returns nothing, DiasPlazo keeps the
                                            ' value it already has, 15 from the defaults, and TM
                                            ' is still set from the 05 date.
                                            If dtPot.Rows.Count <> 0 Then
                                                ' The test here is <= 15, as TipoCliente in the
                                                ' final query, so a type 5 point gets 62 days. A
                                                ' request with no matching subscriber still returns
                                                ' a row with Potencia 0, so it gets 62 days.
                                                If dtPot.Rows(0)!Potencia <= 15 Then
                                                    ' For example, a point with Potencia exactly 15 gets
                                                    ' 62 days.
                                                    row!DiasPlazo = 62
                                                Else
                                                    ' For example, a point with Potencia above 15 gets
                                                    ' 31 days. A 05 dated 40 days after the request then
                                                    ' gives TM 40, so 31 - 40 is not positive, 40 - 31 =
                                                    ' 9 ≤ 15, and Retraso is 2.
                                                    row!DiasPlazo = 31
                                                End If
                                            End If
                                            ' Math.Abs makes TM positive even if the 05 date comes
                                            ' before the request date. For example, a 05 dated 50
                                            ' days after the request on a 10 kW point gives TM 50
                                            ' and DiasPlazo 62, so Retraso 1.
                                            row!TM = Math.Abs(DateDiff("d", row!FechaSolicitud, dtC05.Rows(0)!Valor))
                                        ElseIf Not IsDBNull(row!FechaSolicitud) Then
                                            ' A firm-reading request with no usable reading date
                                            ' is measured the same way but kept at 15 days. For
                                            ' example, a 05 dated 19 days after the request gives
                                            ' TM 19, and 19 - 15 = 4, so Retraso is 2.
                                            row!TM = Math.Abs(DateDiff("d", row!FechaSolicitud, dtC05.Rows(0)!Valor))
                                            ' This assignment also resets any DiasPlazo set
                                            ' earlier for this row, since only this branch runs
                                            ' for it.
                                            row!DiasPlazo = 15
                                        End If
                                    Else
                                        ' A null request date leaves TM 0 and DiasPlazo 15, which
                                        ' reports the request as on time.
                                        If Not IsDBNull(row!FechaSolicitud) Then
                                            ' DateDiff counts calendar-day boundaries from the
                                            ' request date to the 05 date, and Math.Abs drops the
                                            ' sign.
                                            row!TM = Math.Abs(DateDiff("d", row!FechaSolicitud, dtC05.Rows(0)!Valor))
                                            row!DiasPlazo = 15
                                        End If
                                    End If

                                    ' Each call writes every row of dt changed so far, so earlier
                                    ' rows are saved again only if they are still marked modified.
                                    da.Update(dt)
                                End If
                            End If
                        End If
                    Else
                        ' This branch runs when the latest step is anything other than 05, so the
                        ' request is still open at the cut-off. It has the same term rules as the
                        ' 05 branch.
                        If LecturaFirme Then
                            If Not IsDBNull(row!FechaLectura) Then
                                ' This is the same power lookup as in the 05 branch, with the same
                                ' key parameters and the same first-row rule.
                                Dim cmdPot As New SqlCommand("Select Abonados.codabonado,isnull(Abonados.pckw_ab,0) as Potencia  from " & cadenaTemp & " inner join FicherosXMLControlSolicitud on " & cadenaTemp & ".empresa=FicherosXMLControlSolicitud.empresa and " & cadenaTemp & ".Empresaemisora=FicherosXMLControlSolicitud.empresaemisora and " & cadenaTemp & ".empresadestino=FicherosXMLControlSolicitud.empresadestino and " & cadenaTemp & ".codigoproceso=FicherosXMLControlSolicitud.codigoproceso and " & cadenaTemp & ".codigopaso=FicherosXMLControlSolicitud.codigopaso and " & cadenaTemp & ".codigosolicitud=FicherosXMLControlSolicitud.codigosolicitud and " & cadenaTemp & ".secuenciasolicitud=FicherosXMLControlSolicitud.secuenciasolicitud and " & cadenaTemp & ".codigocups=FicherosXMLControlSolicitud.codigocups and " & cadenaTemp & ".fechasolicitud=FicherosXMLControlSolicitud.fechasolicitud and " & cadenaTemp & ".version=FicherosXMLControlSolicitud.version left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] where " & cadenaTemp & ".empresa=@Empresa and " & cadenaTemp & ".empresaemisora=@EmpresaEmisora and " & cadenaTemp & ".EmpresaDestino=@EmpresaDestino and " & cadenaTemp & ".CodigoProceso=@CodigoProceso and " & cadenaTemp & ".CodigoPaso=@CodigoPaso and " & cadenaTemp & ".CodigoSolicitud=@CodigoSolicitud and " & cadenaTemp & ".SecuenciaSolicitud=@SecuenciaSolicitud and " & cadenaTemp & ".CodigoCups=@CodigoCups and " & cadenaTemp & ".FechaSolicitud=@FechaSolicitud and " & cadenaTemp & ".version=@Version", db)
                                cmdPot.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                                cmdPot.Parameters.AddWithValue("@EmpresaEmisora", row!EmpresaEmisora)
                                cmdPot.Parameters.AddWithValue("@EmpresaDestino", row!EmpresaDestino)
                                cmdPot.Parameters.AddWithValue("@CodigoProceso", row!CodigoProceso)
                                cmdPot.Parameters.AddWithValue("@CodigoPaso", row!CodigoPaso)
                                cmdPot.Parameters.AddWithValue("@CodigoSolicitud", row!CodigoSolicitud)
                                cmdPot.Parameters.AddWithValue("@SecuenciaSolicitud", row!SecuenciaSolicitud)
                                cmdPot.Parameters.AddWithValue("@CodigoCups", row!CodigoCups)
                                ' The request date is sent as dd/MM/yyyy text here too.
                                cmdPot.Parameters.AddWithValue("@FechaSolicitud", Format(CDate(row!FechaSolicitud), "dd/MM/yyyy"))
                                cmdPot.Parameters.AddWithValue("@Version", row!Version)

                                Dim dP As New SqlDataAdapter(cmdPot)
                                Dim dtPot As New DataTable
                                dP.Fill(dtPot)
                                ' As in the 05 branch, a lookup with no rows leaves DiasPlazo at
                                ' its current value.
                                If dtPot.Rows.Count <> 0 Then
                                    If dtPot.Rows(0)!Potencia <= 15 Then
                                        ' Power up to 15 gives 62 days. For example, TM 70 then
                                        ' gives 70 - 62 = 8 ≤ 15, so Retraso is 2.
                                        row!DiasPlazo = 62
                                    Else
                                        ' Power above 15 gives 31 days. For example, TM 50 then
                                        ' gives 50 - 31 = 19 > 15, so Retraso is 3.
                                        row!DiasPlazo = 31
                                    End If
                                End If
                                ' For a request that is still open, TM counts days up to the
                                ' cut-off fechaFin. For example, a request made 40 days before it
                                ' with a 15-day term gets Retraso 3.
                                row!TM = Math.Abs(DateDiff("d", row!FechaSolicitud, Format(CDate(fechaFin), "dd/MM/yyyy")))
                            ElseIf Not IsDBNull(row!FechaSolicitud) Then
                                ' fechaFin is turned into a date with CDate, formatted as
                                ' dd/MM/yyyy text and converted back by DateDiff, so it must be
                                ' readable as a date under the current culture.
                                row!TM = Math.Abs(DateDiff("d", row!FechaSolicitud, Format(CDate(fechaFin), "dd/MM/yyyy")))
                                ' A firm-reading request without a reading date uses the 15-day
                                ' term, the same as a request that is not firm.
                                row!DiasPlazo = 15
                            End If
                        Else
                            If Not IsDBNull(row!FechaSolicitud) Then
                                ' A non-firm open request gets 15 days. For example, TM 12 gives
                                ' 15 - 12 = 3 > 0, so Retraso is 1.
                                row!TM = Math.Abs(DateDiff("d", row!FechaSolicitud, Format(CDate(fechaFin), "dd/MM/yyyy")))
                                row!DiasPlazo = 15
                            End If
                        End If
                        ' This branch calls da.Update even when nothing was changed for this row,
                        ' which also writes any rows still pending from earlier iterations.
                        da.Update(dt)
                    End If
                End If
            Next
            ' Retraso is 1 while DiasPlazo - TM > 0, 2 up to 15 days over the term, and 3 beyond
            ' that. For example, with DiasPlazo 15: TM 10 gives 1, TM 15 or 30 gives 2, and TM 31
            ' gives 3. TipoCliente bands contracted power as <=15 → 5, <=50 → 4, <=450 → 3,
            ' <=10000 → 2, else 1, and a missing power counts as 0, so type 5. C1 and C2 are
            ' merged into 'C'. TotalSolicitudes counts distinct request keys so that extra join
            ' rows, such as several history rows, are not counted twice. No company filter is
            ' needed because the temp table holds only @Empresa rows.
            Dim cmdT As New SqlCommand("Select " & CampoProvincia & " as ProvinciaSum,TablaProvincias.[prov-nom],ISNULL(EmpresasDistribuidoras.Entidad,'') as Entidad,FicherosXMLControlSolicitud.EmpresaEmisora,ISNULL(Comercializadoras.Entidad,'') as EntidadEntrante,Comercializadoras.Nombre as NombreEmisora,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) as CodigoProceso, (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 else 1 end) end) end) end) as TipoCliente,TarifasPeajes.Texto as TextoTarifa,TarifasAccesoCNE.TarifaXML,count(distinct convert(nvarchar(10),ficherosxmlcontrolsolicitud.EMPRESA) + '-' + CONVERT(nvarchar(10),ficherosxmlcontrolsolicitud.empresaemisora) + '-' + CONVERT(nvarchar(10),ficherosxmlcontrolsolicitud.empresadestino) + '-' + (case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) + '-' + ficherosxmlcontrolsolicitud.codigopaso + '-' + ficherosxmlcontrolsolicitud.codigosolicitud + '-' + ficherosxmlcontrolsolicitud.secuenciasolicitud + '-' + ficherosxmlcontrolsolicitud.codigocups + '-' + convert(nvarchar(10),ficherosxmlcontrolsolicitud.fechasolicitud,103) + '-' + ficherosxmlcontrolsolicitud.[version]) as TotalSolicitudes, (case when " & cadenaTemp & ".diasplazo-" & cadenaTemp & ".tm > 0 then 1 else (case when " & cadenaTemp & ".tm-" & cadenaTemp & ".diasplazo <= 15 then 2 else 3 end ) end) as Retraso,sum(" & cadenaTemp & ".tm) as TM from " & cadenaTemp & " inner join FicherosXMLControlSolicitud on " & cadenaTemp & ".empresa=FicherosXMLControlSolicitud.empresa and " & cadenaTemp & ".Empresaemisora=FicherosXMLControlSolicitud.empresaemisora and " & cadenaTemp & ".empresadestino=FicherosXMLControlSolicitud.empresadestino and " & cadenaTemp & ".codigoproceso=FicherosXMLControlSolicitud.codigoproceso and " & cadenaTemp & ".codigopaso=FicherosXMLControlSolicitud.codigopaso and " & cadenaTemp & ".codigosolicitud=FicherosXMLControlSolicitud.codigosolicitud and " & cadenaTemp & ".secuenciasolicitud=FicherosXMLControlSolicitud.secuenciasolicitud and " & cadenaTemp & ".codigocups=FicherosXMLControlSolicitud.codigocups and " & cadenaTemp & ".fechasolicitud=FicherosXMLControlSolicitud.fechasolicitud and " & cadenaTemp & ".version=FicherosXMLControlSolicitud.version left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo  left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo group by " & CampoProvincia & ",TablaProvincias.[prov-nom],ISNULL(EmpresasDistribuidoras.Entidad,''),FicherosXMLControlSolicitud.EmpresaEmisora,ISNULL(Comercializadoras.Entidad,''),Comercializadoras.Nombre,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end), (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 else 1 end) end) end) end),TarifasPeajes.TExto,TarifasAccesoCNE.TarifaXML,(case when " & cadenaTemp & ".diasplazo-" & cadenaTemp & ".tm > 0 then 1 else (case when " & cadenaTemp & ".tm-" & cadenaTemp & ".diasplazo <= 15 then 2 else 3 end ) end)  order by " & CampoProvincia & ",ISNULL(EmpresasDistribuidoras.Entidad,'')", db)
            ' CampoProvincia is inserted as text into both the SELECT list and the GROUP BY, so it
            ' must be a column expression that is valid against these joins.
            Dim daT As New SqlDataAdapter(cmdT)
            Dim dtT As New DataTable
            ' Each result row is one group: province, distributor, incoming retailer, merged
            ' process, point type, tariff and delay band, with its request count and summed TM.
            daT.Fill(dtT)
            ' The temp table is not dropped on this path; the next run drops it at the start.
            If dtT.Rows.Count = 0 Then
                ' An empty period writes no XML file.
                MsgBox("No hay Pendientes Activacion")
                Exit Sub
            End If


            ' The header fields are set once. The entries are then filled from the grouped rows.
            Dim mensaje As New MensajeSolicitudesRealizadas
            mensaje.Cabecera = New MensajeSolicitudesRealizadasCabecera
            ' The agent type and market type use fixed enum members for every file.
            mensaje.Cabecera.TipoAgente = MensajeSolicitudesRealizadasCabeceraTipoAgente.C
            ' CodigoAgente is taken from the form field Entidad, which also names the output file,
            ' so the header and the file name always agree.
            mensaje.Cabecera.CodigoAgente = Entidad
            ' Periodo is the year and month of fechaFin, parsed with the current culture.
            mensaje.Cabecera.Periodo = DateTime.Parse(fechaFin).ToString("yyyyMM")
            mensaje.Cabecera.TipoMercado = MensajeSolicitudesRealizadasCabeceraTipoMercado.E
            ' The list starts empty, and one entry is appended per grouped row.
            mensaje.SolicitudesRealizadas = New List(Of MensajeSolicitudesRealizadasDatosSolicitudes)

            ' Rows are read in the query order, by province and then distributor, so the entries
            ' follow that order in the file.
            For Each rowT As DataRow In dtT.Rows
                Dim solicitudes As New MensajeSolicitudesRealizadasDatosSolicitudes
                If Not IsDBNull(rowT!ProvinciaSum) Then
                    ' A province code is padded to five digits, so 8 becomes "00008". A null
                    ' province gives "00000".
                    solicitudes.Provincia = Format(rowT!ProvinciaSum, "00000")
                Else
                    solicitudes.Provincia = "00000"
                End If
                ' The distributor comes from ISNULL in the query, so a request with no matching
                ' distributor gives an empty string.
                solicitudes.Distribuidor = rowT!Entidad.ToString
                ' The incoming retailer is the emitter company code as text, not the
                ' Comercializadoras entity.
                solicitudes.Comer_entrante = rowT!EmpresaEmisora.ToString
                ' The outgoing retailer is "0" in every entry.
                solicitudes.Comer_saliente = "0"
                ' A3 is reported as C4, E1 as C6, and the merged C1/C2 group as C3.
                If rowT!CodigoProceso.ToString = "A3" Then
                    solicitudes.TipoCambio = "C4"
                ElseIf rowT!CodigoProceso.ToString = "E1" Then
                    solicitudes.TipoCambio = "C6"
                Else
                    solicitudes.TipoCambio = "C3"
                End If
                ' TipoPunto is the power band 1 to 5 from the query, written as text.
                solicitudes.TipoPunto = rowT!TipoCliente.ToString
                ' A missing tariff comes back as DBNull, whose ToString is an empty string.
                solicitudes.TarifaATR = rowT!TarifaXML.ToString
                Dim DetallePdtesActivacion As New MensajeSolicitudesRealizadasDatosSolicitudesDetallePdteActivacion
                ' Retraso 1, 2 and 3 map to TipoRetraso "00", "05" and "15".
                If rowT!Retraso = 1 Then
                    DetallePdtesActivacion.TipoRetraso = "00"
                ElseIf rowT!Retraso = 2 Then
                    DetallePdtesActivacion.TipoRetraso = "05"
                Else
                    DetallePdtesActivacion.TipoRetraso = "15"
                End If
                ' The request count is passed as text.
                DetallePdtesActivacion.NumSolicitudesPdteActivacion = rowT!TotalSolicitudes.ToString
                ' NumIncidencias is 0 in every detail.
                DetallePdtesActivacion.NumIncidencias = 0
                ' Each grouped row becomes its own entry with a single detail. Rows that differ
                ' only in Retraso therefore produce separate entries.
                solicitudes.DetallePdteActivacion = New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetallePdteActivacion)
                solicitudes.DetallePdteActivacion.Add(DetallePdtesActivacion)
                mensaje.SolicitudesRealizadas.Add(solicitudes)
            Next

            comand.CommandText = "Drop table " & cadenaTemp & ""
            ' The table is dropped before the file is written, so a failure while writing still
            ' leaves no work table behind.
            comand.ExecuteNonQuery()

            Dim titulo As String
            ' The file name is built from Entidad and the year and month of fechaFin. StreamWriter
            ' overwrites an existing file of the same name and throws if the FicherosOCSUM folder
            ' is missing.
            titulo = "SI_" & Entidad & "_E_" & DateTime.Parse(fechaFin).ToString("yyyyMM") & "_PendientesActivacion"
            ' The file goes in the FicherosOCSUM subfolder under the path returned by
            ' AppPath(True), with an .xml extension.
            Dim FicheroXML As String = AppPath(True) & "FicherosOCSUM\" & titulo & ".xml"

            ' StreamWriter writes UTF-8 without a byte-order mark, and the Using block closes the
            ' file even if Serialize throws.
            Using writer As StreamWriter = New StreamWriter(FicheroXML)
            Dim serializer As XmlSerializer = New XmlSerializer(mensaje.GetType)
            ' Serializing to a TextWriter makes the XML declaration name the writer's encoding.
            ' Element names and order come from the message classes, which this method only fills.
            serializer.Serialize(writer, mensaje)
            End Using


        Catch ex As Exception
            ' Any failure in the steps above is shown only as a message, and no file is written
            ' after it.
            MessageBox.Show(ex.Message)
        End Try

    End Sub

End Class

Imports C1.Win.C1TrueDBGrid
Imports System.IO
Imports System.Data.SqlClient
Imports ClosedXML
Imports ClosedXML.Excel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Newtonsoft.Json
Imports System.Security.Cryptography.X509Certificates
Imports CNMC2020
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Net.Mime.MediaTypeNames
Partial Public Class frmFormulariosOCSUM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the monthly XML of rejected requests: collects them into a per-company, per-user work
    ''' table, fills each row's reason, text and days taken (TM), then groups the rows and
    ''' serializes the result.
    ''' </summary>
    Public Sub CrearFicheroRechazadas()
        Try
            ' Despite its name, sql holds the work table name, not query text. Every later
            ' statement splices it in as a table name, as a column qualifier, and as the suffix of
            ' the PK_ constraint name.
            Dim sql As String
            ' One command object carries the initial drop, the three batches, the key and column
            ' changes, the TM reset, the adapter's SELECT and the final drop. Its timeout and its
            ' three parameters therefore apply to all of them.
            Dim comm As SqlCommand
            ' comm1 is created afresh for each work row, so its parameters never accumulate across
            ' rows.
            Dim comm1 As SqlCommand
            ' adap both loads the work table into tabla and later sends the edited rows back. It
            ' must stay paired with the same comm SELECT that the builder reads.
            Dim adap As SqlDataAdapter
            ' The builder is not read again after creation, but creating it against adap is what
            ' lets adap.Update issue UPDATE statements without an explicit UpdateCommand.
            Dim constructor As SqlCommandBuilder
            ' tabla is the in-memory copy of the work table. Reasons, texts and TM are set here
            ' first, then pushed to the server.
            Dim tabla As DataTable
            ' The work table name carries both the company and the user code, so two users of the
            ' same company, or one user in two companies, each get their own table.
            sql = "TmpRechazadas" & Trim(CodigoEmpresa) & Trim(CodigoUsuario)
            ' A table name cannot be passed as a SQL parameter, so it is concatenated into the
            ' statement text. Each statement below that names the work table does the same.
            comm = New SqlCommand("Drop table " & sql & "", db)
            ' Zero means no time limit. The setting stays on comm, so the long batch queries and
            ' adap.Fill below run without a timeout too.
            comm.CommandTimeout = 0
            ' Any error from the drop is swallowed, so a first run, with no table yet, carries on.
            ' Because the drop runs first, a table left behind by an earlier failed run is cleared
            ' here.
            Try
                ' On a first run, or after a run that already dropped the table, this throws and
                ' the empty Catch lets the method continue.
                comm.ExecuteNonQuery()
            Catch
            End Try
            ' These parameters stay on comm for every later statement that reuses it, including
            ' the three batches below.
            comm.Parameters.AddWithValue("@Empresa", CInt(CodigoEmpresa))
            ' 'between' is inclusive at both ends. A reply dated exactly on fechaIni or fechaFin
            ' is counted, and all three batches use the same bounds.
            comm.Parameters.AddWithValue("@FechaIni", fechaIni)
            ' These two values are form fields set elsewhere. Their type decides how SQL Server
            ' compares them with the datetime built from the message text in each batch.
            comm.Parameters.AddWithValue("@FechaFin", fechaFin)
            ' When NuevosFormatosXML() returns 0, the rejection date is read only from the 'Fecha'
            ' value. The other branch also accepts 'FechaRechazo'.
            If NuevosFormatosXML() = 0 Then
                ' SELECT INTO creates the work table from the first batch: step '02' messages of
                ' C1, C2, A3 and E1 whose date falls in the range and whose message also carries a
                ' 'CodigoMotivo' value. The date text is read as yyyy-mm-dd (characters 1-4, 6-7,
                ' 9-10) and rebuilt as dd/mm/yyyy, so convert(datetime) depends on the session
                ' reading day first. CUPS codes are compared on their first 20 characters only. An
                ' A3 request is dropped when the customer has a supply suspension that covers the
                ' request date: on or after its start, and with no end or on or before the end. A
                ' request with no matching customer is kept. DISTINCT folds the duplicates that
                ' several matching history rows would create. The IN key omits the CUPS and uses
                ' the request date in style 103 (dd/mm/yyyy).
                comm.CommandText = "Select distinct ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,ficherosxmlcontrolsolicitud.codigoproceso, " & "ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , " & "ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ," &
                                "ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version] into " & sql &
                                " from FicherosXMLControlSolicitud inner JOIN FicherosXMLControl as ControlA on FicherosXMLControlSolicitud.Empresa=ControlA.Empresa and " &
                                "FicherosXMLControlSolicitud.Codigoproceso=ControlA.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=ControlA.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(ControlA.CodigoCups,20) and " &
                                "FicherosXMLControlSolicitud.[version]=ControlA.[Version] inner join FicherosXMLDatos as DatosA on ControlA.empresa=DatosA.empresa and ControlA.codigoproceso=DatosA.codigoproceso and ControlA.codigopaso=DatosA.codigopaso and " &
                                "ControlA.codigosolicitud=DatosA.codigosolicitud and ControlA.secuenciasolicitud=DatosA.secuenciasolicitud and " &
                                "left(ControlA.codigocups,20)=left(DatosA.codigocups,20) and " & "ControlA.FechaSolicitud=DatosA.FechaSolicitud and " &
                                "ControlA.Version=DatosA.Version " &
                                " left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado" &
                                " left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso" &
                                " left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod]" &
                                " where FicherosXMLControlSolicitud.empresa=@Empresa" &
                                " and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' )" &
                        " and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro)))" &
                        " and ControlA.CodigoPaso='02' and convert(datetime,SUBSTRING(DatosA.valor,9,2) + '/' + SUBSTRING(DatosA.valor,6,2) + '/' + left(DatosA.valor,4)) between @FechaIni and  @FechaFin and DatosA.Descripcion='Fecha' and convert(nvarchar(10),DatosA.EmpresaEmisora) + '-' + convert(nvarchar(10),DatosA.EmpresaDestino) + '-' + DatosA.CodigoProceso + '-' + DatosA.CodigoPaso + '-' + Datosa.CodigoSolicitud + '-' + " &
                        "DatosA.SecuenciaSolicitud + '-' + convert(nvarchar(10),DatosA.FechaSolicitud,103) + '-' + DatosA.Version  in (Select convert(nvarchar(10),DatosM.EmpresaEmisora) + '-' + convert(nvarchar(10),DatosM.EmpresaDestino) + '-' + DatosM.CodigoProceso + '-' + DatosM.CodigoPaso + '-' + DatosM.CodigoSolicitud + '-' + " &
                        "DatosM.SecuenciaSolicitud + '-' + convert(nvarchar(10),DatosM.FechaSolicitud,103) + '-' + DatosM.Version from FicherosXMLControlSolicitud inner JOIN FicherosXMLControl as ControlM on FicherosXMLControlSolicitud.Empresa=ControlM.Empresa and FicherosXMLControlSolicitud.Codigoproceso=ControlM.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=ControlM.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(ControlM.CodigoCups,20) and " &
                        "FicherosXMLControlSolicitud.[version]=ControlM.[Version] inner join FicherosXMLDatos as DatosM on ControlM.empresa=DatosM.empresa and ControlM.codigoproceso=DatosM.codigoproceso and ControlM.codigopaso=DatosM.codigopaso and " &
                        "ControlM.codigosolicitud=DatosM.codigosolicitud and ControlM.secuenciasolicitud=DatosM.secuenciasolicitud and " &
                        "left(ControlM.codigocups,20)=left(DatosM.codigocups,20) and ControlM.FechaSolicitud=DatosM.FechaSolicitud and " &
                        "ControlM.Version=DatosM.Version " &
                        " where FicherosXMLControlSolicitud.empresa=@Empresa" &
                        " and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' )" &
                        " and ControlM.CodigoPaso='02' and DatosM.Descripcion='CodigoMotivo') "
            Else
                ' Same first batch, but the date may come from either 'FechaRechazo' or 'Fecha'.
                comm.CommandText = "Select distinct ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,ficherosxmlcontrolsolicitud.codigoproceso, " & "ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , " & "ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ," &
                                "ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version] into " & sql &
                                " from FicherosXMLControlSolicitud inner JOIN FicherosXMLControl as ControlA on FicherosXMLControlSolicitud.Empresa=ControlA.Empresa and " &
                                "FicherosXMLControlSolicitud.Codigoproceso=ControlA.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=ControlA.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(ControlA.CodigoCups,20) and " &
                                "FicherosXMLControlSolicitud.[version]=ControlA.[Version] inner join FicherosXMLDatos as DatosA on ControlA.empresa=DatosA.empresa and ControlA.codigoproceso=DatosA.codigoproceso and ControlA.codigopaso=DatosA.codigopaso and " &
                                "ControlA.codigosolicitud=DatosA.codigosolicitud and ControlA.secuenciasolicitud=DatosA.secuenciasolicitud and " &
                                "left(ControlA.codigocups,20)=left(DatosA.codigocups,20) and " & "ControlA.FechaSolicitud=DatosA.FechaSolicitud and " &
                                "ControlA.Version=DatosA.Version " &
                                " left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado" &
                                " left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso" &
                                " left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod]" &
                                " where FicherosXMLControlSolicitud.empresa=@Empresa" &
                                " and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' )" &
                        " and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro)))" &
                        " and ControlA.CodigoPaso='02' and convert(datetime,SUBSTRING(DatosA.valor,9,2) + '/' + SUBSTRING(DatosA.valor,6,2) + '/' + left(DatosA.valor,4)) between @FechaIni and  @FechaFin and (DatosA.Descripcion='FechaRechazo' or DatosA.Descripcion='Fecha') and convert(nvarchar(10),DatosA.EmpresaEmisora) + '-' + convert(nvarchar(10),DatosA.EmpresaDestino) + '-' + DatosA.CodigoProceso + '-' + DatosA.CodigoPaso + '-' + Datosa.CodigoSolicitud + '-' + " &
                        "DatosA.SecuenciaSolicitud + '-' + convert(nvarchar(10),DatosA.FechaSolicitud,103) + '-' + DatosA.Version  in (Select convert(nvarchar(10),DatosM.EmpresaEmisora) + '-' + convert(nvarchar(10),DatosM.EmpresaDestino) + '-' + DatosM.CodigoProceso + '-' + DatosM.CodigoPaso + '-' + DatosM.CodigoSolicitud + '-' + " &
                        "DatosM.SecuenciaSolicitud + '-' + convert(nvarchar(10),DatosM.FechaSolicitud,103) + '-' + DatosM.Version from FicherosXMLControlSolicitud inner JOIN FicherosXMLControl as ControlM on FicherosXMLControlSolicitud.Empresa=ControlM.Empresa and FicherosXMLControlSolicitud.Codigoproceso=ControlM.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=ControlM.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(ControlM.CodigoCups,20) and " &
                        "FicherosXMLControlSolicitud.[version]=ControlM.[Version] inner join FicherosXMLDatos as DatosM on ControlM.empresa=DatosM.empresa and ControlM.codigoproceso=DatosM.codigoproceso and ControlM.codigopaso=DatosM.codigopaso and " &
                        "ControlM.codigosolicitud=DatosM.codigosolicitud and ControlM.secuenciasolicitud=DatosM.secuenciasolicitud and " &
                        "left(ControlM.codigocups,20)=left(DatosM.codigocups,20) and ControlM.FechaSolicitud=DatosM.FechaSolicitud and " &
                        "ControlM.Version=DatosM.Version " &
                        " where FicherosXMLControlSolicitud.empresa=@Empresa" &
                        " and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' )" &
                        " and ControlM.CodigoPaso='02' and DatosM.Descripcion='CodigoMotivo') "
            End If

            ' SELECT INTO creates the table even when no row qualifies. The later ALTER, INSERT
            ' and UPDATE steps therefore always find it, and an empty result only shows up at the
            ' grouping query.
            comm.ExecuteNonQuery()
            ' The key covers every selected column, fechasolicitud and version included, so each
            ' request row is unique. SqlCommandBuilder, further down, needs this key to
            ' generate the UPDATE that writes the reasons back. This step must therefore come
            ' before that one.
            comm.CommandText = "ALTER TABLE " & sql & " ADD CONSTRAINT PK_" & sql & " PRIMARY KEY CLUSTERED " & "(Empresa, empresaemisora, empresadestino, codigoproceso, codigopaso, codigosolicitud," & "secuenciasolicitud, codigocups, fechasolicitud, [version]" &
                    ")"
            ' A clustered primary key needs every key column to be non-null and every row to be
            ' unique. DISTINCT in the first batch supplies the uniqueness. If any copied column
            ' allows nulls, this throws and the run ends in the outer handler. With the key in
            ' place, the two inserts below would fail on a repeated row, which is why each one
            ' pairs DISTINCT with its anti-join.
            comm.ExecuteNonQuery()
            ' NuevosFormatosXML() is called again at every branch point rather than stored once.
            ' Each batch, and each per-row read further down, follows whatever it returns at that
            ' moment.
            If NuevosFormatosXML() = 0 Then
                ' Second batch: rejections at later steps (A3 04/06, E1 04/08/10, C2 04, C1 and C2
                ' 08/10) dated in the range. No reason code is required here. The left join to the
                ' work table with "is null" adds only requests that the first batch did not
                ' already insert.
                comm.CommandText = "insert into " & sql & " Select distinct ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,FicherosXMLControlSolicitud.CodigoProceso, ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ," &
                        "ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version]" &
                        " from FicherosXMLControlSolicitud left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado" &
                        " left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso" &
                        " left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod]" &
                        " left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo " &
                        " inner JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and " &
                        "FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and " &
                        "FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] inner join FicherosXMLDatos on FicherosXMLDatos.empresa=FicherosXMLControl.empresa and FicherosXMLDatos.codigoproceso=FicherosXMLControl.codigoproceso and FicherosXMLDatos.codigopaso=ficherosxmlcontrol.codigopaso and " &
                        "FicherosXMLDatos.codigosolicitud=FicherosXMLControl.codigosolicitud and FicherosXMLDatos.secuenciasolicitud=ficherosxmlcontrol.secuenciasolicitud and " &
                        "left(FicherosXMLDatos.codigocups,20)=left(FicherosXMLControl.codigocups,20) and FicherosXMLDatos.FechaSolicitud=FicherosXMLControl.FechaSolicitud and " &
                        "FicherosXMLDatos.Version=FicherosXMLControl.Version " &
                        " left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo" &
                        " left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo" &
                        " left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo" &
                        " left join " & sql & " on ficherosxmlcontrolsolicitud.EMPRESA=" & sql & ".empresa and ficherosxmlcontrolsolicitud.empresaemisora=" & sql & ".empresaemisora and ficherosxmlcontrolsolicitud.empresadestino=" & sql & ".empresadestino and ficherosxmlcontrolsolicitud.codigoproceso=" & sql & ".codigoproceso and ficherosxmlcontrolsolicitud.codigopaso=" & sql & ".codigopaso and ficherosxmlcontrolsolicitud.codigosolicitud=" & sql & ".codigosolicitud and ficherosxmlcontrolsolicitud.secuenciasolicitud=" & sql & ".secuenciasolicitud and ficherosxmlcontrolsolicitud.codigocups=" & sql & ".codigocups  and ficherosxmlcontrolsolicitud.fechasolicitud=" & sql & ".fechasolicitud and ficherosxmlcontrolsolicitud.[version]=" & sql & ".version" &
                        " where " & sql & ".empresa is null and FicherosXMLControlSolicitud.empresa=@Empresa" &
                        " and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' )" &
                        " and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro)))" &
                        " and ( (FicherosXMLControl.CodigoProceso='A3' and FicherosXMLControl.CodigoPaso='04') or (FicherosXMLControl.CodigoProceso='A3' and FicherosXMLControl.CodigoPaso='06') or (FicherosXMLControl.CodigoProceso='E1' and FicherosXMLControl.CodigoPaso='04') or (FicherosXMLControl.CodigoProceso='E1' and FicherosXMLControl.CodigoPaso='08') or (FicherosXMLControl.CodigoProceso='E1' and FicherosXMLControl.CodigoPaso='10') or (FicherosXMLControl.CodigoProceso='C2' and FicherosXMLControl.CodigoPaso='04') or (FicherosXMLControl.CodigoProceso='C1' and FicherosXMLControl.CodigoPaso='08') or (FicherosXMLControl.CodigoProceso='C2' and FicherosXMLControl.CodigoPaso='08') or (FicherosXMLControl.CodigoProceso='C1' and FicherosXMLControl.CodigoPaso='10') or (FicherosXMLControl.CodigoProceso='C2' and FicherosXMLControl.CodigoPaso='10')) and convert(datetime,substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4)) between @FechaIni and  @FechaFin and (FicherosXMLDatos.Descripcion='Fecha' or FicherosXMLDatos.Descripcion='FechaRechazo' ) "
            Else
                ' Same second batch for the newer format. Both date descriptions are accepted in
                ' either branch of this step.
                comm.CommandText = "insert into " & sql & " Select distinct ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,FicherosXMLControlSolicitud.CodigoProceso, ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ," &
                        "ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version]" &
                        " from FicherosXMLControlSolicitud left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado" &
                        " left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso" &
                        " left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod]" &
                        " left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo " &
                        " inner JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and " &
                        "FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and " &
                        "FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] inner join FicherosXMLDatos on FicherosXMLDatos.empresa=FicherosXMLControl.empresa and FicherosXMLDatos.codigoproceso=FicherosXMLControl.codigoproceso and FicherosXMLDatos.codigopaso=ficherosxmlcontrol.codigopaso and " &
                        "FicherosXMLDatos.codigosolicitud=FicherosXMLControl.codigosolicitud and FicherosXMLDatos.secuenciasolicitud=ficherosxmlcontrol.secuenciasolicitud and " &
                        "left(FicherosXMLDatos.codigocups,20)=left(FicherosXMLControl.codigocups,20) and FicherosXMLDatos.FechaSolicitud=FicherosXMLControl.FechaSolicitud and " &
                        "FicherosXMLDatos.Version=FicherosXMLControl.Version " &
                        " left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo" &
                        " left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo" &
                        " left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo" &
                        " left join " & sql & " on ficherosxmlcontrolsolicitud.EMPRESA=" & sql & ".empresa and ficherosxmlcontrolsolicitud.empresaemisora=" & sql & ".empresaemisora and ficherosxmlcontrolsolicitud.empresadestino=" & sql & ".empresadestino and ficherosxmlcontrolsolicitud.codigoproceso=" & sql & ".codigoproceso and ficherosxmlcontrolsolicitud.codigopaso=" & sql & ".codigopaso and ficherosxmlcontrolsolicitud.codigosolicitud=" & sql & ".codigosolicitud and ficherosxmlcontrolsolicitud.secuenciasolicitud=" & sql & ".secuenciasolicitud and ficherosxmlcontrolsolicitud.codigocups=" & sql & ".codigocups  and ficherosxmlcontrolsolicitud.fechasolicitud=" & sql & ".fechasolicitud and ficherosxmlcontrolsolicitud.[version]=" & sql & ".version" &
                        " where " & sql & ".empresa is null and FicherosXMLControlSolicitud.empresa=@Empresa" &
                        " and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' )" &
                        " and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro)))" &
                        " and ( (FicherosXMLControl.CodigoProceso='A3' and FicherosXMLControl.CodigoPaso='04') or (FicherosXMLControl.CodigoProceso='A3' and FicherosXMLControl.CodigoPaso='06') or (FicherosXMLControl.CodigoProceso='E1' and FicherosXMLControl.CodigoPaso='04') or (FicherosXMLControl.CodigoProceso='E1' and FicherosXMLControl.CodigoPaso='08') or (FicherosXMLControl.CodigoProceso='E1' and FicherosXMLControl.CodigoPaso='10') or (FicherosXMLControl.CodigoProceso='C2' and FicherosXMLControl.CodigoPaso='04') or (FicherosXMLControl.CodigoProceso='C1' and FicherosXMLControl.CodigoPaso='08') or (FicherosXMLControl.CodigoProceso='C2' and FicherosXMLControl.CodigoPaso='08') or (FicherosXMLControl.CodigoProceso='C1' and FicherosXMLControl.CodigoPaso='10') or (FicherosXMLControl.CodigoProceso='C2' and FicherosXMLControl.CodigoPaso='10')) and convert(datetime,substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4)) between @FechaIni and  @FechaFin and (FicherosXMLDatos.Descripcion='FechaRechazo' or FicherosXMLDatos.Descripcion='Fecha' ) "
            End If
            ' Runs the second batch. Any row it adds is visible to the third batch's anti-join, so
            ' a request found here is never inserted twice.
            comm.ExecuteNonQuery()
            ' In the third batch, the IN key includes CodigoCups and CodigoPaso. A step 07, 09 or
            ' 11 message only qualifies when that same step, for that exact CUPS, carries a reason
            ' code.
            If NuevosFormatosXML() = 0 Then
                ' Third batch: steps A3 07, E1 09/11, and C1 and C2 09/11, dated by 'Fecha'. Each
                ' is kept only if the same message, now keyed with its CUPS as well, carries a
                ' 'CodigoMotivo'. The anti-join again skips rows already present.
                comm.CommandText = "insert into " & sql & " Select distinct ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,ficherosxmlcontrolsolicitud.codigoproceso, ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ," &
                        "ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version]" &
                        " from FicherosXMLControlSolicitud left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado" &
                        " left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso" &
                        " left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod]" &
                        " left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo " &
                        " inner JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and " &
                        "FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and " &
                        "FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] inner join FicherosXMLDatos on FicherosXMLDatos.empresa=FicherosXMLControl.empresa and FicherosXMLDatos.codigoproceso=FicherosXMLControl.codigoproceso and FicherosXMLDatos.codigopaso=ficherosxmlcontrol.codigopaso and " &
                        "FicherosXMLDatos.codigosolicitud=FicherosXMLControl.codigosolicitud and FicherosXMLDatos.secuenciasolicitud=ficherosxmlcontrol.secuenciasolicitud and " &
                        "left(FicherosXMLDatos.codigocups,20)=left(FicherosXMLControl.codigocups,20) and FicherosXMLDatos.FechaSolicitud=FicherosXMLControl.FechaSolicitud and " &
                        "FicherosXMLDatos.Version=FicherosXMLControl.Version " &
                        " left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo" &
                        " left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo" &
                        " left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo" &
                        " left join " & sql & " on ficherosxmlcontrolsolicitud.EMPRESA=" & sql & ".empresa and ficherosxmlcontrolsolicitud.empresaemisora=" & sql & ".empresaemisora and ficherosxmlcontrolsolicitud.empresadestino=" & sql & ".empresadestino and ficherosxmlcontrolsolicitud.codigoproceso=" & sql & ".codigoproceso and ficherosxmlcontrolsolicitud.codigopaso=" & sql & ".codigopaso and ficherosxmlcontrolsolicitud.codigosolicitud=" & sql & ".codigosolicitud and ficherosxmlcontrolsolicitud.secuenciasolicitud=" & sql & ".secuenciasolicitud and ficherosxmlcontrolsolicitud.codigocups=" & sql & ".codigocups  and ficherosxmlcontrolsolicitud.fechasolicitud=" & sql & ".fechasolicitud and ficherosxmlcontrolsolicitud.[version]=" & sql & ".version" &
                        " where " & sql & ".empresa is null and FicherosXMLControlSolicitud.empresa=@Empresa" &
                        " and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' )" &
                        " and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro)))" &
                        " and ((FicherosXMLControl.CodigoProceso='A3' and FicherosXMLControl.CodigoPaso='07') or (FicherosXMLControl.CodigoProceso='E1' and FicherosXMLControl.CodigoPaso='09') or (FicherosXMLControl.CodigoProceso='E1' and FicherosXMLControl.CodigoPaso='11') or (FicherosXMLControl.CodigoProceso='C1' and FicherosXMLControl.CodigoPaso='09') or (FicherosXMLControl.CodigoProceso='C2' and FicherosXMLControl.CodigoPaso='09') or (FicherosXMLControl.CodigoProceso='C1' and FicherosXMLControl.CodigoPaso='11') or (FicherosXMLControl.CodigoProceso='C2' and FicherosXMLControl.CodigoPaso='11')) and convert(datetime,substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4)) between @FechaIni and  @FechaFin and (FicherosXMLDatos.Descripcion='Fecha') and convert(nvarchar(10),FicherosXMLDatos.EmpresaEmisora) + '-' + convert(nvarchar(10),FicherosXMLDatos.EmpresaDestino) + '-' + FicherosXMLDatos.CodigoProceso + '-' + FicherosXMLDatos.CodigoPaso + '-' + FicherosXMLDatos.CodigoSolicitud + '-' + " &
                        "FicherosXMLDatos.SecuenciaSolicitud + '-' + FicherosXMLDatos.CodigoCups + '-' + convert(nvarchar(10),FicherosXMLDatos.FechaSolicitud,103) + '-' + FicherosXMLDatos.Version in (Select convert(nvarchar(10),DatosM.EmpresaEmisora) + '-' + convert(nvarchar(10),DatosM.EmpresaDestino) + '-' + DatosM.CodigoProceso + '-' + DatosM.CodigoPaso + '-' + DatosM.CodigoSolicitud + '-' + " &
                        "DatosM.SecuenciaSolicitud + '-' + DatosM.CodigoCups + '-' + convert(nvarchar(10),DatosM.FechaSolicitud,103) + '-' + DatosM.Version from FicherosXMLControlSolicitud inner JOIN FicherosXMLControl as ControlM on FicherosXMLControlSolicitud.Empresa=ControlM.Empresa and FicherosXMLControlSolicitud.Codigoproceso=ControlM.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=ControlM.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(ControlM.CodigoCups,20) and " &
                        "FicherosXMLControlSolicitud.[version]=ControlM.[Version] inner join FicherosXMLDatos as DatosM on ControlM.empresa=DatosM.empresa and ControlM.codigoproceso=DatosM.codigoproceso and ControlM.codigopaso=DatosM.codigopaso and " &
                        "ControlM.codigosolicitud=DatosM.codigosolicitud and ControlM.secuenciasolicitud=DatosM.secuenciasolicitud and " &
                        "left(ControlM.codigocups,20)=left(DatosM.codigocups,20) and ControlM.FechaSolicitud=DatosM.FechaSolicitud and " &
                        "ControlM.Version=DatosM.Version " &
                        " where FicherosXMLControlSolicitud.empresa=@Empresa" &
                        " and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' )" &
                        " and ((ControlM.CodigoProceso='A3' and ControlM.CodigoPaso='07') or (ControlM.CodigoProceso='E1' and ControlM.CodigoPaso='09') or (ControlM.CodigoProceso='E1' and ControlM.CodigoPaso='11') or (ControlM.codigopaso='02') or (ControlM.CodigoProceso='C1' and ControlM.CodigoPaso='09') or (ControlM.CodigoProceso='C2' and ControlM.CodigoPaso='09') or (ControlM.CodigoProceso='C1' and ControlM.CodigoPaso='11') or (ControlM.CodigoProceso='C2' and ControlM.CodigoPaso='11')) and DatosM.Descripcion='CodigoMotivo') "
            Else
                ' Same third batch for the newer format, with either 'FechaRechazo' or 'Fecha' as
                ' the date.
                comm.CommandText = "insert into " & sql & " Select distinct ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,ficherosxmlcontrolsolicitud.codigoproceso, ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ," &
                        "ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version]" &
                        " from FicherosXMLControlSolicitud left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado" &
                        " left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso" &
                        " left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod]" &
                        " left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo " &
                        " inner JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and " &
                        "FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and " &
                        "FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] inner join FicherosXMLDatos on FicherosXMLDatos.empresa=FicherosXMLControl.empresa and FicherosXMLDatos.codigoproceso=FicherosXMLControl.codigoproceso and FicherosXMLDatos.codigopaso=ficherosxmlcontrol.codigopaso and " &
                        "FicherosXMLDatos.codigosolicitud=FicherosXMLControl.codigosolicitud and FicherosXMLDatos.secuenciasolicitud=ficherosxmlcontrol.secuenciasolicitud and " &
                        "left(FicherosXMLDatos.codigocups,20)=left(FicherosXMLControl.codigocups,20) and FicherosXMLDatos.FechaSolicitud=FicherosXMLControl.FechaSolicitud and " &
                        "FicherosXMLDatos.Version=FicherosXMLControl.Version " &
                        " left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo" &
                        " left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo" &
                        " left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo" &
                        " left join " & sql & " on ficherosxmlcontrolsolicitud.EMPRESA=" & sql & ".empresa and ficherosxmlcontrolsolicitud.empresaemisora=" & sql & ".empresaemisora and ficherosxmlcontrolsolicitud.empresadestino=" & sql & ".empresadestino and ficherosxmlcontrolsolicitud.codigoproceso=" & sql & ".codigoproceso and ficherosxmlcontrolsolicitud.codigopaso=" & sql & ".codigopaso and ficherosxmlcontrolsolicitud.codigosolicitud=" & sql & ".codigosolicitud and ficherosxmlcontrolsolicitud.secuenciasolicitud=" & sql & ".secuenciasolicitud and ficherosxmlcontrolsolicitud.codigocups=" & sql & ".codigocups  and ficherosxmlcontrolsolicitud.fechasolicitud=" & sql & ".fechasolicitud and ficherosxmlcontrolsolicitud.[version]=" & sql & ".version" &
                        " where " & sql & ".empresa is null and FicherosXMLControlSolicitud.empresa=@Empresa" &
                        " and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' )" &
                        " and ((FicherosXMLControl.CodigoProceso='A3' and FicherosXMLControl.CodigoPaso='07') or (FicherosXMLControl.CodigoProceso='E1' and FicherosXMLControl.CodigoPaso='09') or (FicherosXMLControl.CodigoProceso='E1' and FicherosXMLControl.CodigoPaso='11') or (FicherosXMLControl.CodigoProceso='C1' and FicherosXMLControl.CodigoPaso='09') or (FicherosXMLControl.CodigoProceso='C2' and FicherosXMLControl.CodigoPaso='09') or (FicherosXMLControl.CodigoProceso='C1' and FicherosXMLControl.CodigoPaso='11') or (FicherosXMLControl.CodigoProceso='C2' and FicherosXMLControl.CodigoPaso='11')) and convert(datetime,substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4)) between @FechaIni and  @FechaFin and (FicherosXMLDatos.Descripcion='FechaRechazo' or FicherosXMLDatos.Descripcion='Fecha') and convert(nvarchar(10),FicherosXMLDatos.EmpresaEmisora) + '-' + convert(nvarchar(10),FicherosXMLDatos.EmpresaDestino) + '-' + FicherosXMLDatos.CodigoProceso + '-' + FicherosXMLDatos.CodigoPaso + '-' + FicherosXMLDatos.CodigoSolicitud + '-' + " &
                        "FicherosXMLDatos.SecuenciaSolicitud + '-' + FicherosXMLDatos.CodigoCups + '-' + convert(nvarchar(10),FicherosXMLDatos.FechaSolicitud,103) + '-' + FicherosXMLDatos.Version in (Select convert(nvarchar(10),DatosM.EmpresaEmisora) + '-' + convert(nvarchar(10),DatosM.EmpresaDestino) + '-' + DatosM.CodigoProceso + '-' + DatosM.CodigoPaso + '-' + DatosM.CodigoSolicitud + '-' + " &
                        "DatosM.SecuenciaSolicitud + '-' + DatosM.CodigoCups + '-' + convert(nvarchar(10),DatosM.FechaSolicitud,103) + '-' + DatosM.Version from FicherosXMLControlSolicitud inner JOIN FicherosXMLControl as ControlM on FicherosXMLControlSolicitud.Empresa=ControlM.Empresa and FicherosXMLControlSolicitud.Codigoproceso=ControlM.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=ControlM.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(ControlM.CodigoCups,20) and " &
                        "FicherosXMLControlSolicitud.[version]=ControlM.[Version] inner join FicherosXMLDatos as DatosM on ControlM.empresa=DatosM.empresa and ControlM.codigoproceso=DatosM.codigoproceso and ControlM.codigopaso=DatosM.codigopaso and " &
                        "ControlM.codigosolicitud=DatosM.codigosolicitud and ControlM.secuenciasolicitud=DatosM.secuenciasolicitud and " &
                        "left(ControlM.codigocups,20)=left(DatosM.codigocups,20) and ControlM.FechaSolicitud=DatosM.FechaSolicitud and " &
                        "ControlM.Version=DatosM.Version " &
                        " where FicherosXMLControlSolicitud.empresa=@Empresa" &
                        " and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' )" &
                        " and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro)))" &
                        " and ((ControlM.CodigoProceso='A3' and ControlM.CodigoPaso='07') or (ControlM.CodigoProceso='E1' and ControlM.CodigoPaso='09') or (ControlM.CodigoProceso='E1' and ControlM.CodigoPaso='11') or (ControlM.codigopaso='02') or (ControlM.CodigoProceso='C1' and ControlM.CodigoPaso='09') or (ControlM.CodigoProceso='C2' and ControlM.CodigoPaso='09') or (ControlM.CodigoProceso='C1' and ControlM.CodigoPaso='11') or (ControlM.CodigoProceso='C2' and ControlM.CodigoPaso='11')) and DatosM.Descripcion='CodigoMotivo') "
            End If

            ' None of the three inserts names target columns, and each supplies exactly ten
            ' values. They rely on the table holding only the ten key columns, so the extra
            ' columns are added only after this last insert. Adding them earlier would make the
            ' inserts fail on a column-count mismatch.
            comm.ExecuteNonQuery()
            ' The reason code holds at most 10 characters and the text at most 100. The text is
            ' cut to fit further down.
            comm.CommandText = "Alter table " & sql & " add CodigoMotivo nvarchar(10)"
            ' Adding a column does not fill it, so every existing row gets CodigoMotivo null until
            ' the per-row pass sets it.
            comm.ExecuteNonQuery()
            ' TextoMotivo is also null at first. A request whose messages carry no text keeps it
            ' null, and null is a grouping value of its own in the query below.
            comm.CommandText = "Alter table " & sql & " add TextoMotivo nvarchar(100)"
            comm.ExecuteNonQuery()
            ' TM is a float so the grouping query can sum it and the average can be taken from it.
            ' Like the other new columns, it starts null on every row.
            comm.CommandText = "Alter table " & sql & " add TM float"
            comm.ExecuteNonQuery()
            ' TM starts at 0, so a request with no usable date counts as 0 days and falls in the
            ' first delay band (5 days or fewer).
            comm.CommandText = "update " & sql & " set TM=0"
            ' Without this reset, a null TM would fail both "TM <= 5" and "TM <= 15" in the
            ' grouping query and land in band 3. It would also be skipped by sum while its request
            ' was still counted.
            comm.ExecuteNonQuery()
            ' The builder derives the UPDATE from this SELECT and the primary key. Only rows
            ' changed in tabla are sent back on Update.
            comm.CommandText = "Select * from " & sql & ""
            ' comm is still the adapter's SelectCommand and keeps its three unused parameters. The
            ' builder reads this exact text to learn the table and its key columns.
            adap = New SqlDataAdapter(comm)
            ' The builder generates UPDATE statements that locate each row by the primary key
            ' added earlier. Without that key it could not produce them, and adap.Update would
            ' throw.
            constructor = New SqlCommandBuilder(adap)
            tabla = New DataTable
            ' Loads every work row with its schema. This includes the three new columns, so the
            ' per-row pass can assign CodigoMotivo, TextoMotivo and TM.
            adap.Fill(tabla)
            ' The loop runs its body exactly once. Everything from the per-row pass through the
            ' file write sits inside it, and Exit Sub inside it leaves the whole method.
            For i = 1 To 1
                ' Only field values of each row change here, never the Rows collection itself.
                ' Editing while enumerating therefore does not disturb the For Each.
                For Each row As DataRow In tabla.Rows
                    ' Fetches every control message of the same request, matched by company,
                    ' process, request code, first 20 CUPS characters and version. It orders them
                    ' by request date, so the last row is the most recent message.
                    comm1 = New SqlCommand("Select Abonados.CodAbonado, Abonados.NombreAbonado, " &
                                           "isnull(DOMICILIOS.nombreCalle,'') + '  ' + (case convert(nvarchar(10),isnull(ABONADOS.NumDomicilio,'')) when 0 then '' else convert(nvarchar(10),isnull(ABONADOS.NumDomicilio,'')) End) + ' ' +  isnull(ABONADOS.extnumerodomici1,'') + ' ' +  isnull(ABONADOS.AmpExtension1,'') as Domicilio, " &
                                           "FicherosXMLControl.* " &
                                           "from (FicherosXMLControl left join Abonados on FicherosXMLControl.empresa=Abonados.empresa and FicherosXMLControl.CodigoCliente=Abonados.Codabonado) left join Domicilios on Abonados.empresa=Domicilios.empresa and Abonados.Ciudad=Domicilios.ciudad and Abonados.Domicilio=Domicilios.Codigo " &
                                           "where FicherosXMLControl.empresa=@Empresa and Codigoproceso=@CodigoProceso and CodigoSolicitud=@CodigoSolicitud and left(codigocups,20)=@CodigoCups and version=@Version order by fechasolicitud", db)
                    ' The lookup repeats the company filter as its own parameter, because comm1 is
                    ' a separate command from comm.
                    comm1.Parameters.AddWithValue("@Empresa", CInt(CodigoEmpresa))
                    ' Matching on the stored process code keeps C1 and C2 apart here, even though
                    ' the grouping query later merges them into 'C'.
                    comm1.Parameters.AddWithValue("@CodigoProceso", row.Item("CodigoProceso").ToString)
                    ' CodigoSolicitud is compared exactly, while the CUPS on the next parameters
                    ' is compared only on its first 20 characters.
                    comm1.Parameters.AddWithValue("@CodigoSolicitud", row.Item("CodigoSolicitud").ToString)
                    ' Substring(0, 20) throws if the stored CUPS is shorter than 20 characters.
                    ' The outer handler then shows the message and stops the whole run.
                    comm1.Parameters.AddWithValue("@CodigoCups", row("CodigoCUPS").ToString.Substring(0, 20))
                    ' Version narrows the match to messages of the same request version,
                    ' consistent with the joins that built the work table.
                    comm1.Parameters.AddWithValue("@Version", row.Item("Version").ToString)
                    Dim adap1 As SqlDataAdapter
                    Dim tabla1 As DataTable
                    adap1 = New SqlDataAdapter(comm1)
                    tabla1 = New DataTable
                    ' tabla1 holds every control message for the request, oldest first. Only the
                    ' key fields of its last row feed the detail query below.
                    adap1.Fill(tabla1)
                    ' A request with no control message keeps a null reason and TM 0.
                    If tabla1.Rows.Count <> 0 Then
                        Dim comm2 As SqlCommand
                        Dim adap2 As SqlDataAdapter
                        Dim tabla2 As DataTable
                        ' The older format reads the reason, 'Texto' and 'Fecha'. The newer one
                        ' also reads 'Comentarios' and 'FechaRechazo'.
                        If NuevosFormatosXML() = 0 Then
                            ' Every key column, including the full CUPS, is matched exactly. Only
                            ' reason code, text and date rows of the one most recent message are
                            ' returned.
                            comm2 = New SqlCommand("Select Descripcion,valor from FicherosXMLDatos where empresa=@Empresa and EmpresaEmisora=@EmpresaEmisora and EmpresaDestino=@EmpresaDestino and Codigoproceso=@CodigoProceso and CodigoPaso=@CodigoPaso and CodigoSolicitud=@CodigoSolicitud and SecuenciaSolicitud=@SecuenciaSolicitud and codigocups=@CodigoCups and FechaSolicitud=@FechaSolicitud and version=@Version and (Descripcion='CodigoMotivo' or Descripcion='Texto' or Descripcion='Fecha')", db)
                        Else
                            ' The newer format adds 'Comentarios' and 'FechaRechazo'. All five
                            ' descriptions feed the same three work-row columns below.
                            comm2 = New SqlCommand("Select Descripcion,valor from FicherosXMLDatos where empresa=@Empresa and EmpresaEmisora=@EmpresaEmisora and EmpresaDestino=@EmpresaDestino and Codigoproceso=@CodigoProceso and CodigoPaso=@CodigoPaso and CodigoSolicitud=@CodigoSolicitud and SecuenciaSolicitud=@SecuenciaSolicitud and codigocups=@CodigoCups and FechaSolicitud=@FechaSolicitud and version=@Version and (Descripcion='CodigoMotivo' or Descripcion='Comentarios' or Descripcion='FechaRechazo' or Descripcion='Texto' or Descripcion='Fecha')", db)
                        End If
                        ' The remaining parameters come from the latest control message rather
                        ' than the work row. The details read may therefore belong to a later step
                        ' than the one stored in the work table.
                        comm2.Parameters.AddWithValue("@Empresa", CInt(CodigoEmpresa))
                        ' Every key value comes from the last, most recent message. When two
                        ' messages share the same request date, which one is last depends on the
                        ' order the server returns.
                        comm2.Parameters.AddWithValue("@EmpresaEmisora", tabla1.Rows(tabla1.Rows.Count - 1).Item("EmpresaEmisora"))
                        ' Emitter and destination are copied as the column values themselves,
                        ' keeping their database type.
                        comm2.Parameters.AddWithValue("@EmpresaDestino", tabla1.Rows(tabla1.Rows.Count - 1).Item("EmpresaDestino"))
                        comm2.Parameters.AddWithValue("@CodigoProceso", tabla1.Rows(tabla1.Rows.Count - 1).Item("CodigoProceso").ToString)
                        comm2.Parameters.AddWithValue("@CodigoPaso", tabla1.Rows(tabla1.Rows.Count - 1).Item("CodigoPaso").ToString)
                        comm2.Parameters.AddWithValue("@CodigoSolicitud", tabla1.Rows(tabla1.Rows.Count - 1).Item("CodigoSolicitud").ToString)
                        comm2.Parameters.AddWithValue("@SecuenciaSolicitud", tabla1.Rows(tabla1.Rows.Count - 1).Item("SecuenciaSolicitud").ToString)
                        ' This is the message's full CUPS, not the 20-character prefix used to
                        ' find the message, so the detail rows must carry the identical code.
                        comm2.Parameters.AddWithValue("@CodigoCups", tabla1.Rows(tabla1.Rows.Count - 1).Item("CodigoCUPS").ToString)
                        ' The request date is passed as dd/MM/yyyy text, so the server has to read
                        ' it day first to match the datetime column.
                        comm2.Parameters.AddWithValue("@FechaSolicitud", Format(CDate(tabla1.Rows(tabla1.Rows.Count - 1).Item("FechaSolicitud")), "dd/MM/yyyy"))
                        ' CDate then Format drops any time of day. The comparison matches stored
                        ' request dates only when they hold no time part.
                        comm2.Parameters.AddWithValue("@Version", tabla1.Rows(tabla1.Rows.Count - 1).Item("Version").ToString)
                        adap2 = New SqlDataAdapter(comm2)
                        tabla2 = New DataTable
                        ' The query has no ORDER BY. When a description appears more than once,
                        ' which value is read last, and so kept, depends on the order the server
                        ' returns.
                        adap2.Fill(tabla2)

                        ' Each value found is applied to the work row in memory only. Nothing
                        ' reaches the database until adap.Update runs after this loop.
                        For Each row2 In tabla2.Rows
                            ' TM is the absolute number of days between the request date and the
                            ' reported date. For example, a request on day 3 rejected on day 10
                            ' gives 7. If both 'Fecha' and 'FechaRechazo' are present, whichever
                            ' row is read last sets TM.
                            If row2.Item("Descripcion") = "Fecha" Or row2.Item("Descripcion") = "FechaRechazo" Then
                                ' A null date leaves TM unchanged, either at 0 or at a value
                                ' already set by an earlier date row for the same request.
                                If Not IsDBNull(row2.Item("Valor")) Then
                                    ' A value that is not a valid date leaves TM as it was.
                                    If IsDate(row2.Item("Valor")) Then
                                        ' Here the text is converted by the .NET date parser in
                                        ' the current culture, unlike the SQL batches, which slice
                                        ' it by position. DateDiff counts calendar-day boundaries.
                                        ' Math.Abs keeps the value positive when the reported date
                                        ' precedes the request. For example, a reply two days
                                        ' before the request gives 2, not -2.
                                        row.Item("TM") = Math.Abs(DateDiff("d", row.Item("FechaSolicitud"), row2.Item("Valor")))
                                    End If
                                End If
                            ElseIf row2.Item("Descripcion") = "CodigoMotivo" Then
                                ' The reason code is copied exactly as it is. If the query returns
                                ' more than one code, the last one read stays.
                                row.Item("CodigoMotivo") = row2.Item("Valor")
                            Else
                                ' 'Texto' and, in the newer format, 'Comentarios' both land in
                                ' TextoMotivo, and the one read last wins. Text is cut to 100
                                ' characters to fit the column.
                                If Not IsDBNull(row2.Item("Valor")) Then
                                    If row2.Item("Valor").ToString.Length > 100 Then
                                        ' Substring keeps the first 100 characters. A
                                        ' 130-character comment is stored as its first 100.
                                        row.Item("TextoMotivo") = row2.Item("Valor").ToString.Substring(0, 100)
                                    Else
                                        ' Shorter texts, including an empty string, are stored
                                        ' unchanged. An empty text then groups separately from a
                                        ' null one.
                                        row.Item("TextoMotivo") = row2.Item("Valor").ToString()
                                    End If
                                End If
                            End If
                        Next
                        ' This writes the changed rows back after each request, so the grouping
                        ' query below sees the reasons and TM values filled so far.
                        adap.Update(tabla)
                    End If
                Next
                ' Groups the work rows by province, distributor, incoming retailer, process
                ' family, customer band, tariff, delay band, reason code and reason text. C1 and
                ' C2 both count as 'C'. The customer band comes from the contracted power: up to
                ' 15 is 5, up to 50 is 4, up to 450 is 3, up to 10000 is 2, and above that is 1.
                ' So 30 gives 4, and a missing power counts as 0, which gives 5. The delay band is
                ' 1 for TM up to 5, 2 up to 15, and 3 above 15, so TM 12 gives 2. TotalSolicitudes
                ' counts distinct requests, and TM is the sum of their days. The same code with
                ' different texts produces separate groups.
                Dim comma As New SqlCommand("Select " & CampoProvincia & " as ProvinciaSum,TablaProvincias.[prov-nom],ISNULL(EmpresasDistribuidoras.Entidad,'') as Entidad,FicherosXMLControlSolicitud.EmpresaEmisora,ISNULL(Comercializadoras.Entidad,'') as EntidadEntrante,Comercializadoras.Nombre as NombreEmisora,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) as CodigoProceso, (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 else 1 end) end) end) end) as TipoCliente,TarifasPeajes.Texto as TextoTarifa,TarifasAccesoCNE.TarifaXML,count(distinct convert(nvarchar(10),ficherosxmlcontrolsolicitud.EMPRESA) + '-' + CONVERT(nvarchar(10),ficherosxmlcontrolsolicitud.empresaemisora) + '-' + CONVERT(nvarchar(10),ficherosxmlcontrolsolicitud.empresadestino) + '-' + (case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) + '-' + ficherosxmlcontrolsolicitud.codigopaso + '-' + ficherosxmlcontrolsolicitud.codigosolicitud + '-' + ficherosxmlcontrolsolicitud.secuenciasolicitud + '-' + ficherosxmlcontrolsolicitud.codigocups + '-' + convert(nvarchar(10),ficherosxmlcontrolsolicitud.fechasolicitud,103) + '-' + ficherosxmlcontrolsolicitud.[version]) as TotalSolicitudes, (case when TM <= 5 then 1 else (case when TM <= 15 then 2 else 3 end ) end) as Retraso,sum(" & sql & ".tm) as TM," & sql & ".codigomotivo," & sql & ".textomotivo from " & sql & " inner join FicherosXMLControlSolicitud on " & sql & ".empresa=FicherosXMLControlSolicitud.empresa and " & sql & ".Empresaemisora=FicherosXMLControlSolicitud.empresaemisora and " & sql & ".empresadestino=FicherosXMLControlSolicitud.empresadestino and " & sql & ".codigoproceso=FicherosXMLControlSolicitud.codigoproceso and " & sql & ".codigopaso=FicherosXMLControlSolicitud.codigopaso and " & sql & ".codigosolicitud=FicherosXMLControlSolicitud.codigosolicitud and " & sql & ".secuenciasolicitud=FicherosXMLControlSolicitud.secuenciasolicitud and " & sql & ".codigocups=FicherosXMLControlSolicitud.codigocups and " & sql & ".fechasolicitud=FicherosXMLControlSolicitud.fechasolicitud and " & sql & ".version=FicherosXMLControlSolicitud.version" &
                            " left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado" &
                            " left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso" &
                            " left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod]" &
                            " left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo " &
                            " left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo" &
                            " left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo" &
                            " left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo" &
                            " group by " & CampoProvincia & ",TablaProvincias.[prov-nom],ISNULL(EmpresasDistribuidoras.Entidad,''),FicherosXMLControlSolicitud.EmpresaEmisora,ISNULL(Comercializadoras.Entidad,''),Comercializadoras.Nombre,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end), (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 else 1 end) end) end) end),TarifasPeajes.TExto,TarifasAccesoCNE.TarifaXML,(case when TM <= 5 then 1 else (case when TM <= 15 then 2 else 3 end ) end)," & sql & ".codigomotivo," & sql & ".textomotivo order by " & CampoProvincia & ",ISNULL(EmpresasDistribuidoras.Entidad,'')", db)
                ' The grouping query takes no parameters, so comma needs none. It reads the work
                ' table with the reasons and TM already written back by adap.Update.
                Dim adapaT As SqlDataAdapter
                Dim tablaT As DataTable
                adapaT = New SqlDataAdapter(comma)
                tablaT = New DataTable
                ' Each row of tablaT is one group and becomes one entry in the file. Its order, by
                ' province then distributor, is the order the entries are serialized.
                adapaT.Fill(tablaT)
                ' With no groups, the run ends here and the work table stays in place until the
                ' next run drops it at the start.
                If tablaT.Rows.Count = 0 Then
                    ' No file is written in this case. A file left from an earlier run for the
                    ' same period stays on disk untouched.
                    MsgBox("No hay Rechazos")
                    ' Leaving here skips the final drop as well as the file write.
                    Exit Sub
                End If
                ' Mensaje uses the same message type and header values as CrearFicheroPendientes.
                ' Only the detail list filled in each entry differs: DetalleRechazadas here
                ' instead of DetallePendientesRespuesta.
                Dim Mensaje As IxveVex.MensajeSolicitudesRealizadas
                Mensaje = New IxveVex.MensajeSolicitudesRealizadas
                Mensaje.Cabecera = New IxveVex.MensajeSolicitudesRealizadasCabecera()
                ' The agent type and market type are fixed enum members, so every file carries the
                ' same values in those two header fields.
                Mensaje.Cabecera.TipoAgente = IxveVex.MensajeSolicitudesRealizadasCabeceraTipoAgente.C
                ' Entidad is a form member. It also forms part of the file name below, so header
                ' and name always agree on the agent code.
                Mensaje.Cabecera.CodigoAgente = Entidad
                ' Periodo is the year and month of the end date, for example yyyyMM. Date.Parse
                ' reads fechaFin in the current culture.
                Mensaje.Cabecera.Periodo = Date.Parse(fechaFin).ToString("yyyyMM")
                Mensaje.Cabecera.TipoMercado = IxveVex.MensajeSolicitudesRealizadasCabeceraTipoMercado.E
                ' The list starts empty and receives one entry per grouped row. Since tablaT has
                ' at least one row at this point, the serialized list is never empty.
                Mensaje.SolicitudesRealizadas = New List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudes)
                Dim TMSol As IxveVex.MensajeSolicitudesRealizadasDatosSolicitudes
                ' Rows arrive already sorted by province and distributor. XmlSerializer writes
                ' list items in list order, so the file keeps that order.
                For Each row2 As DataRow In tablaT.Rows
                    TMSol = New IxveVex.MensajeSolicitudesRealizadasDatosSolicitudes
                    If Not IsDBNull(row2("ProvinciaSum")) Then
                        ' The province is padded to five digits, so 8 becomes "00008". A missing
                        ' province is sent as "00000".
                        TMSol.Provincia = Format(row2("ProvinciaSum"), "00000")
                    Else
                        ' Groups whose customer has no province record reach here with a null
                        ' ProvinciaSum from the left join.
                        TMSol.Provincia = "00000"
                    End If
                    ' Entidad is '' when no distributor matched, because the query wraps it in
                    ' ISNULL, so the element is written empty rather than omitted.
                    TMSol.Distribuidor = row2.Item("Entidad").ToString
                    ' This uses the raw emitting-company code from the request, not the
                    ' EntidadEntrante column the query also returns.
                    TMSol.Comer_entrante = row2.Item("EmpresaEmisora").ToString
                    ' The outgoing retailer is always sent as "0".
                    TMSol.Comer_saliente = "0"
                    ' A3 is reported as change type C4, E1 as C6, and the merged C1/C2 family as
                    ' C3.
                    If row2.Item("CodigoProceso").ToString = "A3" Then
                        TMSol.TipoCambio = "C4"
                    ElseIf row2.Item("CodigoProceso").ToString = "E1" Then
                        TMSol.TipoCambio = "C6"
                    Else
                        ' Every process other than A3 and E1 reaches this branch, because the
                        ' query already reduced C1 and C2 to 'C'.
                        TMSol.TipoCambio = "C3"
                    End If
                    ' TipoCliente is the customer band 1 to 5 from the query, written as its digit
                    ' text.
                    TMSol.TipoPunto = row2.Item("TipoCliente").ToString
                    ' When no tariff matched, TarifaXML is DBNull, and DBNull's ToString gives an
                    ' empty string, so an empty value is written.
                    TMSol.TarifaATR = row2.Item("TarifaXML").ToString
                    ' A new detail object per group keeps each entry's values separate. Reusing
                    ' one instance would make every entry share the last group's data.
                    Dim TMSolDat As New IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetalleRechazadas
                    ' Delay bands 1, 2 and 3 are written as "00", "05" and "15".
                    If row2("Retraso") = 1 Then
                        TMSolDat.TipoRetraso = "00"
                    ElseIf row2("Retraso") = 2 Then
                        TMSolDat.TipoRetraso = "05"
                    Else
                        TMSolDat.TipoRetraso = "15"
                    End If
                    ' The average is the total days divided by the number of requests, rounded by
                    ' RoundSys to 0 digits. For example, 40 days over 3 requests is 13.33 before
                    ' rounding. Band 1 always reports 0, and a zero count also reports 0 instead
                    ' of dividing.
                    If row2("TotalSolicitudes") <> 0 Then
                        If row2("Retraso") = 1 Then
                            ' Band 1 groups hold requests with TM of 5 days or fewer, including
                            ' those with no usable date at all, and report 0 whatever their sum.
                            TMSolDat.TMSolicitudesRechazadas = 0
                        Else
                            ' For bands 2 and 3 this is the group's summed TM over its request
                            ' count. For example, a band 3 group with TM 50 over 2 requests gives
                            ' 25.
                            TMSolDat.TMSolicitudesRechazadas = RoundSys(Math.Abs(row2("TM")) / row2("TotalSolicitudes"), 0)
                        End If
                    Else
                        ' TotalSolicitudes comes from count(distinct ...), which is at least 1 for
                        ' any group the query returns. This branch only guards the division.
                        TMSolDat.TMSolicitudesRechazadas = 0
                    End If
                    ' The count is written as text, taken directly from the query's
                    ' distinct-request total.
                    TMSolDat.NumSolicitudesRechazadas = row2("TotalSolicitudes").ToString
                    ' A group with no reason code has DBNull here, so an empty MotivoRechazo is
                    ' written.
                    TMSolDat.MotivoRechazo = row2("CodigoMotivo").ToString
                    ' Each grouped row becomes its own entry with exactly one detail. Rows that
                    ' share a province, distributor or tariff are not merged.
                    TMSol.DetalleRechazadas = New List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetalleRechazadas)
                    TMSol.DetalleRechazadas.Add(TMSolDat)
                    ' Entries are appended in tablaT order. No two groups are combined, even when
                    ' they differ only by reason text.
                    Mensaje.SolicitudesRealizadas.Add(TMSol)
                Next
                ' The work table is dropped only on this path. An exception or an empty result
                ' leaves it for the next run's initial drop.
                comm.CommandText = "Drop table " & sql & ""
                ' The table is dropped before the file is written. If the write then fails, the
                ' next run's initial drop simply finds no table and carries on.
                comm.ExecuteNonQuery()
                ' The file name follows SI_<Entidad>_E_<yyyyMM>_Rechazos.xml and uses the same
                ' period as the header.
                Dim nombre1 As String = "SI_" & Entidad & "_E_" & Date.Parse(fechaFin).ToString("yyyyMM") & "_Rechazos"
                ' AppPath(True) is joined directly to "FicherosOCSUM\", so whatever it returns
                ' must already end with a path separator.
                Dim ficherofinal1 As String = AppPath(True) & "FicherosOCSUM\" & nombre1 & ".xml"
                ' The FicherosOCSUM folder under AppPath must already exist. StreamWriter
                ' overwrites a file of the same name.
                Using objStreamWriter As New StreamWriter(ficherofinal1)
                ' The serializer is built from Mensaje's runtime type, so every nested list and
                ' enum it holds is included in the output.
                Dim x As New XmlSerializer(Mensaje.GetType)
                ' The StreamWriter uses its default UTF-8 encoding, and the serializer writes the
                ' XML declaration and default namespace declarations itself.
                x.Serialize(objStreamWriter, Mensaje)
                End Using
            Next
        Catch ex As Exception
            ' Any failure shows only its message. Nothing already written to the database is
            ' undone, and the work table may remain until the next run.
            MessageBox.Show(ex.Message)
        End Try
    End Sub
End Class

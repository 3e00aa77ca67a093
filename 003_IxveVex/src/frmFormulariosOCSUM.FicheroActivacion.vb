' Builds the monthly activations report for the company in CodigoEmpresa and writes it as an XML
' file. CrearFicheroActivacion first copies the requests activated between fechaIni and fechaFin
' into a temporary table, one per company and user. It then works out, for each request, the days
' it took (TM) and the allowed days (DiasPlazo), and saves them back through a command builder. A
' grouped query over that table then feeds one MensajeSolicitudesRealizadas message, which is
' serialised to disk. AgregarParametrosSolicitudXML fills the ten key parameters shared by the
' lookups, from whichever row identifies the request.
Imports System.IO
Imports System.Xml
Imports ClosedXML.Excel
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Data.OleDb


Partial Public Class frmFormulariosOCSUM
    Inherits Form

    ''' <summary>
    ''' Runs as one sequence on the open connection db, and every step depends on the one before.
    ''' The temp table must exist with its key and extra columns before the adapter is filled. Every
    ''' row must be updated before the summary query reads the table back. Any exception stops the
    ''' sequence and is reported by the outer handler.
    ''' </summary>
    Sub CrearFicheroActivacion()
        Try
            ' Building the name from the company and user codes gives each company and user pair
            ' its own scratch table, so different users do not overwrite each other's working
            ' data.
            Dim TablaTemporal As String = "TmpActiva" + Trim(CodigoEmpresa) + Trim(CodigoUsuario)

            ' Drops any table left by an earlier run that ended early. The empty Catch swallows
            ' the error raised when no such table exists, which is the normal case on a first run.
            Dim sqlinsert As SqlCommand = New SqlCommand("Drop table " + TablaTemporal + "", db)
            ' A timeout of zero lets every statement run through this command wait with no time
            ' limit, including the large SELECT INTO below.
            sqlinsert.CommandTimeout = 0
            Try
                sqlinsert.ExecuteNonQuery()
            Catch

            End Try

            ' Copies into the temp table one row per request key, for processes C1, C2, A3 and E1
            ' whose control row is at step 05, or step 07 for C2. The row is kept only if its
            ' Fecha or FechaActivacion value falls between @FechaIni and @FechaFin. A value laid
            ' out as YYYY-MM-DD is rebuilt as DD/MM/YYYY before being converted and compared. A3
            ' requests are left out when the request date falls inside the customer's supply
            ' suspension. FechaAcepta holds the largest rebuilt string in each group.
            sqlinsert.CommandText = "Select  ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,ficherosxmlcontrolsolicitud.codigoproceso, ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ,ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version],max(substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4)) as FechaAcepta into " + TablaTemporal + " from FicherosXMLControlSolicitud left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo  inner JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] inner join FicherosXMLDatos on FicherosXMLDatos.empresa=FicherosXMLControl.empresa and FicherosXMLDatos.codigoproceso=FicherosXMLControl.codigoproceso and FicherosXMLDatos.codigopaso=ficherosxmlcontrol.codigopaso and FicherosXMLDatos.codigosolicitud=FicherosXMLControl.codigosolicitud and FicherosXMLDatos.secuenciasolicitud=ficherosxmlcontrol.secuenciasolicitud and left(FicherosXMLDatos.codigocups,20)=left(FicherosXMLControl.codigocups,20) and FicherosXMLDatos.FechaSolicitud=FicherosXMLControl.FechaSolicitud and FicherosXMLDatos.Version=FicherosXMLControl.Version  left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo where FicherosXMLControlSolicitud.empresa=@Empresa and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro))) and (FicherosXMLControl.CodigoPaso='05' or (FicherosXMLControl.codigoproceso='C2' and FicherosXMLControl.CodigoPaso='07')) and convert(datetime,substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4)) between @FechaIni and  @FechaFin and (FicherosXMLDatos.Descripcion='Fecha' or FicherosXMLDatos.Descripcion='FechaActivacion') group by ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,ficherosxmlcontrolsolicitud.codigoproceso, ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ,ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version]"
            sqlinsert.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
            sqlinsert.Parameters.AddWithValue("@FechaIni", fechaIni)
            sqlinsert.Parameters.AddWithValue("@FechaFin", fechaFin)
            sqlinsert.ExecuteNonQuery()
            ' Clears the parameters so later statements on this same command do not carry
            ' @Empresa, @FechaIni and @FechaFin with them.
            sqlinsert.Parameters.Clear()

            ' SqlCommandBuilder can only generate the UPDATE used by sSQL.Update when the source
            ' table has a primary key. The key covers every grouping column, FechaSolicitud and
            ' Version included, so each grouped row is unique.
            sqlinsert.CommandText = "ALTER TABLE " + TablaTemporal + " ADD CONSTRAINT PK_" + TablaTemporal + " PRIMARY KEY CLUSTERED (Empresa, empresaemisora, empresadestino, codigoproceso, codigopaso, codigosolicitud,secuenciasolicitud, codigocups, fechasolicitud, [version])"
            sqlinsert.ExecuteNonQuery()

            ' These columns are added after the SELECT INTO because they are worked out per row in
            ' the loop below. Lectura is only ever set to "N" in this method.
            sqlinsert.CommandText = "Alter table " + TablaTemporal + " add FechaAceptacion datetime"
            sqlinsert.ExecuteNonQuery()
            sqlinsert.CommandText = "Alter table " + TablaTemporal + " add FechaLectura datetime"
            sqlinsert.ExecuteNonQuery()
            sqlinsert.CommandText = "Alter table " + TablaTemporal + " add TM float"
            sqlinsert.ExecuteNonQuery()
            sqlinsert.CommandText = "Alter table " + TablaTemporal + " add DiasPlazo int"
            sqlinsert.ExecuteNonQuery()
            sqlinsert.CommandText = "Alter table " + TablaTemporal + " add Lectura nvarchar(1)"
            sqlinsert.ExecuteNonQuery()
            ' Defaults that stay in force for any row the loop does not update. With TM 0 and
            ' DiasPlazo 15, the summary computes 15 - 0 > 0, so such a row counts as Retraso 1, on
            ' time.
            sqlinsert.CommandText = "update " + TablaTemporal + " set TM=0"
            sqlinsert.ExecuteNonQuery()
            sqlinsert.CommandText = "update " + TablaTemporal + " set DiasPlazo=15"
            sqlinsert.ExecuteNonQuery()

            ' sqlinsert now becomes the adapter's SelectCommand, and the command builder derives
            ' its UPDATE from this SELECT against the keyed temp table.
            sqlinsert.CommandText = "Select * from " + TablaTemporal + ""
            Dim sSQL As SqlDataAdapter = New SqlDataAdapter(sqlinsert)
            Dim ConstructorComandos As SqlCommandBuilder = New SqlCommandBuilder(sSQL)
            Dim TablaDatos As DataTable = New DataTable

            sSQL.Fill(TablaDatos)
            ' Only in-memory values change inside the loop. The database copy changes only when
            ' sSQL.Update runs further down.
            For Each row As DataRow In TablaDatos.Rows
                Dim LecturaFirme As Boolean = False
                row("Lectura") = "N"
                ' Looks up the request's activation indicator. Only the first returned row is
                ' read, and a value of "S" or "L" marks it as a firm-reading activation. If there
                ' is no row, or the value is null, LecturaFirme stays False.
                Dim sqlDato As SqlCommand = New SqlCommand("Select Valor from FicherosXMLDatosSolicitud where empresa=@Empresa and EmpresaEmisora=@EmpresaEmisora and EmpresaDestino=@EmpresaDestino and Codigoproceso=@CodigoProceso and CodigoPaso=@CodigoPaso and CodigoSolicitud=@CodigoSolicitud and SecuenciaSolicitud=@SecuenciaSolicitud and codigocups=@CodigoCups and FechaSolicitud=@FechaSolicitud and version=@Version  and (Descripcion='IndActivacionLectura' or Descripcion='IndActivacion') ", db)
                AgregarParametrosSolicitudXML(sqlDato, row)
                Dim SConsultaDato As SqlDataAdapter = New SqlDataAdapter(sqlDato)
                Dim DatosConsultaDato As DataTable = New DataTable
                SConsultaDato.Fill(DatosConsultaDato)
                If DatosConsultaDato.Rows.Count <> 0 Then
                    If Not IsDBNull(DatosConsultaDato.Rows(0)("Valor")) Then
                        If DatosConsultaDato.Rows(0)("Valor") = "S" Or DatosConsultaDato.Rows(0)("Valor") = "L" Then
                            LecturaFirme = True
                        End If

                    End If
                End If

                ' Loads every control row of the same process, request, version and first 20 CUPS
                ' characters. Ordering by request date and step puts the latest step last, and the
                ' Fecha lookup below relies on that.
                sqlDato = New SqlCommand("Select Abonados.CodAbonado, Abonados.NombreAbonado, isnull(DOMICILIOS.nombreCalle,'') + '  ' + (case convert(nvarchar(10),isnull(ABONADOS.NumDomicilio,'')) when 0 then '' else convert(nvarchar(10),isnull(ABONADOS.NumDomicilio,'')) End) + ' ' +  isnull(ABONADOS.extnumerodomici1,'') + ' ' +  isnull(ABONADOS.AmpExtension1,'') as Domicilio, FicherosXMLControl.* from (FicherosXMLControl left join Abonados on FicherosXMLControl.empresa=Abonados.empresa and FicherosXMLControl.CodigoCliente=Abonados.Codabonado) left join Domicilios on Abonados.empresa=Domicilios.empresa and Abonados.Ciudad=Domicilios.ciudad and Abonados.Domicilio=Domicilios.Codigo where FicherosXMLControl.empresa=@Empresa and Codigoproceso=@CodigoProceso and CodigoSolicitud=@CodigoSolicitud and left(codigocups,20)=@CodigoCups20 and version=@Version order by fechasolicitud,CodigoPaso ", db)
                sqlDato.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                sqlDato.Parameters.AddWithValue("@CodigoProceso", row("CodigoProceso"))
                sqlDato.Parameters.AddWithValue("@CodigoSolicitud", row("CodigoSolicitud"))
                ' Substring(0, 20) raises an exception for a CUPS shorter than 20 characters, and
                ' the outer handler then ends the whole run.
                sqlDato.Parameters.AddWithValue("@CodigoCups20", row("CodigoCUPS").ToString.Substring(0, 20))
                sqlDato.Parameters.AddWithValue("@Version", row("Version"))
                SConsultaDato = New SqlDataAdapter(sqlDato)
                DatosConsultaDato = New DataTable
                SConsultaDato.Fill(DatosConsultaDato)
                If DatosConsultaDato.Rows.Count <> 0 Then
                    ' Only step 02 of the request carries the acceptance and last-reading dates.
                    ' When there are several step 02 rows, the first one in the date order above
                    ' is used.
                    Dim DatosConsulta1() As DataRow = DatosConsultaDato.Select("CodigoPaso='02'")
                    If DatosConsulta1.Length <> 0 Then
                        Dim sqlDato1 As SqlCommand
                        ' When NuevosFormatosXML is 0, only FechaUltimaLectura is read. Otherwise
                        ' FechaUltimaLecturaFirme is read as well.
                        If NuevosFormatosXML = 0 Then
                            sqlDato1 = New SqlCommand("Select Descripcion,valor from FicherosXMLDatos where empresa=@Empresa and EmpresaEmisora=@EmpresaEmisora and EmpresaDestino=@EmpresaDestino and Codigoproceso=@CodigoProceso and CodigoPaso=@CodigoPaso and CodigoSolicitud=@CodigoSolicitud and SecuenciaSolicitud=@SecuenciaSolicitud and codigocups=@CodigoCups and FechaSolicitud=@FechaSolicitud and version=@Version and (Descripcion='FechaAceptacion' or Descripcion='FechaUltimaLectura') ORDER BY DESCRIPCION", db)
                        Else
                            sqlDato1 = New SqlCommand("Select Descripcion,valor from FicherosXMLDatos where empresa=@Empresa and EmpresaEmisora=@EmpresaEmisora and EmpresaDestino=@EmpresaDestino and Codigoproceso=@CodigoProceso and CodigoPaso=@CodigoPaso and CodigoSolicitud=@CodigoSolicitud and SecuenciaSolicitud=@SecuenciaSolicitud and codigocups=@CodigoCups and FechaSolicitud=@FechaSolicitud and version=@Version and (Descripcion='FechaAceptacion' or Descripcion='FechaUltimaLecturaFirme' or Descripcion='FechaUltimaLectura') ORDER BY DESCRIPCION", db)

                        End If
                        AgregarParametrosSolicitudXML(sqlDato1, DatosConsulta1(0))

                        Dim SConsultaDato1 As SqlDataAdapter = New SqlDataAdapter(sqlDato1)
                        Dim DatosConsultaDato1 As DataTable = New DataTable
                        SConsultaDato1.Fill(DatosConsultaDato1)
                        ' ORDER BY Descripcion returns FechaAceptacion, then FechaUltimaLectura,
                        ' then FechaUltimaLecturaFirme. When both reading dates are valid, the
                        ' firm one is written last and is the one kept in FechaLectura.
                        For Each rowFechaLectura As DataRow In DatosConsultaDato1.Rows
                            If Not IsDBNull(rowFechaLectura("Valor")) Then
                                If IsDate(rowFechaLectura("Valor")) Then
                                    If rowFechaLectura("Descripcion") = "FechaUltimaLectura" Or rowFechaLectura("Descripcion") = "FechaUltimaLecturaFirme" Then
                                        ' The current value is saved so that an out-of-range date
                                        ' does not wipe a valid reading already taken from an
                                        ' earlier row.
                                        Dim FechaLecturaPrevia As Object = row("FechaLectura")
                                        row("FechaLectura") = rowFechaLectura("Valor")
                                        ' Years outside 1900 to 3000 are treated as no date, and the
                                        ' earlier reading, if any, is kept.
                                        If Year(row("FechaLectura")) < 1900 Or Year(row("FechaLectura")) > 3000 Then
                                            row("FechaLectura") = FechaLecturaPrevia
                                        End If
                                    Else
                                        ' Any other description returned here is FechaAceptacion.
                                        ' Unlike FechaLectura, an out-of-range year sets it to
                                        ' null instead of restoring an earlier value.
                                        row("FechaAceptacion") = rowFechaLectura("Valor")
                                        If Year(row("FechaAceptacion")) < 1900 Or Year(row("FechaAceptacion")) > 3000 Then
                                            row("FechaAceptacion") = DBNull.Value
                                        End If
                                    End If
                                End If
                            End If

                        Next

                    End If

                    ' Reads the Fecha value from the last control row, which is the latest by
                    ' request date and step. The whole TM and DiasPlazo calculation below runs
                    ' only when that value exists and parses as a date.
                    Dim sqlDato2 As SqlCommand = New SqlCommand("Select valor from FicherosXMLDatos where empresa=@Empresa and EmpresaEmisora=@EmpresaEmisora and EmpresaDestino=@EmpresaDestino and Codigoproceso=@CodigoProceso and CodigoPaso=@CodigoPaso and CodigoSolicitud=@CodigoSolicitud and SecuenciaSolicitud=@SecuenciaSolicitud and codigocups=@CodigoCups and FechaSolicitud=@FechaSolicitud and version=@Version and (Descripcion='Fecha') ORDER BY DESCRIPCION", db)
                    AgregarParametrosSolicitudXML(sqlDato2, DatosConsultaDato.Rows(DatosConsultaDato.Rows.Count - 1))

                    Dim SConsultaDato2 As SqlDataAdapter = New SqlDataAdapter(sqlDato2)
                    Dim DatosConsultaDato2 As DataTable = New DataTable
                    SConsultaDato2.Fill(DatosConsultaDato2)
                    If DatosConsultaDato2.Rows.Count <> 0 Then
                        If Not IsDBNull(DatosConsultaDato2.Rows(0)("Valor")) Then
                            If IsDate(DatosConsultaDato2.Rows(0)("Valor")) Then
                                ' Three cases follow. Firm reading with a known reading date takes
                                ' the allowance from contracted power. Firm reading without a
                                ' reading date gets 15 days. No firm reading also gets 15 days.
                                If LecturaFirme = True Then
                                    If Not IsDBNull(row("FechaLectura")) Then
                                        ' Goes from the temp table row back through
                                        ' FicherosXMLControlSolicitud to the customer, to fetch
                                        ' the contracted power. A null power counts as 0, so the
                                        ' customer falls in the 62-day group.
                                        Dim sqlDato3 As SqlCommand = New SqlCommand("Select Abonados.codabonado,isnull(Abonados.pckw_ab,0) as Potencia  from " + TablaTemporal + " inner join FicherosXMLControlSolicitud on " + TablaTemporal + ".empresa=FicherosXMLControlSolicitud.empresa and " + TablaTemporal + ".Empresaemisora=FicherosXMLControlSolicitud.empresaemisora and " + TablaTemporal + ".empresadestino=FicherosXMLControlSolicitud.empresadestino and " + TablaTemporal + ".codigoproceso=FicherosXMLControlSolicitud.codigoproceso and " + TablaTemporal + ".codigopaso=FicherosXMLControlSolicitud.codigopaso and " + TablaTemporal + ".codigosolicitud=FicherosXMLControlSolicitud.codigosolicitud and " + TablaTemporal + ".secuenciasolicitud=FicherosXMLControlSolicitud.secuenciasolicitud and " + TablaTemporal + ".codigocups=FicherosXMLControlSolicitud.codigocups and " + TablaTemporal + ".fechasolicitud=FicherosXMLControlSolicitud.fechasolicitud and " + TablaTemporal + ".version=FicherosXMLControlSolicitud.version left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] where " + TablaTemporal + ".empresa=@Empresa and " + TablaTemporal + ".empresaemisora=@EmpresaEmisora and " + TablaTemporal + ".EmpresaDestino=@EmpresaDestino and " + TablaTemporal + ".CodigoProceso=@CodigoProceso and " + TablaTemporal + ".CodigoPaso=@CodigoPaso and " + TablaTemporal + ".CodigoSolicitud=@CodigoSolicitud and " + TablaTemporal + ".SecuenciaSolicitud=@SecuenciaSolicitud and " + TablaTemporal + ".CodigoCups=@CodigoCups and " + TablaTemporal + ".FechaSolicitud=@FechaSolicitud and " + TablaTemporal + ".version=@Version", db)
                                        AgregarParametrosSolicitudXML(sqlDato3, row)
                                        Dim SconDatos As SqlDataAdapter = New SqlDataAdapter(sqlDato3)
                                        Dim TablaPotencia As DataTable = New DataTable
                                        SconDatos.Fill(TablaPotencia)

                                        If TablaPotencia.Rows.Count <> 0 Then
                                            ' Firm-reading activations get 62 days up to 15 kW and
                                            ' 31 days above. If no customer row is found,
                                            ' DiasPlazo keeps its previous value.
                                            If TablaPotencia.Rows(0)("Potencia") <= 15 Then
                                                row("DiasPlazo") = 62
                                            Else
                                                row("DiasPlazo") = 31
                                            End If
                                        End If
                                        ' TM is the whole number of days between the request date
                                        ' and the step Fecha, taken as an absolute value so the
                                        ' order of the two dates does not matter. For example, 20
                                        ' days against a 62-day allowance later gives Retraso 1.
                                        row("TM") = Math.Abs(DateDiff("d", row("FechaSolicitud"), DatosConsultaDato2.Rows(0)("Valor")))
                                    Else
                                        If Not IsDBNull(row("FechaSolicitud")) Then
                                            row("TM") = Math.Abs(DateDiff("d", row("FechaSolicitud"), DatosConsultaDato2.Rows(0)("Valor")))
                                            row("DiasPlazo") = 15
                                        End If
                                    End If
                                Else
                                    If Not IsDBNull(row("FechaSolicitud")) Then
                                        row("TM") = Math.Abs(DateDiff("d", row("FechaSolicitud"), DatosConsultaDato2.Rows(0)("Valor")))
                                        row("DiasPlazo") = 15
                                    End If
                                End If
                                ' Update sends every modified row in TablaDatos, including earlier
                                ' rows that skipped this branch and changed only Lectura. Rows
                                ' changed after the last Update that actually runs are not saved,
                                ' so the summary sees their defaults.
                                sSQL.Update(TablaDatos)
                            End If
                        End If

                    End If
                End If

            Next

            ' Groups the updated temp table by province (the CampoProvincia expression),
            ' distributor, incoming retailer, process group, customer type, tariff and delay band.
            ' TipoCliente comes from contracted power: up to 15 is 5, up to 50 is 4, up to 450 is
            ' 3, up to 10000 is 2, and anything higher is 1. Retraso is 1 when DiasPlazo - TM > 0.
            ' It is 2 when TM exceeds DiasPlazo by at most 15, and 3 otherwise. With DiasPlazo 15,
            ' a TM of 10 gives 1, 15 gives 2 and 31 gives 3. TotalSolicitudes counts distinct
            ' request keys, and TM is their summed days.
            Dim sqlConsulta As SqlCommand = New SqlCommand("Select " + CampoProvincia + " as ProvinciaSum,TablaProvincias.[prov-nom],ISNULL(EmpresasDistribuidoras.Entidad,'') as Entidad,FicherosXMLControlSolicitud.EmpresaEmisora,ISNULL(Comercializadoras.Entidad,'') as EntidadEntrante,Comercializadoras.Nombre as NombreEmisora,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) as CodigoProceso, (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 else 1 end) end) end) end) as TipoCliente,TarifasPeajes.Texto as TextoTarifa,TarifasAccesoCNE.TarifaXML,count(distinct convert(nvarchar(10),ficherosxmlcontrolsolicitud.EMPRESA) + '-' + CONVERT(nvarchar(10),ficherosxmlcontrolsolicitud.empresaemisora) + '-' + CONVERT(nvarchar(10),ficherosxmlcontrolsolicitud.empresadestino) + '-' + (case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) + '-' + ficherosxmlcontrolsolicitud.codigopaso + '-' + ficherosxmlcontrolsolicitud.codigosolicitud + '-' + ficherosxmlcontrolsolicitud.secuenciasolicitud + '-' + ficherosxmlcontrolsolicitud.codigocups + '-' + convert(nvarchar(10),ficherosxmlcontrolsolicitud.fechasolicitud,103) + '-' + ficherosxmlcontrolsolicitud.[version]) as TotalSolicitudes, (case when " + TablaTemporal + ".diasplazo-" + TablaTemporal + ".tm > 0 then 1 else (case when " + TablaTemporal + ".tm-" + TablaTemporal + ".diasplazo <= 15 then 2 else 3 end ) end) as Retraso,sum(" + TablaTemporal + ".tm) as TM from " + TablaTemporal + " inner join FicherosXMLControlSolicitud on " + TablaTemporal + ".empresa=FicherosXMLControlSolicitud.empresa and " + TablaTemporal + ".Empresaemisora=FicherosXMLControlSolicitud.empresaemisora and " + TablaTemporal + ".empresadestino=FicherosXMLControlSolicitud.empresadestino and " + TablaTemporal + ".codigoproceso=FicherosXMLControlSolicitud.codigoproceso and " + TablaTemporal + ".codigopaso=FicherosXMLControlSolicitud.codigopaso and " + TablaTemporal + ".codigosolicitud=FicherosXMLControlSolicitud.codigosolicitud and " + TablaTemporal + ".secuenciasolicitud=FicherosXMLControlSolicitud.secuenciasolicitud and " + TablaTemporal + ".codigocups=FicherosXMLControlSolicitud.codigocups and " + TablaTemporal + ".fechasolicitud=FicherosXMLControlSolicitud.fechasolicitud and " + TablaTemporal + ".version=FicherosXMLControlSolicitud.version left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo  left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo group by " + CampoProvincia + ",TablaProvincias.[prov-nom],ISNULL(EmpresasDistribuidoras.Entidad,''),FicherosXMLControlSolicitud.EmpresaEmisora,ISNULL(Comercializadoras.Entidad,''),Comercializadoras.Nombre,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end), (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 else 1 end) end) end) end),TarifasPeajes.TExto,TarifasAccesoCNE.TarifaXML,(case when " + TablaTemporal + ".diasplazo-" + TablaTemporal + ".tm > 0 then 1 else (case when " + TablaTemporal + ".tm-" + TablaTemporal + ".diasplazo <= 15 then 2 else 3 end ) end)  order by " + CampoProvincia + ",ISNULL(EmpresasDistribuidoras.Entidad,'')", db)
            Dim SConsulta As SqlDataAdapter = New SqlDataAdapter(sqlConsulta)
            Dim DatosConsulta As DataTable = New DataTable
            SConsulta.Fill(DatosConsulta)

            ' Leaving here keeps the temp table in place. The drop at the start of the next run
            ' removes it.
            If DatosConsulta.Rows.Count = 0 Then
                MsgBox("No hay Activaciones")
                Exit Sub
            End If

            Dim ficheroSolicitud As IxveVex.MensajeSolicitudesRealizadas
            ficheroSolicitud = New IxveVex.MensajeSolicitudesRealizadas()
            ficheroSolicitud.Cabecera = New IxveVex.MensajeSolicitudesRealizadasCabecera()
            ' The header is filled once for the whole file. Periodo is the year and month of
            ' fechaFin as yyyyMM, so the file name built below uses the same period.
            ficheroSolicitud.Cabecera.TipoAgente = IxveVex.MensajeSolicitudesRealizadasCabeceraTipoAgente.C
            ficheroSolicitud.Cabecera.CodigoAgente = Entidad
            ficheroSolicitud.Cabecera.Periodo = Date.Parse(fechaFin).ToString("yyyyMM")
            ficheroSolicitud.Cabecera.TipoMercado = IxveVex.MensajeSolicitudesRealizadasCabeceraTipoMercado.E
            ' Each summary row below becomes one entry in this list, with exactly one activation
            ' detail.
            ficheroSolicitud.SolicitudesRealizadas = New List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudes)

            For Each rowDatos As DataRow In DatosConsulta.Rows
                Dim solicitudesCont As IxveVex.MensajeSolicitudesRealizadasDatosSolicitudes = New IxveVex.MensajeSolicitudesRealizadasDatosSolicitudes
                If Not IsDBNull(rowDatos("ProvinciaSum")) Then
                    ' The province code is padded to five digits, for example 8 becomes "00008". A
                    ' row with no customer province gets "00000".
                    solicitudesCont.Provincia = Format(rowDatos("ProvinciaSum"), "00000")
                Else
                    solicitudesCont.Provincia = "00000"
                End If
                solicitudesCont.Distribuidor = rowDatos("Entidad").ToString
                solicitudesCont.Comer_entrante = rowDatos("EmpresaEmisora").ToString
                solicitudesCont.Comer_saliente = "0"
                ' Maps the grouped process code to the change type: A3 becomes C4, E1 becomes C6,
                ' and the combined C group becomes C3.
                If rowDatos("CodigoProceso").ToString = "A3" Then
                    solicitudesCont.TipoCambio = "C4"
                Else
                    If rowDatos("CodigoProceso").ToString = "E1" Then
                        solicitudesCont.TipoCambio = "C6"
                    Else
                        solicitudesCont.TipoCambio = "C3"
                    End If
                End If
                solicitudesCont.TipoPunto = rowDatos("TipoCliente").ToString
                solicitudesCont.TarifaATR = rowDatos("TarifaXML").ToString

                Dim DetalleActivaciones As IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas = New IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas
                ' Maps the delay band from the summary to the report code: 1 gives "00", 2 gives
                ' "05" and 3 gives "15".
                If rowDatos("Retraso") = 1 Then
                    DetalleActivaciones.TipoRetraso = "00"
                Else
                    If rowDatos("Retraso") = 2 Then
                        DetalleActivaciones.TipoRetraso = "05"
                    Else
                        DetalleActivaciones.TipoRetraso = "15"
                    End If
                End If
                ' The zero check keeps the division below from running with no requests. On-time
                ' groups always report 0 days.
                If rowDatos("TotalSolicitudes") <> 0 Then
                    If rowDatos("Retraso") = 1 Then
                        DetalleActivaciones.TMActivacion = 0
                    Else
                        ' The average delay is the group's summed TM divided by its request count.
                        ' For example, 50 days over 4 requests gives 12.5, which RoundSys then
                        ' rounds to zero decimals.
                        DetalleActivaciones.TMActivacion = RoundSys(Math.Abs(rowDatos("TM")) / rowDatos("TotalSolicitudes"), 0)
                    End If
                Else
                    DetalleActivaciones.TMActivacion = 0
                End If
                DetalleActivaciones.NumSolicitudesActivadas = rowDatos("TotalSolicitudes").ToString
                DetalleActivaciones.NumIncidencias = 0
                solicitudesCont.DetalleActivadas = New List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas)
                solicitudesCont.DetalleActivadas.Add(DetalleActivaciones)
                ficheroSolicitud.SolicitudesRealizadas.Add(solicitudesCont)
            Next
            ' sqlinsert is still the adapter's SelectCommand, so its text can only be changed
            ' here, after the adapter has done its last Fill and Update.
            sqlinsert.CommandText = "Drop table " + TablaTemporal + ""
            sqlinsert.ExecuteNonQuery()

            ' The file name follows SI_<Entidad>_E_<yyyyMM>_Activacion, using the same period as
            ' the header.
            Dim FicheroAct As String = "SI_" + Entidad + "_E_" + Date.Parse(fechaFin).ToString("yyyyMM") + "_Activacion"

            Dim fichero As String = AppPath(True) + "FicherosOCSUM\" + FicheroAct + ".xml"
            ' StreamWriter replaces any existing file with this name. If the FicherosOCSUM folder
            ' does not exist, it raises an exception and the outer handler reports it.
            Using sw As New System.IO.StreamWriter(fichero)

            ' The serialiser is built from the object's runtime type, so the XML layout follows
            ' the shape of the MensajeSolicitudesRealizadas classes.
            Dim ser As New System.Xml.Serialization.XmlSerializer(ficheroSolicitud.GetType)

            ser.Serialize(sw, ficheroSolicitud)

            End Using
        Catch ex As Exception
            ' Every failure ends the method here, with only the message shown. When this happens
            ' after the SELECT INTO, the temp table is left behind until the next run drops it.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub AgregarParametrosSolicitudXML(ByVal comando As SqlCommand, ByVal fila As DataRow)
        comando.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
        comando.Parameters.AddWithValue("@EmpresaEmisora", fila("EmpresaEmisora"))
        comando.Parameters.AddWithValue("@EmpresaDestino", fila("EmpresaDestino"))
        comando.Parameters.AddWithValue("@CodigoProceso", fila("CodigoProceso"))
        comando.Parameters.AddWithValue("@CodigoPaso", fila("CodigoPaso"))
        comando.Parameters.AddWithValue("@CodigoSolicitud", fila("CodigoSolicitud"))
        comando.Parameters.AddWithValue("@SecuenciaSolicitud", fila("SecuenciaSolicitud"))
        comando.Parameters.AddWithValue("@CodigoCups", fila("CodigoCUPS"))
        comando.Parameters.AddWithValue("@FechaSolicitud", CDate(fila("FechaSolicitud")).Date)
        comando.Parameters.AddWithValue("@Version", fila("Version"))
    End Sub
End Class

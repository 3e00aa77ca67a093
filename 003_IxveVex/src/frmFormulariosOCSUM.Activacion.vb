Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports ClosedXML.Excel

Imports WinSCP
Imports System.Security.Cryptography.X509Certificates
Imports ICSharpCode.SharpZipLib.Zip

Imports Newtonsoft.Json.Linq
Imports CrystalDecisions.CrystalReports.Engine
Imports C1.Win.C1Chart
Imports Newtonsoft.Json

Partial Public Class frmFormulariosOCSUM
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Counts activated requests for one province, distributor, incoming retailer, change type,
    ''' point type and tariff, with one item per delay band, in the same way GetAceptadas does for
    ''' accepted ones. The first call builds dvActivadas. It fills a scratch table with the period's
    ''' activations, works out each request's days to activation (TM) and its allowed term
    ''' (DiasPlazo), and groups them. Later calls only filter that view. With no matching rows the
    ''' function returns one empty item. On any exception it shows the message and returns an empty
    ''' list.
    ''' </summary>
    Public Function GetActivacion(Provincia As String, Distribuidor As String, ComerEntrante As String, TipoCambio As String, TipoPunto As String, Tarifa As String) As List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas)
        Dim lista As List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas)

        Try

            ' dvActivadas is built only while it is Nothing, so fechaIni, fechaFin and
            ' CodigoEmpresa are read once, and every later call reuses the grouping of that
            ' period.
            If dvActivadas Is Nothing Then

                Dim tabla As String

                ' The name carries the company and user codes, so two users of the same company
                ' each get their own scratch table.
                tabla = "TmpActiva" & Trim(CodigoEmpresa) & Trim(CodigoUsuario)


                ' Drops any scratch table left by an earlier run. The error raised when none
                ' exists is swallowed, because the SELECT INTO below must create the table afresh.
                Dim comandomio As New SqlCommand("Drop table " & tabla & "", db)
                ' A timeout of 0 lifts the time limit, and this same command object runs every
                ' statement that builds the table, the long SELECT INTO included.
                comandomio.CommandTimeout = 0
                Try


                    comandomio.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                ' One row per request key (ten columns) of processes C1, C2, A3 and E1 whose step
                ' 05, or step 07 for C2, has a 'Fecha' or 'FechaActivacion' value within fechaIni
                ' to fechaFin. The value is yyyy-MM-dd text, cut with SUBSTRING and reordered into
                ' dd/MM/yyyy before conversion. An A3 request is left out when it was made on or
                ' after the subscriber's suspension start and, if an end is recorded, not after
                ' that end. Grouping by the ten keys keeps one row per request even when the joins
                ' match several rows.
                comandomio.CommandText = "Select  ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,ficherosxmlcontrolsolicitud.codigoproceso, ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ,ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version]," &
                                        "max(substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4)) as FechaAcepta " &
                                        "into " & tabla & " " &
                                        "from FicherosXMLControlSolicitud left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado " &
                                        "left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso " &
                                        "left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] " &
                                        "left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo " &
                                        " inner JOIN FicherosXMLControl on FicherosXMLControlSolicitud.Empresa=FicherosXMLControl.Empresa and FicherosXMLControlSolicitud.Codigoproceso=FicherosXMLControl.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=FicherosXMLControl.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(FicherosXMLControl.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=FicherosXMLControl.[Version] " &
                                                   "inner join FicherosXMLDatos on FicherosXMLDatos.empresa=FicherosXMLControl.empresa and FicherosXMLDatos.codigoproceso=FicherosXMLControl.codigoproceso and FicherosXMLDatos.codigopaso=ficherosxmlcontrol.codigopaso and FicherosXMLDatos.codigosolicitud=FicherosXMLControl.codigosolicitud and FicherosXMLDatos.secuenciasolicitud=ficherosxmlcontrol.secuenciasolicitud and left(FicherosXMLDatos.codigocups,20)=left(FicherosXMLControl.codigocups,20) and FicherosXMLDatos.FechaSolicitud=FicherosXMLControl.FechaSolicitud and FicherosXMLDatos.Version=FicherosXMLControl.Version  " &
                                        "left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo " &
                                        "left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo " &
                                        "left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo " &
                                        "where FicherosXMLControlSolicitud.empresa=" & CodigoEmpresa & " " &
                                        "and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) " &
                                        "and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro))) " &
                                        "and (FicherosXMLControl.CodigoPaso='05' or (FicherosXMLControl.codigoproceso='C2' and FicherosXMLControl.CodigoPaso='07')) " &
                                        "and convert(datetime,substring(FicherosXMLDatos.valor,9,2) + '/' + SUBSTRING(FicherosXMLDatos.valor,6,2) + '/' + left(FicherosXMLDatos.valor,4)) between '" & fechaIni & "' and  '" & fechaFin & "' " &
                                        "and (FicherosXMLDatos.Descripcion='Fecha' or FicherosXMLDatos.Descripcion='FechaActivacion') " &
                                        "group by ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,ficherosxmlcontrolsolicitud.codigoproceso, ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ,ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version]"


                comandomio.ExecuteNonQuery()

                ' The primary key on the same ten columns is what lets SqlCommandBuilder produce
                ' the UPDATE that dataAdapter.Update runs below; without a key it cannot build
                ' one.
                comandomio.CommandText = "ALTER TABLE " & tabla & " ADD CONSTRAINT PK_" & tabla & " PRIMARY KEY CLUSTERED (Empresa, empresaemisora, empresadestino, codigoproceso, codigopaso, codigosolicitud,secuenciasolicitud, codigocups, fechasolicitud, [version])"
                comandomio.ExecuteNonQuery()

                ' These are working columns filled per row below: the acceptance and reading dates
                ' from step 02, TM as the days to activation, DiasPlazo as the allowed days, and
                ' Lectura.
                comandomio.CommandText = "Alter table " & tabla & " add FechaAceptacion datetime"
                comandomio.ExecuteNonQuery()

                comandomio.CommandText = "Alter table " & tabla & " add FechaLectura datetime"
                comandomio.ExecuteNonQuery()

                comandomio.CommandText = "Alter table " & tabla & " add TM float"
                comandomio.ExecuteNonQuery()

                comandomio.CommandText = "Alter table " & tabla & " add DiasPlazo int"
                comandomio.ExecuteNonQuery()

                comandomio.CommandText = "Alter table " & tabla & " add Lectura nvarchar(1)"
                comandomio.ExecuteNonQuery()

                ' Defaults for rows the loop leaves untouched: 0 days against a 15-day term, which
                ' the grouping places in band 1 because 15 - 0 > 0.
                comandomio.CommandText = "update " & tabla & " set TM=0"
                comandomio.ExecuteNonQuery()

                comandomio.CommandText = "update " & tabla & " set DiasPlazo=15"
                comandomio.ExecuteNonQuery()

                comandomio.CommandText = "Select * from " & tabla & ""
                Dim dataAdapter As New SqlDataAdapter(comandomio)
                ' The builder attaches to dataAdapter and derives its UPDATE from this "Select *"
                ' on the scratch table and from the table's key.
                Dim sqlBuilder As SqlCommandBuilder = New SqlCommandBuilder(dataAdapter)

                Dim ConsultaActivadas As New DataTable

                dataAdapter.Fill(ConsultaActivadas)

                ' For each request, three or four further queries decide TM and DiasPlazo. Changes
                ' reach the scratch table through dataAdapter.Update.
                For Each rowActivadas As DataRow In ConsultaActivadas.Rows
                    Dim lectura As Boolean = False
                    ' Lectura is set to "N" for each row and not changed afterwards. The local
                    ' flag lectura is what selects the term further down.
                    rowActivadas("Lectura") = "N"
                    ' Reads the request's activation indicator. Only the first row returned is
                    ' examined.
                    Dim comandotemp As New SqlCommand("Select Valor from FicherosXMLDatosSolicitud where empresa=" & CodigoEmpresa & " and EmpresaEmisora=@EmpresaEmisora and EmpresaDestino=@EmpresaDestino and Codigoproceso=@CodigoProceso and CodigoPaso=@CodigoPaso and CodigoSolicitud=@CodigoSolicitud and SecuenciaSolicitud=@SecuenciaSolicitud and codigocups=@CodigoCups and FechaSolicitud=@FechaSolicitud and version=@Version and (Descripcion='IndActivacionLectura' or Descripcion='IndActivacion') ", db)
                    AgregarParametrosSolicitud(comandotemp, rowActivadas)
                    Dim dataAdapterMio As New SqlDataAdapter(comandotemp)

                    Dim registrosTemp As New DataTable
                    dataAdapterMio.Fill(registrosTemp)
                    ' For processes other than A3 and E1, an indicator of "S" or "L" marks the
                    ' request for the reading-based term of 62 or 31 days further down, instead of
                    ' 15.
                    If rowActivadas("CodigoProceso") <> "A3" And rowActivadas("CodigoProceso") <> "E1" Then
                        If registrosTemp.Rows.Count <> 0 Then
                            If Not IsDBNull(registrosTemp.Rows(0)("Valor")) Then
                                If registrosTemp.Rows(0)("Valor") = "S" Or registrosTemp.Rows(0)("Valor") = "L" Then
                                    lectura = True
                                End If
                            End If
                        End If
                    End If
                    ' Fetches every FicherosXMLControl row of the same request across its steps,
                    ' matched on process, request code, the first 20 CUPS characters and version.
                    ' Rows are ordered by request date and then step, so the last row is the
                    ' latest step.
                    comandotemp = New SqlCommand("Select Abonados.CodAbonado, Abonados.NombreAbonado, isnull(DOMICILIOS.nombreCalle,'') + '  ' + (case convert(nvarchar(10),isnull(ABONADOS.NumDomicilio,'')) when 0 then '' else convert(nvarchar(10),isnull(ABONADOS.NumDomicilio,'')) End) + ' ' +  isnull(ABONADOS.extnumerodomici1,'') + ' ' +  isnull(ABONADOS.AmpExtension1,'') as Domicilio, FicherosXMLControl.* from (FicherosXMLControl left join Abonados on FicherosXMLControl.empresa=Abonados.empresa and FicherosXMLControl.CodigoCliente=Abonados.Codabonado) left join Domicilios on Abonados.empresa=Domicilios.empresa and Abonados.Ciudad=Domicilios.ciudad and Abonados.Domicilio=Domicilios.Codigo where FicherosXMLControl.empresa=" & CodigoEmpresa & " and Codigoproceso=@CodigoProceso and CodigoSolicitud=@CodigoSolicitud and left(codigocups,20)=@CodigoCups and version=@Version order by fechasolicitud,CodigoPaso ", db)
                    comandotemp.Parameters.AddWithValue("@CodigoProceso", rowActivadas("CodigoProceso").ToString)
                    comandotemp.Parameters.AddWithValue("@CodigoSolicitud", rowActivadas("CodigoSolicitud").ToString)
                    ' Substring(0, 20) throws for a CUPS shorter than 20 characters, and the outer
                    ' Catch then ends the whole call with an empty list.
                    comandotemp.Parameters.AddWithValue("@CodigoCups", rowActivadas("CodigoCUPS").ToString.Substring(0, 20))
                    comandotemp.Parameters.AddWithValue("@Version", rowActivadas("Version").ToString)
                    dataAdapterMio = New SqlDataAdapter(comandotemp)

                    Dim registrosTotales As New DataTable
                    dataAdapterMio.Fill(registrosTotales)
                    If registrosTotales.Rows.Count <> 0 Then
                        Dim comando As SqlCommand
                        ' Step 02 carries the acceptance data. Its first row supplies the key for
                        ' reading FechaAceptacion and the last-reading dates.
                        Dim filas As DataRow() = registrosTotales.Select("CodigoPaso='02'")
                        If filas.Length <> 0 Then
                            ' When NuevosFormatosXML returns anything other than 0,
                            ' FechaUltimaLecturaFirme is read as well as FechaUltimaLectura.
                            If NuevosFormatosXML() = 0 Then
                                comando = New SqlCommand("Select Descripcion,valor from FicherosXMLDatos where empresa=" & CodigoEmpresa & " and EmpresaEmisora=@EmpresaEmisora and EmpresaDestino=@EmpresaDestino and Codigoproceso=@CodigoProceso and CodigoPaso=@CodigoPaso and CodigoSolicitud=@CodigoSolicitud and SecuenciaSolicitud=@SecuenciaSolicitud and codigocups=@CodigoCups and FechaSolicitud=@FechaSolicitud and version=@Version and (Descripcion='FechaAceptacion' or Descripcion='FechaUltimaLectura') ORDER BY DESCRIPCION", db)
                                AgregarParametrosSolicitud(comando, filas(0))

                            Else
                                comando = New SqlCommand("Select Descripcion,valor from FicherosXMLDatos where empresa=" & CodigoEmpresa & " and EmpresaEmisora=@EmpresaEmisora and EmpresaDestino=@EmpresaDestino and Codigoproceso=@CodigoProceso and CodigoPaso=@CodigoPaso and CodigoSolicitud=@CodigoSolicitud and SecuenciaSolicitud=@SecuenciaSolicitud and codigocups=@CodigoCups and FechaSolicitud=@FechaSolicitud and version=@Version and (Descripcion='FechaAceptacion' or Descripcion='FechaUltimaLecturaFirme' or Descripcion='FechaUltimaLectura') ORDER BY DESCRIPCION", db)
                                AgregarParametrosSolicitud(comando, filas(0))

                            End If
                            dataAdapterMio = New SqlDataAdapter(comando)

                            Dim tablaMio As New DataTable


                            dataAdapterMio.Fill(tablaMio)
                            ' ORDER BY DESCRIPCION yields FechaAceptacion, then
                            ' FechaUltimaLectura, then FechaUltimaLecturaFirme, so a valid Firme
                            ' date overwrites the plain reading date.
                            For Each row8 As DataRow In tablaMio.Rows


                                If Not IsDBNull(row8("Valor")) Then
                                    If IsDate(row8("Valor")) Then
                                        If row8("Descripcion") = "FechaUltimaLectura" Or row8("Descripcion") = "FechaUltimaLecturaFirme" Then
                                            Dim FechaLecturaPrevia As Object = rowActivadas("FechaLectura")
                                            rowActivadas("FechaLectura") = row8("Valor")
                                            ' A reading date whose year falls outside 1900 to 3000
                                            ' is discarded, and the value held before this row is
                                            ' put back. An acceptance date outside that range
                                            ' becomes null instead.
                                            If Year(CDate(rowActivadas("FechaLectura"))) < 1900 Or Year(CDate(rowActivadas("FechaLectura"))) > 3000 Then
                                                rowActivadas("FechaLectura") = FechaLecturaPrevia
                                            End If
                                        Else
                                            rowActivadas("FechaAceptacion") = row8("Valor")
                                            If Year(CDate(rowActivadas("FechaAceptacion"))) < 1900 Or Year(CDate(rowActivadas("FechaAceptacion"))) > 3000 Then
                                                rowActivadas("FechaAceptacion") = DBNull.Value
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        ' The 'Fecha' value of the last step in registrosTotales is the activation
                        ' date that TM is measured to.
                        comando = New SqlCommand("Select valor from FicherosXMLDatos where empresa=" & CodigoEmpresa & " and EmpresaEmisora=@EmpresaEmisora and EmpresaDestino=@EmpresaDestino and Codigoproceso=@CodigoProceso and CodigoPaso=@CodigoPaso and CodigoSolicitud=@CodigoSolicitud and SecuenciaSolicitud=@SecuenciaSolicitud and codigocups=@CodigoCups and FechaSolicitud=@FechaSolicitud and version=@Version and (Descripcion='Fecha') ORDER BY DESCRIPCION", db)
                        AgregarParametrosSolicitud(comando, registrosTotales.Rows(registrosTotales.Rows.Count - 1))

                        dataAdapterMio = New SqlDataAdapter(comando)

                        Dim tablaMio2 As New DataTable


                        dataAdapterMio.Fill(tablaMio2)
                        If tablaMio2.Rows.Count <> 0 Then
                            If Not IsDBNull(tablaMio2.Rows(0)("Valor")) Then
                                If IsDate(tablaMio2.Rows(0)("Valor")) Then
                                    ' There are three cases. A reading-based request with a known
                                    ' reading date takes its DiasPlazo from the subscriber's
                                    ' power. A reading-based request without a reading date, and
                                    ' every other request, keeps 15 days. In each case TM is the
                                    ' absolute number of days between the request date and the
                                    ' activation date.
                                    If lectura Then
                                        If Not IsDBNull(rowActivadas("FechaLectura")) Then
                                            ' Finds the subscriber's power (pckw_ab, or 0 when
                                            ' null) through the request behind this scratch row.
                                            comando = New SqlCommand("Select Abonados.codabonado,isnull(Abonados.pckw_ab,0) as Potencia  from " & tabla & " inner join FicherosXMLControlSolicitud on " & tabla & ".empresa=FicherosXMLControlSolicitud.empresa and " & tabla & ".Empresaemisora=FicherosXMLControlSolicitud.empresaemisora and " & tabla & ".empresadestino=FicherosXMLControlSolicitud.empresadestino and " & tabla & ".codigoproceso=FicherosXMLControlSolicitud.codigoproceso and " & tabla & ".codigopaso=FicherosXMLControlSolicitud.codigopaso and " & tabla & ".codigosolicitud=FicherosXMLControlSolicitud.codigosolicitud and " & tabla & ".secuenciasolicitud=FicherosXMLControlSolicitud.secuenciasolicitud and " & tabla & ".codigocups=FicherosXMLControlSolicitud.codigocups and " & tabla & ".fechasolicitud=FicherosXMLControlSolicitud.fechasolicitud and " & tabla & ".version=FicherosXMLControlSolicitud.version left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] where " & tabla & ".empresa=" & CodigoEmpresa & " and " & tabla & ".empresaemisora=@EmpresaEmisora and " & tabla & ".EmpresaDestino=@EmpresaDestino and " & tabla & ".CodigoProceso=@CodigoProceso and " & tabla & ".CodigoPaso=@CodigoPaso and " & tabla & ".CodigoSolicitud=@CodigoSolicitud and " & tabla & ".SecuenciaSolicitud=@SecuenciaSolicitud and " & tabla & ".CodigoCups=@CodigoCups and " & tabla & ".FechaSolicitud=@FechaSolicitud and " & tabla & ".version=@Version", db)
                                            AgregarParametrosSolicitud(comando, rowActivadas)

                                            dataAdapterMio = New SqlDataAdapter(comando)

                                            Dim tablaMio3 As New DataTable


                                            dataAdapterMio.Fill(tablaMio3)

                                            If tablaMio3.Rows.Count <> 0 Then
                                                ' For example, a power of 10 gives 62 days and a
                                                ' power of 20 gives 31. If the query returns no row,
                                                ' DiasPlazo keeps its default of 15.
                                                If tablaMio3.Rows(0)("Potencia") <= 15 Then
                                                    rowActivadas("DiasPlazo") = 62
                                                Else
                                                    rowActivadas("DiasPlazo") = 31
                                                End If
                                            End If
                                            ' Example: a request made 40 days before activation
                                            ' gets TM 40. With DiasPlazo 31, 31 - 40 is not above
                                            ' 0, and the overrun of 9 is at most 15, so the
                                            ' request lands in band 2.
                                            rowActivadas("TM") = Math.Abs(DateDiff("d", rowActivadas("FechaSolicitud"), tablaMio2.Rows(0)("Valor")))

                                        ElseIf Not IsDBNull(rowActivadas("FechaSolicitud")) Then
                                            rowActivadas("TM") = Math.Abs(DateDiff("d", rowActivadas("FechaSolicitud"), tablaMio2.Rows(0)("Valor")))
                                            rowActivadas("DiasPlazo") = 15

                                        End If

                                    Else
                                        If Not IsDBNull(rowActivadas("FechaSolicitud")) Then
                                            rowActivadas("TM") = Math.Abs(DateDiff("d", rowActivadas("FechaSolicitud"), tablaMio2.Rows(0)("Valor")))
                                            rowActivadas("DiasPlazo") = 15

                                        End If
                                    End If
                                    ' Update sends every row changed so far, including the Lectura
                                    ' value of earlier rows that never reached this branch. Rows
                                    ' without a valid 'Fecha' keep the defaults TM 0 and DiasPlazo
                                    ' 15.
                                    dataAdapter.Update(ConsultaActivadas)

                                End If

                            End If

                        End If

                    End If

                Next

                ' Joins the scratch rows back to subscriber, distributor, retailer and tariff data
                ' and groups them. The process class is A3, E1 or C, with C1 and C2 counted
                ' together. TipoCliente is 5 for power up to 15, 4 up to 50, 3 up to 450, 2 up to
                ' 10000, and 1 above that. TotalSolicitudes counts distinct request keys, and
                ' TmRetraso adds up the gap between DiasPlazo and TM. There is no date filter
                ' here, because the scratch table holds only the period's rows.
                Dim comandoActivada As New SqlCommand("Select " & CampoProvincia & " as ProvinciaSum,TablaProvincias.[prov-nom],ISNULL(EmpresasDistribuidoras.Entidad,'') as Entidad,FicherosXMLControlSolicitud.EmpresaEmisora,ISNULL(Comercializadoras.Entidad,'') as EntidadEntrante,Comercializadoras.Nombre as NombreEmisora,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) as CodigoProceso, (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 else 1 end) end) end) end) as TipoCliente,TarifasPeajes.Texto as TextoTarifa,TarifasAccesoCNE.TarifaXML,count(distinct convert(nvarchar(10),ficherosxmlcontrolsolicitud.EMPRESA) + '-' + CONVERT(nvarchar(10),ficherosxmlcontrolsolicitud.empresaemisora) + '-' + CONVERT(nvarchar(10),ficherosxmlcontrolsolicitud.empresadestino) + '-' + (case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) + '-' + ficherosxmlcontrolsolicitud.codigopaso + '-' + ficherosxmlcontrolsolicitud.codigosolicitud + '-' + ficherosxmlcontrolsolicitud.secuenciasolicitud + '-' + ficherosxmlcontrolsolicitud.codigocups + '-' + convert(nvarchar(10),ficherosxmlcontrolsolicitud.fechasolicitud,103) + '-' + ficherosxmlcontrolsolicitud.[version]) as TotalSolicitudes, (case when " & tabla & ".diasplazo-" & tabla & ".tm > 0 then 1 else (case when " & tabla & ".tm-" & tabla & ".diasplazo <= 15 then 2 else 3 end ) end) as Retraso, sum(case when " & tabla & ".diasplazo-" & tabla & ".tm > 0 then " & tabla & ".diasplazo-" & tabla & ".tm else " & tabla & ".tm-" & tabla & ".diasplazo end) as TmRetraso,sum(" & tabla & ".tm) as TM from " & tabla & " inner join FicherosXMLControlSolicitud on " & tabla & ".empresa=FicherosXMLControlSolicitud.empresa And " & tabla & ".Empresaemisora=FicherosXMLControlSolicitud.empresaemisora And " & tabla & ".empresadestino=FicherosXMLControlSolicitud.empresadestino And " & tabla & ".codigoproceso=FicherosXMLControlSolicitud.codigoproceso And " & tabla & ".codigopaso=FicherosXMLControlSolicitud.codigopaso And " & tabla & ".codigosolicitud=FicherosXMLControlSolicitud.codigosolicitud And " & tabla & ".secuenciasolicitud=FicherosXMLControlSolicitud.secuenciasolicitud And " & tabla & ".codigocups=FicherosXMLControlSolicitud.codigocups And " & tabla & ".fechasolicitud=FicherosXMLControlSolicitud.fechasolicitud And " & tabla & ".version=FicherosXMLControlSolicitud.version left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] And Abonados.Provinciasum=TablaProvincias.[prov-cod] left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa And Abonados.EmpPeaje=EmpresasDistribuidoras.codigo  left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa And FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo " &
                "group by " & CampoProvincia & ",TablaProvincias.[prov-nom],ISNULL(EmpresasDistribuidoras.Entidad,''),FicherosXMLControlSolicitud.EmpresaEmisora,ISNULL(Comercializadoras.Entidad,''),Comercializadoras.Nombre,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end), (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 else 1 end) end) end) end),TarifasPeajes.TExto,TarifasAccesoCNE.TarifaXML,(case when " & tabla & ".diasplazo-" & tabla & ".tm > 0 then 1 else (case when " & tabla & ".tm-" & tabla & ".diasplazo <= 15 then 2 else 3 end ) end) " &
                " order by " & CampoProvincia & ",ISNULL(EmpresasDistribuidoras.Entidad,'')", db)


                ' Bands, with DiasPlazo 15 as an example. TM 12 gives band 1 with a gap of 3. TM
                ' 15 gives band 2 with a gap of 0, since 15 - 15 is not above 0. TM 40 gives band
                ' 3 with a gap of 25, since the overrun exceeds 15.
                Dim dataAdapterMio2 As New SqlDataAdapter(comandoActivada)
                Dim tablaMio9 As New DataTable


                dataAdapterMio2.Fill(tablaMio9)
                ' Same renaming as in GetAceptadas: A3 becomes C4, E1 becomes C6, and everything
                ' else (C1, C2) becomes C3. TipoCambio must therefore use these codes.
                For Each row9 As DataRow In tablaMio9.Rows
                    If row9("CodigoProceso").ToString = "A3" Then
                        row9("CodigoProceso") = "C4"
                    ElseIf row9("CodigoProceso").ToString = "E1" Then
                        row9("CodigoProceso") = "C6"
                    Else
                        row9("CodigoProceso") = "C3"
                    End If
                Next

                dvActivadas = New DataView(tablaMio9)

            End If

            lista = New List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas)

            ' One pass per band. The filter quotes each key as text, so the caller's values must
            ' match the grouped columns exactly.
            For i = 1 To 3

                Dim queryActivadas As String = "ProvinciaSum = '" & Provincia & "' and Entidad = '" & Distribuidor & "' and EmpresaEmisora = '" & ComerEntrante & "' and CodigoProceso = '" & TipoCambio & "' and TipoCliente = '" & TipoPunto & "' and TarifaXML = '" & Tarifa & "' and Retraso=" & i & " "
                dvActivadas.RowFilter = queryActivadas

                Dim rowDatosSolicitudesDetalle As New IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas
                ' A band with no rows adds no item.
                If dvActivadas.ToTable.Rows.Count = 0 Then
                    Continue For
                End If

                Dim totalSolicitudes As Integer = 0
                Dim totalTMRetraso As Double = 0
                ' Several grouped rows can pass one filter, differing only in province name,
                ' retailer entity or name, or tariff text. Their counts and gaps are therefore
                ' added together.
                For Each filaActivada As DataRowView In dvActivadas
                    totalSolicitudes += Convert.ToInt32(filaActivada("TotalSolicitudes"))
                    totalTMRetraso += Convert.ToDouble(filaActivada("TMRetraso"))
                Next

                ' Every row in the view shares the band just filtered, so row 0 stands for all of
                ' them.
                If dvActivadas.ToTable.Rows(0)("Retraso") = 1 Then
                    rowDatosSolicitudesDetalle.TipoRetraso = "00"
                ElseIf dvActivadas.ToTable.Rows(0)("Retraso") = 2 Then
                    rowDatosSolicitudesDetalle.TipoRetraso = "05"
                Else
                    rowDatosSolicitudesDetalle.TipoRetraso = "15"
                End If
                ' Band 1 (on time) reports 0, and a zero count also gives 0 rather than a
                ' division. Otherwise the mean gap is rounded by RoundSys, then band 2 is held at
                ' no more than 15 and band 3 at no less than 16. Example: band 3 with 2 requests
                ' totalling 30 days over gives a mean of 15, which is raised to 16.
                If totalSolicitudes <> 0 Then

                    If dvActivadas.ToTable.Rows(0)("Retraso") = 1 Then
                        rowDatosSolicitudesDetalle.TMActivacion = 0
                    Else
                        rowDatosSolicitudesDetalle.TMActivacion = RoundSys(Math.Abs(totalTMRetraso) / totalSolicitudes, 0)
                        If dvActivadas.ToTable.Rows(0)("Retraso") = 2 And rowDatosSolicitudesDetalle.TMActivacion > 15 Then
                            rowDatosSolicitudesDetalle.TMActivacion = 15
                        ElseIf dvActivadas.ToTable.Rows(0)("Retraso") = 3 And rowDatosSolicitudesDetalle.TMActivacion <= 15 Then
                            rowDatosSolicitudesDetalle.TMActivacion = 16
                        End If
                    End If
                Else
                    rowDatosSolicitudesDetalle.TMActivacion = 0
                End If

                rowDatosSolicitudesDetalle.NumSolicitudesActivadas = totalSolicitudes.ToString
                ' The number of incidents is reported as 0 here.
                rowDatosSolicitudesDetalle.NumIncidencias = 0

                lista.Add(rowDatosSolicitudesDetalle)

            Next

            ' As in GetAceptadas, an empty result becomes one default item.
            If Not lista.Any() Then
                lista.Add(New IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas)
            End If

        Catch ex As Exception
            ' On an exception the list is emptied and gets no default item, unlike the no-data
            ' case.
            MessageBox.Show(ex.Message)
            lista = New List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas)
        End Try

        Return lista

    End Function

    ''' <summary>
    ''' Binds the nine request-key parameters shared by the queries above, while the company goes
    ''' into the SQL text as CodigoEmpresa. It works for any row carrying these columns, both
    ''' scratch rows and FicherosXMLControl rows. The request date is sent as dd/MM/yyyy text with
    ''' the time dropped, so the server's conversion of that text decides the match.
    ''' </summary>
    Private Sub AgregarParametrosSolicitud(comando As SqlCommand, fila As DataRow)
        comando.Parameters.AddWithValue("@EmpresaEmisora", fila("EmpresaEmisora"))
        comando.Parameters.AddWithValue("@EmpresaDestino", fila("EmpresaDestino"))
        comando.Parameters.AddWithValue("@CodigoProceso", fila("CodigoProceso").ToString)
        comando.Parameters.AddWithValue("@CodigoPaso", fila("CodigoPaso").ToString)
        comando.Parameters.AddWithValue("@CodigoSolicitud", fila("CodigoSolicitud").ToString)
        comando.Parameters.AddWithValue("@SecuenciaSolicitud", fila("SecuenciaSolicitud").ToString)
        comando.Parameters.AddWithValue("@CodigoCups", fila("CodigoCUPS").ToString)
        comando.Parameters.AddWithValue("@FechaSolicitud", Format(CDate(fila("FechaSolicitud")), "dd/MM/yyyy"))
        comando.Parameters.AddWithValue("@Version", fila("Version").ToString)
    End Sub
End Class

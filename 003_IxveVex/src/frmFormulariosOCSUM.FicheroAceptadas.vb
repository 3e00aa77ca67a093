' Builds the accepted-requests XML report for the period between the form-level fechaIni and
' fechaFin, and splits activation counts into delay bands. CrearFicheroAceptadas calls
' TablaAceptadas, which first rebuilds a scratch table of accepted requests and then returns them
' grouped. CrearFicheroAceptadas turns each returned row into one request entry with a single
' accepted detail, then writes the whole message with XmlSerializer. GetActivacionDirectas works
' separately over the table named by TablaPropia and returns at most three activation details for
' one key. All of them read the same form-level dates, connection db and company values, so those
' must be set before any call.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Data.SqlClient
Imports IxveVex.IxveVex
Imports BaseDatos

Imports System.Security.Cryptography.X509Certificates

Imports APIVerifactu
Imports APIVerifactu.Facturas
Imports System.Xml.Schema


Partial Public Class frmFormulariosOCSUM
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns the activation details for the single combination of province, distributor, incoming
    ''' and outgoing retailer, change type, point type and tariff given by the arguments. Only rows
    ''' of TablaPropia are used whose FechaActivacion lies between fechaIni and fechaFin, whose
    ''' Salientes is nonzero and whose Rechazadas is 0.
    ''' </summary>
    Function GetActivacionDirectas(ByVal Provincia As String, ByVal Distribuidor As String, ByVal CEntrada As String, ByVal CSalida As String, ByVal TipoCambio As String, ByVal TipoPunto As String, ByVal Tarifa As String) As List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas)
        GetActivacionDirectas = New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas)
        Try
            Dim Comando As SqlCommand
            ' The two flags choose which tipo values count. With both AltaDirecta and
            ' CambiosSuministros at 1, every tipo is kept. With AltaDirecta alone, tipo 1 is
            ' dropped. In any other case, tipo 2 and 3 are dropped. Rows are summed per key and
            ' per RetrasoActivadas value.
            If AltaDirecta = 1 And CambiosSuministros = 1 Then
                Comando = New SqlCommand("Select Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa,sum(Salientes) as Salientes, RetrasoActivadas as Retraso,sum(TMRetrasoActivadas) as TMRetraso,sum(TMActivadas) as TM from " & TablaPropia & " where  Salientes<>0 and FechaActivacion between @FechaIni and @FechaFin and  Rechazadas=0 group by Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa, RetrasoActivadas ", db)
            ElseIf AltaDirecta = 1 Then
                Comando = New SqlCommand("Select Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa,sum(Salientes) as Salientes, RetrasoActivadas as Retraso,sum(TMRetrasoActivadas) as TMRetraso,sum(TMActivadas) as TM from " & TablaPropia & " where tipo<>1 and Salientes<>0 and FechaActivacion between @FechaIni and @FechaFin and  Rechazadas=0 group by Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa, RetrasoActivadas ", db)
            Else
                Comando = New SqlCommand("Select Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa,sum(Salientes) as Salientes, RetrasoActivadas as Retraso,sum(TMRetrasoActivadas) as TMRetraso,sum(TMActivadas) as TM from " & TablaPropia & " where tipo<>2 and tipo<>3 and Salientes<>0 and FechaActivacion between @FechaIni and @FechaFin and  Rechazadas=0 group by Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa, RetrasoActivadas ", db)
            End If
            Comando.Parameters.AddWithValue("@FechaIni", fechaIni)
            Comando.Parameters.AddWithValue("@FechaFin", fechaFin)
            Dim DataAdapter As SqlDataAdapter
            DataAdapter = New SqlDataAdapter(Comando)
            Dim Datatable As DataTable
            Datatable = New DataTable
            DataAdapter.Fill(Datatable)


            ' The query runs again on every call, into a view of its own, kept apart from the one
            ' GetActivacion keeps in dvActivadas.
            Dim dvActivadas As New DataView(Datatable)

            Dim ElFiltro As String
            ' Each argument is placed inside single quotes in a DataView filter expression, so it
            ' is compared as text against the grouped columns.
            ElFiltro = "Provincia = '" & Provincia & "' and Distribuidor = '" & Distribuidor & "' and CEntrada = '" & CEntrada & "' and CSalida='" & CSalida & "' and TipoCambio = '" & TipoCambio & "' and TipoPunto = '" & TipoPunto & "' and Tarifa = '" & Tarifa & "' "
            ' One entry per delay band that has rows, in band order, with the band's rows added
            ' up: Retraso 1 gives "00", 2 gives "05" and any other value "15". No match gives no
            ' entry.
            For x As Integer = 1 To 3
                ' Bands 1 and 2 each select one Retraso value, and band 3 takes whatever is left.
                ' The same filter string is then handed to Compute, so the sums cover exactly the
                ' rows the view just counted.
                dvActivadas.RowFilter = ElFiltro & " and " & If(x < 3, "Retraso=" & x, "Retraso<>1 and Retraso<>2")
                If dvActivadas.Count = 0 Then Continue For
                Dim Detalle As New MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas
                Detalle.TipoRetraso = TipoRetraso(x)
                ' Compute adds Salientes over the whole DataTable restricted by the band's filter.
                ' The result is an Object, and it is compared and divided through late binding
                ' below.
                Dim Salientes = Datatable.Compute("Sum(Salientes)", dvActivadas.RowFilter)

                If Salientes <> 0 Then
                    If x = 1 Then
                        ' Band 1 always reports an average of 0, whatever delays its rows carry.
                        Detalle.TMActivacion = 0
                    Else
                        ' The average is the absolute summed TMRetraso divided by the band's
                        ' request count, rounded by RoundSys to 0 decimals. For example, 60 days
                        ' over 5 requests gives 12.
                        Detalle.TMActivacion = RoundSys(Math.Abs(Datatable.Compute("Sum(TMRetraso)", dvActivadas.RowFilter)) / Salientes, 0)

                        ' The average is forced to stay inside its band. Band 2 is capped at 15,
                        ' so 90 over 5 gives 18, stored as 15. Band 3 is raised to 16 when it
                        ' comes out at 15 or less, so 40 over 4 gives 10, stored as 16.
                        If x = 2 And Detalle.TMActivacion > 15 Then
                            Detalle.TMActivacion = 15
                        ElseIf x = 3 And Detalle.TMActivacion <= 15 Then
                            Detalle.TMActivacion = 16
                        End If
                    End If
                Else
                    Detalle.TMActivacion = 0
                End If
                ' The request count is stored as the text of the summed value.
                Detalle.NumSolicitudesActivadas = Salientes.ToString
                Detalle.NumIncidencias = 0
                GetActivacionDirectas.Add(Detalle)
            Next

        Catch ex As Exception
            ' Errors show a message and return no entry, as the no-data case.
            MessageBox.Show(ex.Message)
            ' The list is replaced so that details added for earlier bands before the failure are
            ' dropped too.
            GetActivacionDirectas = New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleActivadas)
        End Try
    End Function

    ''' <summary>
    ''' Writes the accepted-requests XML for the period. When TablaAceptadas returns no rows, it
    ''' shows "No hay Aceptadas" and writes no file. Any error, including one raised inside
    ''' TablaAceptadas, is shown as a message instead of being passed to the caller.
    ''' </summary>
    Sub CrearFicheroAceptadas()
        Try
            Dim Datatable As DataTable = TablaAceptadas()

            If Datatable.Rows.Count = 0 Then
                MsgBox("No hay Aceptadas")
                Exit Sub
            End If
            Dim Mensaje As New MensajeSolicitudesRealizadas
            Mensaje.Cabecera = New MensajeSolicitudesRealizadasCabecera
            Mensaje.Cabecera.TipoAgente = MensajeSolicitudesRealizadasCabeceraTipoAgente.C
            Mensaje.Cabecera.CodigoAgente = Entidad
            ' Periodo is the six-digit year and month of fechaFin. fechaFin goes through
            ' Date.Parse, so it must hold text that the current culture can read as a date.
            Mensaje.Cabecera.Periodo = Date.Parse(fechaFin).ToString("yyyyMM")
            Mensaje.Cabecera.TipoMercado = MensajeSolicitudesRealizadasCabeceraTipoMercado.E

            Mensaje.SolicitudesRealizadas = New List(Of MensajeSolicitudesRealizadasDatosSolicitudes)

            ' Each grouped row becomes its own request entry. A key whose requests fall into two
            ' delay bands therefore appears as two entries, each with one detail.
            For Each row As DataRow In Datatable.Rows
                Dim MensajeDatosSolicitudes As New MensajeSolicitudesRealizadasDatosSolicitudes
                If Not IsDBNull(row("ProvinciaSum")) Then
                    ' The province code is padded to five digits, so 28 becomes "00028". A null
                    ' province becomes "00000".
                    MensajeDatosSolicitudes.Provincia = Format(row("ProvinciaSum"), "00000")
                Else
                    MensajeDatosSolicitudes.Provincia = "00000"
                End If
                ' The distributor comes from the distributor's Entidad, which is empty text when
                ' no distributor matched. The incoming retailer is the emitting company's code,
                ' not EntidadEntrante.
                MensajeDatosSolicitudes.Distribuidor = row("Entidad").ToString
                MensajeDatosSolicitudes.Comer_entrante = row("EmpresaEmisora").ToString
                ' The outgoing retailer is written as "0" for every entry.
                MensajeDatosSolicitudes.Comer_saliente = "0"
                ' TablaAceptadas has already folded C1 and C2 into "C". That leaves three cases:
                ' A3 maps to C4, E1 maps to C6, and the C group falls through to C3.
                If row("CodigoProceso").ToString = "A3" Then
                    MensajeDatosSolicitudes.TipoCambio = "C4"
                ElseIf row("CodigoProceso").ToString = "E1" Then
                    MensajeDatosSolicitudes.TipoCambio = "C6"
                Else
                    MensajeDatosSolicitudes.TipoCambio = "C3"
                End If
                MensajeDatosSolicitudes.TipoPunto = row("TipoCliente").ToString
                MensajeDatosSolicitudes.TarifaATR = row("TarifaXML").ToString

                Dim DatosSolicitudesDetalleAceptadas As New IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas

                ' Retraso comes from the day gap in TablaAceptadas. A gap of up to 5 days gives
                ' "00", 6 to 15 days gives "05", and anything longer gives "15".
                If row("Retraso") = 1 Then
                    DatosSolicitudesDetalleAceptadas.TipoRetraso = "00"
                ElseIf row("Retraso") = 2 Then
                    DatosSolicitudesDetalleAceptadas.TipoRetraso = "05"
                Else
                    DatosSolicitudesDetalleAceptadas.TipoRetraso = "15"
                End If

                ' The average is the absolute summed TM days divided by TotalSolicitudes, rounded
                ' to 0 decimals, with no clamping by band. For example, 40 days over 4 requests in
                ' band 2 gives 10. Band 1 and a zero count both give 0.
                If row("TotalSolicitudes") <> 0 Then
                    If row("Retraso") <> 1 Then
                        DatosSolicitudesDetalleAceptadas.TMSolicitudesAceptadas = RoundSys(Math.Abs(row("TM")) / row("TotalSolicitudes"), 0)
                    Else
                        DatosSolicitudesDetalleAceptadas.TMSolicitudesAceptadas = 0
                    End If
                Else
                    DatosSolicitudesDetalleAceptadas.TMSolicitudesAceptadas = 0
                End If
                ' The count is written as the text of TotalSolicitudes.
                DatosSolicitudesDetalleAceptadas.NumSolicitudesAceptadas = row("TotalSolicitudes").ToString

                MensajeDatosSolicitudes.DetalleAceptadas = New List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas)
                MensajeDatosSolicitudes.DetalleAceptadas.Add(DatosSolicitudesDetalleAceptadas)


                Mensaje.SolicitudesRealizadas.Add(MensajeDatosSolicitudes)
            Next

            ' For an Entidad of 1234 the file is SI_1234_E_ followed by the year and month, then
            ' _Aceptadas.xml. It goes into the FicherosOCSUM folder under AppPath(True).
            ' StreamWriter replaces a file of the same name, and it fails into the catch below if
            ' the folder does not exist.
            Dim NombreFichero As String = "SI_" & Entidad & "_E_" & Date.Parse(fechaFin).ToString("yyyyMM") & "_Aceptadas"
            Dim filename As String = AppPath(True) & "FicherosOCSUM\" & NombreFichero & ".xml"
            Using writer As New StreamWriter(filename)
            ' The serializer is built from the runtime type of Mensaje, so the XML layout follows
            ' that class's serialization attributes.
            Dim serializer As New  _
            XmlSerializer(Mensaje.GetType)
            serializer.Serialize(writer, Mensaje)
            writer.Close()
            End Using

            Exit Sub
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Fills the scratch table of accepted requests and returns them grouped by province,
    ''' distributor, incoming retailer, process, point type, tariff and delay band: the rows of
    ''' CrearFicheroAceptadas and of GetAceptadas.
    ''' </summary>
    Function TablaAceptadas() As DataTable
        ' The scratch table is named per company and user, with spaces trimmed. Company 01 and
        ' user U7 give TmpAceptadas01U7, so two users of one company do not overwrite each other's
        ' table.
        Dim tmpAcepta As String
        tmpAcepta = "TmpAceptadas" & Trim(CodigoEmpresa) & Trim(CodigoUsuario)
        ' The table is dropped first because SELECT INTO fails when its target already exists. The
        ' error from dropping a table that is not there yet is swallowed.
        Dim DCOrders As SqlCommand = New SqlCommand("Drop table " & tmpAcepta & "", db)
        ' A timeout of 0 lets the command wait without limit. The same command object is reused
        ' for the SELECT INTO, so that query has no limit either.
        DCOrders.CommandTimeout = 0
        Try
            DCOrders.ExecuteNonQuery()
        Catch
        End Try


        ' Keeps C1, C2, A3 and E1 requests of the company at step 02, or A3 at step 07, or C1, C2
        ' or E1 at steps 09 or 11, whose FechaAceptacion value falls between the two dates. A3
        ' requests made while the subscriber's supply suspension was running are excluded. So are
        ' steps whose key also carries a CodigoMotivo data item. Grouping by the request key
        ' leaves one row per request version, with FechaAcepta as the largest value of that
        ' acceptance date rebuilt as day/month/year text.
        DCOrders.CommandText = "Select  ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,ficherosxmlcontrolsolicitud.codigoproceso, ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ,ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version],max(right(DatosA.valor,2) + '/' + SUBSTRING(DatosA.valor,6,2) + '/' + left(DatosA.valor,4)) as FechaAcepta into " & tmpAcepta & " from FicherosXMLControlSolicitud " &
"inner JOIN FicherosXMLControl as ControlA on FicherosXMLControlSolicitud.Empresa=ControlA.Empresa and FicherosXMLControlSolicitud.Codigoproceso=ControlA.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=ControlA.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(ControlA.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=ControlA.[Version] " &
"left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado " &
"left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso " &
"left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] " &
"inner join FicherosXMLDatos as DatosA on ControlA.empresa=DatosA.empresa and ControlA.codigoproceso=DatosA.codigoproceso and ControlA.codigopaso=DatosA.codigopaso and ControlA.codigosolicitud=DatosA.codigosolicitud and ControlA.secuenciasolicitud=DatosA.secuenciasolicitud and left(ControlA.codigocups,20)=left(DatosA.codigocups,20) and ControlA.FechaSolicitud=DatosA.FechaSolicitud and ControlA.Version=DatosA.Version  where FicherosXMLControlSolicitud.empresa=" & CodigoEmpresa & " and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) " &
"and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro))) and ( (ControlA.CodigoPaso='02')  or (ControlA.CodigoProceso='A3' and ControlA.CodigoPaso='07') or (ControlA.CodigoProceso='E1' and ControlA.CodigoPaso='09') or (ControlA.CodigoProceso='C1' and ControlA.CodigoPaso='09') or (ControlA.CodigoProceso='C2' and ControlA.CodigoPaso='09') or (ControlA.CodigoProceso='C1' and ControlA.CodigoPaso='11') or (ControlA.CodigoProceso='E1' and ControlA.CodigoPaso='11') or (ControlA.CodigoProceso='C2' and ControlA.CodigoPaso='11')) " &
"and convert(datetime,SUBSTRING(DatosA.valor,9,2) + '/' + SUBSTRING(DatosA.valor,6,2) + '/' + left(DatosA.valor,4)) between @FechaIni and  @FechaFin and DatosA.Descripcion='FechaAceptacion' " &
"and convert(nvarchar(10),DatosA.EmpresaEmisora) + '-' + convert(nvarchar(10),DatosA.EmpresaDestino) + '-' + DatosA.CodigoProceso + '-' + DatosA.CodigoPaso + '-' + Datosa.CodigoSolicitud + '-' + DatosA.SecuenciaSolicitud + '-' + DatosA.CodigoCups + '-' + convert(nvarchar(10),DatosA.FechaSolicitud,103) + '-' + DatosA.Version not in " &
"(Select convert(nvarchar(10),DatosM.EmpresaEmisora) + '-' + convert(nvarchar(10),DatosM.EmpresaDestino) + '-' + DatosM.CodigoProceso + '-' + DatosM.CodigoPaso + '-' + DatosM.CodigoSolicitud + '-' + DatosM.SecuenciaSolicitud + '-' + DatosM.CodigoCups + '-' + convert(nvarchar(10),DatosM.FechaSolicitud,103) + '-' + DatosM.Version from FicherosXMLControlSolicitud " &
"inner JOIN FicherosXMLControl as ControlM on FicherosXMLControlSolicitud.Empresa=ControlM.Empresa and FicherosXMLControlSolicitud.Codigoproceso=ControlM.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=ControlM.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(ControlM.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=ControlM.[Version] " &
"inner join FicherosXMLDatos as DatosM on ControlM.empresa=DatosM.empresa and ControlM.codigoproceso=DatosM.codigoproceso and ControlM.codigopaso=DatosM.codigopaso and ControlM.codigosolicitud=DatosM.codigosolicitud and ControlM.secuenciasolicitud=DatosM.secuenciasolicitud and left(ControlM.codigocups,20)=left(DatosM.codigocups,20) and ControlM.FechaSolicitud=DatosM.FechaSolicitud and ControlM.Version=DatosM.Version  where FicherosXMLControlSolicitud.empresa=" & CodigoEmpresa & " and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) and ( (ControlM.CodigoPaso='02')  or (ControlM.CodigoProceso='A3' and ControlM.CodigoPaso='07') or (ControlM.CodigoProceso='E1' and ControlM.CodigoPaso='09') or (ControlM.CodigoProceso='C1' and ControlM.CodigoPaso='09') or (ControlM.CodigoProceso='C2' and ControlM.CodigoPaso='09') or (ControlM.CodigoProceso='C1' and ControlM.CodigoPaso='11') or (ControlM.CodigoProceso='E1' and ControlM.CodigoPaso='11') or (ControlM.CodigoProceso='C2' and ControlM.CodigoPaso='11')) " &
"and DatosM.Descripcion='CodigoMotivo') " &
"group by  ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,ficherosxmlcontrolsolicitud.codigoproceso, ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ,ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version] "
        ' The two dates are the only bound parameters. The company code and the table name are
        ' written into the command text.
        DCOrders.Parameters.AddWithValue("@FechaIni", fechaIni)
        DCOrders.Parameters.AddWithValue("@FechaFin", fechaFin)

        ' This creates and fills the scratch table. It has no try here, so a failure reaches the
        ' caller.
        DCOrders.ExecuteNonQuery()

        ' The grouped query joins the scratch table back to its requests. The tariff comes from
        ' the tariff-change history row dated after the request when one exists, and otherwise
        ' from the subscriber's current tariff. C1 and C2 are folded into "C", both in the output
        ' and in the distinct key that TotalSolicitudes counts.
        Dim Comando As SqlCommand
        ' TipoCliente grades the contracted power pckw_ab, with null read as 0. Up to 15 gives 5,
        ' up to 50 gives 4, up to 450 gives 3, up to 10000 gives 2, and anything higher gives 1,
        ' so 30 gives 4. Retraso bands the days from request to acceptance: up to 5 gives 1, up to
        ' 15 gives 2, and longer gives 3, so 7 days gives 2. TM adds those days across the group.
        ' Rows come ordered by province, then distributor.
        Comando = New SqlCommand("Select " & CampoProvincia & " as ProvinciaSum,TablaProvincias.[prov-nom],ISNULL(EmpresasDistribuidoras.Entidad,'') as Entidad,FicherosXMLControlSolicitud.EmpresaEmisora,ISNULL(Comercializadoras.Entidad,'') as EntidadEntrante,Comercializadoras.Nombre as NombreEmisora,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) as CodigoProceso, (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 else 1 end) end) end) end) as TipoCliente,TarifasPeajes.Texto as TextoTarifa,TarifasAccesoCNE.TarifaXML,count(distinct convert(nvarchar(10),ficherosxmlcontrolsolicitud.EMPRESA) + '-' + CONVERT(nvarchar(10),ficherosxmlcontrolsolicitud.empresaemisora) + '-' + CONVERT(nvarchar(10),ficherosxmlcontrolsolicitud.empresadestino) + '-' + (case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) + '-' + ficherosxmlcontrolsolicitud.codigopaso + '-' + ficherosxmlcontrolsolicitud.codigosolicitud + '-' + ficherosxmlcontrolsolicitud.secuenciasolicitud + '-' + ficherosxmlcontrolsolicitud.codigocups + '-' + convert(nvarchar(10),ficherosxmlcontrolsolicitud.fechasolicitud,103) + '-' + ficherosxmlcontrolsolicitud.[version]) as TotalSolicitudes, (case when datediff(D,FicherosXMLControlSolicitud.fechasolicitud," & tmpAcepta & ".FechaAcepta) <= 5 then 1 else (case when datediff(D,FicherosXMLControlSolicitud.fechasolicitud," & tmpAcepta & ".FechaAcepta) <= 15 then 2 else 3 end ) end) as Retraso,sum(datediff(D,FicherosXMLControlSolicitud.fechasolicitud," & tmpAcepta & ".FechaAcepta)) as TM from " & tmpAcepta & " inner join FicherosXMLControlSolicitud on " & tmpAcepta & ".empresa=FicherosXMLControlSolicitud.empresa and " & tmpAcepta & ".Empresaemisora=FicherosXMLControlSolicitud.empresaemisora and " & tmpAcepta & ".empresadestino=FicherosXMLControlSolicitud.empresadestino and " & tmpAcepta & ".codigoproceso=FicherosXMLControlSolicitud.codigoproceso and " & tmpAcepta & ".codigopaso=FicherosXMLControlSolicitud.codigopaso and " & tmpAcepta & ".codigosolicitud=FicherosXMLControlSolicitud.codigosolicitud and " & tmpAcepta & ".secuenciasolicitud=FicherosXMLControlSolicitud.secuenciasolicitud and " & tmpAcepta & ".codigocups=FicherosXMLControlSolicitud.codigocups and " & tmpAcepta & ".fechasolicitud=FicherosXMLControlSolicitud.fechasolicitud and " & tmpAcepta & ".version=FicherosXMLControlSolicitud.version left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo  left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo group by " & CampoProvincia & ",TablaProvincias.[prov-nom],ISNULL(EmpresasDistribuidoras.Entidad,''),FicherosXMLControlSolicitud.EmpresaEmisora,ISNULL(Comercializadoras.Entidad,''),Comercializadoras.Nombre,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end), (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 else 1 end) end) end) end),TarifasPeajes.TExto,TarifasAccesoCNE.TarifaXML,(case when datediff(D,FicherosXMLControlSolicitud.fechasolicitud," & tmpAcepta & ".FechaAcepta) <= 5 then 1 else (case when datediff(D,FicherosXMLControlSolicitud.fechasolicitud," & tmpAcepta & ".FechaAcepta) <= 15 then 2 else 3 end ) end) order by " & CampoProvincia & ",ISNULL(EmpresasDistribuidoras.Entidad,'')", db)

        Dim DataAdapter As SqlDataAdapter
        DataAdapter = New SqlDataAdapter(Comando)
        Dim Datatable As DataTable
        Datatable = New DataTable
        DataAdapter.Fill(Datatable)
        ' The scratch table stays in the database after this returns, until the next call drops
        ' it.
        Return Datatable
    End Function

End Class

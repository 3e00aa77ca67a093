Imports System.Data.SqlClient

Partial Public Class frmFormulariosOCSUM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Accepted requests for one province, distributor, incoming retailer, change type, point
    ''' type and tariff, one item per delay band, from the same scratch table and grouped query
    ''' CrearFicheroAceptadas builds, the company passed as a parameter (run once per report and
    ''' kept in dvAceptadas). The twin of
    ''' GetRechazadas: with no rows it returns one empty item.
    ''' </summary>
    Public Function GetAceptadas(Provincia As String, Distribuidor As String, ComerEntrante As String, TipoCambio As String, TipoPunto As String, Tarifa As String) As List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas)
        Try
            If dvAceptadas Is Nothing Then
                Dim tmpAcepta As String
                ' The scratch table name includes company and user, so different users each get their
                ' own table.
                tmpAcepta = "TmpAceptadas" & Trim(CodigoEmpresa) & Trim(CodigoUsuario)
                ' The drop fails when the table does not exist yet, and that error is ignored. SELECT
                ' INTO below needs the table to be absent.
                Dim DCOrders As SqlCommand = New SqlCommand("Drop table " & tmpAcepta & "", db)
                ' A CommandTimeout of 0 lets the command wait without a time limit.
                DCOrders.CommandTimeout = 0
                Try
                    DCOrders.ExecuteNonQuery()
                Catch
                End Try


                ' Builds one row per request in the scratch table, with FechaAcepta as dd/MM/yyyy
                ' taken from the FechaAceptacion value, which is read as yyyy-MM-dd. Only steps 02
                ' (any process), A3 step 07 and C1/C2/E1 steps 09 and 11 count. A3 requests are kept
                ' only with no suspension, or dated outside the suspension window. Steps that also
                ' carry a CodigoMotivo data row are left out by the NOT IN key. CUPS codes match on
                ' their first 20 characters.
                DCOrders.CommandText = "Select  ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,ficherosxmlcontrolsolicitud.codigoproceso, ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ,ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version],max(right(DatosA.valor,2) + '/' + SUBSTRING(DatosA.valor,6,2) + '/' + left(DatosA.valor,4)) as FechaAcepta into " & tmpAcepta & " from FicherosXMLControlSolicitud " &
    "inner JOIN FicherosXMLControl as ControlA on FicherosXMLControlSolicitud.Empresa=ControlA.Empresa and FicherosXMLControlSolicitud.Codigoproceso=ControlA.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=ControlA.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(ControlA.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=ControlA.[Version] " &
    "left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado " &
    "left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso " &
    "left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] " &
    "inner join FicherosXMLDatos as DatosA on ControlA.empresa=DatosA.empresa and ControlA.codigoproceso=DatosA.codigoproceso and ControlA.codigopaso=DatosA.codigopaso and ControlA.codigosolicitud=DatosA.codigosolicitud and ControlA.secuenciasolicitud=DatosA.secuenciasolicitud and left(ControlA.codigocups,20)=left(DatosA.codigocups,20) and ControlA.FechaSolicitud=DatosA.FechaSolicitud and ControlA.Version=DatosA.Version  where FicherosXMLControlSolicitud.empresa=@Empresa and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) " &
    "and (FicherosXMLControlSolicitud.CodigoProceso <> 'A3' or abonados.suspensionsuministro is null or (ficherosxmlcontrolsolicitud.fechasolicitud<abonados.fechainisuspensionsuministro or (abonados.fechafinsuspensionsuministro is not null and FicherosXMLControlSolicitud.fechasolicitud>abonados.fechafinsuspensionsuministro))) and ( (ControlA.CodigoPaso='02')  or (ControlA.CodigoProceso='A3' and ControlA.CodigoPaso='07') or (ControlA.CodigoProceso='E1' and ControlA.CodigoPaso='09') or (ControlA.CodigoProceso='C1' and ControlA.CodigoPaso='09') or (ControlA.CodigoProceso='C2' and ControlA.CodigoPaso='09') or (ControlA.CodigoProceso='C1' and ControlA.CodigoPaso='11') or (ControlA.CodigoProceso='E1' and ControlA.CodigoPaso='11') or (ControlA.CodigoProceso='C2' and ControlA.CodigoPaso='11')) " &
    "and convert(datetime,SUBSTRING(DatosA.valor,9,2) + '/' + SUBSTRING(DatosA.valor,6,2) + '/' + left(DatosA.valor,4)) between @FechaIni and  @FechaFin and DatosA.Descripcion='FechaAceptacion' " &
    "and convert(nvarchar(10),DatosA.EmpresaEmisora) + '-' + convert(nvarchar(10),DatosA.EmpresaDestino) + '-' + DatosA.CodigoProceso + '-' + DatosA.CodigoPaso + '-' + Datosa.CodigoSolicitud + '-' + DatosA.SecuenciaSolicitud + '-' + DatosA.CodigoCups + '-' + convert(nvarchar(10),DatosA.FechaSolicitud,103) + '-' + DatosA.Version not in " &
    "(Select convert(nvarchar(10),DatosM.EmpresaEmisora) + '-' + convert(nvarchar(10),DatosM.EmpresaDestino) + '-' + DatosM.CodigoProceso + '-' + DatosM.CodigoPaso + '-' + DatosM.CodigoSolicitud + '-' + DatosM.SecuenciaSolicitud + '-' + DatosM.CodigoCups + '-' + convert(nvarchar(10),DatosM.FechaSolicitud,103) + '-' + DatosM.Version from FicherosXMLControlSolicitud " &
    "inner JOIN FicherosXMLControl as ControlM on FicherosXMLControlSolicitud.Empresa=ControlM.Empresa and FicherosXMLControlSolicitud.Codigoproceso=ControlM.CodigoProceso and FicherosXMLControlSolicitud.CodigoSolicitud=ControlM.CodigoSolicitud and left(FicherosXMLControlSolicitud.codigocups,20)=left(ControlM.CodigoCups,20) and FicherosXMLControlSolicitud.[version]=ControlM.[Version] " &
    "inner join FicherosXMLDatos as DatosM on ControlM.empresa=DatosM.empresa and ControlM.codigoproceso=DatosM.codigoproceso and ControlM.codigopaso=DatosM.codigopaso and ControlM.codigosolicitud=DatosM.codigosolicitud and ControlM.secuenciasolicitud=DatosM.secuenciasolicitud and left(ControlM.codigocups,20)=left(DatosM.codigocups,20) and ControlM.FechaSolicitud=DatosM.FechaSolicitud and ControlM.Version=DatosM.Version  where FicherosXMLControlSolicitud.empresa=@Empresa and (FicherosXMLControlSolicitud.CodigoProceso='C1' or FicherosXMLControlSolicitud.CodigoProceso='C2' or FicherosXMLControlSolicitud.CodigoProceso='A3' or ficherosxmlcontrolsolicitud.codigoproceso='E1' ) and ( (ControlM.CodigoPaso='02')  or (ControlM.CodigoProceso='A3' and ControlM.CodigoPaso='07') or (ControlM.CodigoProceso='E1' and ControlM.CodigoPaso='09') or (ControlM.CodigoProceso='C1' and ControlM.CodigoPaso='09') or (ControlM.CodigoProceso='C2' and ControlM.CodigoPaso='09') or (ControlM.CodigoProceso='C1' and ControlM.CodigoPaso='11') or (ControlM.CodigoProceso='E1' and ControlM.CodigoPaso='11') or (ControlM.CodigoProceso='C2' and ControlM.CodigoPaso='11')) " &
    "and DatosM.Descripcion='CodigoMotivo') " &
    "group by  ficherosxmlcontrolsolicitud.EMPRESA,ficherosxmlcontrolsolicitud.empresaemisora ,ficherosxmlcontrolsolicitud.empresadestino,ficherosxmlcontrolsolicitud.codigoproceso, ficherosxmlcontrolsolicitud.codigopaso,ficherosxmlcontrolsolicitud.codigosolicitud , ficherosxmlcontrolsolicitud.secuenciasolicitud , ficherosxmlcontrolsolicitud.codigocups ,ficherosxmlcontrolsolicitud.fechasolicitud, ficherosxmlcontrolsolicitud.[version] "
                DCOrders.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                DCOrders.Parameters.AddWithValue("@FechaIni", fechaIni)
                DCOrders.Parameters.AddWithValue("@FechaFin", fechaFin)

                ' The scratch table is left in place after this sub. The drop at the start of the next
                ' run removes it.
                DCOrders.ExecuteNonQuery()

                Dim Comando As SqlCommand
                ' Delay band: 5 days or fewer from fechasolicitud to FechaAcepta is 1, up to 15 is 2,
                ' otherwise 3. For example, 9 days falls in band 2. TipoCliente comes from pckw_ab
                ' with null taken as 0: up to 15 is 5, up to 50 is 4, up to 450 is 3, up to 10000 is
                ' 2, above that is 1. For example, 30 gives 4.
                Comando = New SqlCommand("Select " & CampoProvincia & " as ProvinciaSum,TablaProvincias.[prov-nom],ISNULL(EmpresasDistribuidoras.Entidad,'') as Entidad,FicherosXMLControlSolicitud.EmpresaEmisora,ISNULL(Comercializadoras.Entidad,'') as EntidadEntrante,Comercializadoras.Nombre as NombreEmisora,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) as CodigoProceso, (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 else 1 end) end) end) end) as TipoCliente,TarifasPeajes.Texto as TextoTarifa,TarifasAccesoCNE.TarifaXML,count(distinct convert(nvarchar(10),ficherosxmlcontrolsolicitud.EMPRESA) + '-' + CONVERT(nvarchar(10),ficherosxmlcontrolsolicitud.empresaemisora) + '-' + CONVERT(nvarchar(10),ficherosxmlcontrolsolicitud.empresadestino) + '-' + (case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end) + '-' + ficherosxmlcontrolsolicitud.codigopaso + '-' + ficherosxmlcontrolsolicitud.codigosolicitud + '-' + ficherosxmlcontrolsolicitud.secuenciasolicitud + '-' + ficherosxmlcontrolsolicitud.codigocups + '-' + convert(nvarchar(10),ficherosxmlcontrolsolicitud.fechasolicitud,103) + '-' + ficherosxmlcontrolsolicitud.[version]) as TotalSolicitudes, (case when datediff(D,FicherosXMLControlSolicitud.fechasolicitud," & tmpAcepta & ".FechaAcepta) <= 5 then 1 else (case when datediff(D,FicherosXMLControlSolicitud.fechasolicitud," & tmpAcepta & ".FechaAcepta) <= 15 then 2 else 3 end ) end) as Retraso,sum(datediff(D,FicherosXMLControlSolicitud.fechasolicitud," & tmpAcepta & ".FechaAcepta)) as TM from " & tmpAcepta & " inner join FicherosXMLControlSolicitud on " & tmpAcepta & ".empresa=FicherosXMLControlSolicitud.empresa and " & tmpAcepta & ".Empresaemisora=FicherosXMLControlSolicitud.empresaemisora and " & tmpAcepta & ".empresadestino=FicherosXMLControlSolicitud.empresadestino and " & tmpAcepta & ".codigoproceso=FicherosXMLControlSolicitud.codigoproceso and " & tmpAcepta & ".codigopaso=FicherosXMLControlSolicitud.codigopaso and " & tmpAcepta & ".codigosolicitud=FicherosXMLControlSolicitud.codigosolicitud and " & tmpAcepta & ".secuenciasolicitud=FicherosXMLControlSolicitud.secuenciasolicitud and " & tmpAcepta & ".codigocups=FicherosXMLControlSolicitud.codigocups and " & tmpAcepta & ".fechasolicitud=FicherosXMLControlSolicitud.fechasolicitud and " & tmpAcepta & ".version=FicherosXMLControlSolicitud.version left join Abonados on FicherosXMLControlSolicitud.empresa=Abonados.empresa and FicherosXMLControlSolicitud.CodigoCliente=Abonados.Codabonado left join [abonados historico] on ficherosxmlcontrolsolicitud.empresa=[abonados historico].empresa and [abonados historico].cambiotd=1 and ficherosxmlcontrolsolicitud.codigocliente=[abonados historico].codabonado and ficherosxmlcontrolsolicitud.fechasolicitud<[abonados historico].fechatraspaso left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.Provinciasum=TablaProvincias.[prov-cod] left join EmpresasDistribuidoras on Abonados.empresa=EmpresasDistribuidoras.empresa and Abonados.EmpPeaje=EmpresasDistribuidoras.codigo  left join Comercializadoras on FicherosXMLControlSolicitud.empresa=Comercializadoras.empresa and FicherosXMLControlSolicitud.empresaEmisora=Comercializadoras.codigo left join TarifasPeajes on (case isnull([abonados historico].empresa,0) when 0 then Abonados.empresa else [abonados historico].empresa end)=TarifasPeajes.empresa and (case isnull([abonados historico].empresa,0) when 0 then Abonados.tarifapeaje else [abonados historico].tarifapeaje end)=TarifasPeajes.Codigo left join TarifasAccesoCNE on TarifasPeajes.empresa=TarifasAccesoCNE.empresa and TarifasPeajes.Codigo=TarifasAccesoCNE.Codigo group by " & CampoProvincia & ",TablaProvincias.[prov-nom],ISNULL(EmpresasDistribuidoras.Entidad,''),FicherosXMLControlSolicitud.EmpresaEmisora,ISNULL(Comercializadoras.Entidad,''),Comercializadoras.Nombre,(case FicherosXMLControlSolicitud.CodigoProceso when 'A3' then 'A3'  when 'E1' then 'E1' else 'C' end), (Case when isnull(Abonados.pckw_ab,0) <=15 then 5 else (Case when isnull(Abonados.pckw_ab,0) <=50 then 4 else (Case when isnull(Abonados.pckw_ab,0) <=450 then 3 else (Case when isnull(Abonados.pckw_ab,0) <=10000 then 2 else 1 end) end) end) end),TarifasPeajes.TExto,TarifasAccesoCNE.TarifaXML,(case when datediff(D,FicherosXMLControlSolicitud.fechasolicitud," & tmpAcepta & ".FechaAcepta) <= 5 then 1 else (case when datediff(D,FicherosXMLControlSolicitud.fechasolicitud," & tmpAcepta & ".FechaAcepta) <= 15 then 2 else 3 end ) end) order by " & CampoProvincia & ",ISNULL(EmpresasDistribuidoras.Entidad,'')", db)
                Dim DataAdapter As New SqlDataAdapter(Comando)
                Dim dtCU As New DataTable
                DataAdapter.Fill(dtCU)
                For Each dtr As DataRow In dtCU.Rows
                    If dtr("CodigoProceso").ToString = "A3" Then
                        dtr("CodigoProceso") = "C4"
                    ElseIf dtr("CodigoProceso").ToString = "E1" Then
                        dtr("CodigoProceso") = "C6"
                    Else
                        dtr("CodigoProceso") = "C3"
                    End If
                Next
                dvAceptadas = New DataView(dtCU)
            End If
            Dim list As New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas)
            For Retraso As Integer = 1 To 3
                dvAceptadas.RowFilter = "ProvinciaSum = '" & Provincia & "' and Entidad = '" & Distribuidor & "' and EmpresaEmisora = '" & ComerEntrante & "' and CodigoProceso = '" & TipoCambio & "' and TipoCliente = '" & TipoPunto & "' and TarifaXML = '" & Tarifa & "' and retraso=" & Retraso & " "
                If dvAceptadas.Count = 0 Then Continue For
                Dim fila As DataRowView = dvAceptadas(0)
                list.Add(DetalleAceptadas(fila("Retraso"), fila("TotalSolicitudes"), fila("TM")))
            Next
            If Not (list.Any()) Then
                list.Add(New MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas)
            End If
            Return list
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas)
        End Try
    End Function

    ''' <summary>
    ''' Accepted requests of the distributor's own table (TablaPropia) for one combination of the
    ''' seven keys, accepted between fechaIni and fechaFin and not rejected, with the same tipo
    ''' filters as GetActivacionDirectas. The first matching band is returned, or an empty item.
    ''' </summary>
    Function GetAceptadasDirectas(ByVal Provincia As String, ByVal Distribuidor As String, ByVal CEntrada As String, ByVal CSalida As String, ByVal TipoCambio As String, ByVal TipoPunto As String, ByVal Tarifa As String) As MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas
        Try
            Dim fila As DataRow = FilaPropia("FechaAceptacion", "Rechazadas=0", Provincia, Distribuidor, CEntrada, CSalida, TipoCambio, TipoPunto, Tarifa)
            If fila Is Nothing Then Return New MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas
            Return DetalleAceptadas(fila("Retraso"), fila("Solicitudes"), fila("TM"))
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return New MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas
        End Try
    End Function

    ''' <summary>
    ''' Rejected requests of TablaPropia for one combination of the seven keys, rejected between
    ''' fechaIni and fechaFin. The first matching band is returned, or an empty item.
    ''' </summary>
    Function GetRechazadasDirectas(ByVal Provincia As String, ByVal Distribuidor As String, ByVal CEntrada As String, ByVal CSalida As String, ByVal TipoCambio As String, ByVal TipoPunto As String, ByVal Tarifa As String) As MensajeSolicitudesRealizadasDatosSolicitudesDetalleRechazadas
        Try
            Dim fila As DataRow = FilaPropia("FechaRechazo", "Rechazadas<>0", Provincia, Distribuidor, CEntrada, CSalida, TipoCambio, TipoPunto, Tarifa)
            Dim item As New MensajeSolicitudesRealizadasDatosSolicitudesDetalleRechazadas
            If fila Is Nothing Then Return item
            item.TipoRetraso = TipoRetraso(fila("Retraso"))
            item.TMSolicitudesRechazadas = TMBanda(fila("Retraso"), fila("Solicitudes"), fila("TM"))
            item.NumSolicitudesRechazadas = fila("Solicitudes").ToString
            Return item
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return New MensajeSolicitudesRealizadasDatosSolicitudesDetalleRechazadas
        End Try
    End Function

    ''' <summary>
    ''' Groups TablaPropia by the seven keys and the delay band of the days from fechasolicitud to
    ''' the given date column (up to 5 days band 1, up to 15 band 2, else band 3), for rows whose
    ''' date falls between fechaIni and fechaFin, and returns the first row of the combination.
    ''' </summary>
    Private Function FilaPropia(ByVal columnaFecha As String, ByVal condicion As String, ByVal Provincia As String, ByVal Distribuidor As String, ByVal CEntrada As String, ByVal CSalida As String, ByVal TipoCambio As String, ByVal TipoPunto As String, ByVal Tarifa As String) As DataRow
        Dim dias As String = "datediff(D,fechasolicitud," & columnaFecha & ")"
        Dim banda As String = "(case when " & dias & " <= 5 then 1 else (case when " & dias & " <= 15 then 2 else 3 end) end)"
        Dim filtroTipo As String = ""
        If AltaDirecta = 1 And CambiosSuministros = 1 Then
            filtroTipo = ""
        ElseIf AltaDirecta = 1 Then
            filtroTipo = " and tipo<>1"
        Else
            filtroTipo = " and tipo<>2 and tipo<>3"
        End If
        Dim Comando As New SqlCommand("Select Provincia,Distribuidor,CEntrada,TipoCambio,CSalida,TipoPunto,Tarifa,sum(Solicitudes) as Solicitudes, " & banda & " as Retraso, sum(" & dias & ") as TM from " & TablaPropia &
                                      " where " & condicion & filtroTipo & " and " & columnaFecha & " between @FechaIni and @FechaFin and Provincia=@Provincia and Distribuidor=@Distribuidor and CEntrada=@CEntrada and CSalida=@CSalida and TipoCambio=@TipoCambio and TipoPunto=@TipoPunto and Tarifa=@Tarifa" &
                                      " group by Provincia,Distribuidor,CEntrada,TipoCambio,CSalida,TipoPunto,Tarifa, " & banda, db)
        Comando.Parameters.AddWithValue("@FechaIni", fechaIni)
        Comando.Parameters.AddWithValue("@FechaFin", fechaFin)
        Comando.Parameters.AddWithValue("@Provincia", Provincia)
        Comando.Parameters.AddWithValue("@Distribuidor", Distribuidor)
        Comando.Parameters.AddWithValue("@CEntrada", CEntrada)
        Comando.Parameters.AddWithValue("@CSalida", CSalida)
        Comando.Parameters.AddWithValue("@TipoCambio", TipoCambio)
        Comando.Parameters.AddWithValue("@TipoPunto", TipoPunto)
        Comando.Parameters.AddWithValue("@Tarifa", Tarifa)
        Dim tabla As New DataTable
        Dim adaptador As New SqlDataAdapter(Comando)
        adaptador.Fill(tabla)
        If tabla.Rows.Count = 0 Then Return Nothing
        Return tabla.Rows(0)
    End Function

    Private Function DetalleAceptadas(ByVal retraso As Object, ByVal total As Object, ByVal tm As Object) As MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas
        Dim item As New MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas
        item.TipoRetraso = TipoRetraso(retraso)
        item.TMSolicitudesAceptadas = TMBanda(retraso, total, tm)
        item.NumSolicitudesAceptadas = total.ToString
        Return item
    End Function

    ''' <summary>Band 1 is "00", band 2 "05" and band 3 "15".</summary>
    Private Shared Function TipoRetraso(ByVal retraso As Object) As String
        If retraso = 1 Then Return "00"
        If retraso = 2 Then Return "05"
        Return "15"
    End Function

    ''' <summary>Average days of the band, rounded; 0 for band 1 or with no requests.</summary>
    Private Shared Function TMBanda(ByVal retraso As Object, ByVal total As Object, ByVal tm As Object) As Double
        If IsDBNull(total) OrElse total = 0 OrElse retraso = 1 OrElse IsDBNull(tm) Then Return 0
        Return RoundSys(Math.Abs(tm) / total, 0)
    End Function

End Class

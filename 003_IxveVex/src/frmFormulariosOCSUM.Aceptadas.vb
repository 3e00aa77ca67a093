Imports System.Data.SqlClient

Partial Public Class frmFormulariosOCSUM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Accepted requests for one province, distributor, incoming retailer, change type, point
    ''' type and tariff, one item per delay band, from TablaAceptadas, the scratch table and grouped
    ''' query of CrearFicheroAceptadas (run once per report and kept in dvAceptadas). The twin of
    ''' GetRechazadas: with no rows it returns one empty item.
    ''' </summary>
    Public Function GetAceptadas(Provincia As String, Distribuidor As String, ComerEntrante As String, TipoCambio As String, TipoPunto As String, Tarifa As String) As List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas)
        Try
            If dvAceptadas Is Nothing Then
                Dim dtCU As DataTable = TablaAceptadas()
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
                ' Rows that differ only in names or tariff texts outside the filter are added up.
                list.Add(DetalleAceptadas(Retraso, dvAceptadas.Table.Compute("Sum(TotalSolicitudes)", dvAceptadas.RowFilter), dvAceptadas.Table.Compute("Sum(TM)", dvAceptadas.RowFilter)))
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
    ''' filters as GetActivacionDirectas. One item per delay band that has rows, or none.
    ''' </summary>
    Function GetAceptadasDirectas(ByVal Provincia As String, ByVal Distribuidor As String, ByVal CEntrada As String, ByVal CSalida As String, ByVal TipoCambio As String, ByVal TipoPunto As String, ByVal Tarifa As String) As List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas)
        Dim list As New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas)
        Try
            For Each fila As DataRow In FilasPropia("FechaAceptacion", "Rechazadas=0", Provincia, Distribuidor, CEntrada, CSalida, TipoCambio, TipoPunto, Tarifa)
                list.Add(DetalleAceptadas(fila("Retraso"), fila("Solicitudes"), fila("TM")))
            Next
            Return list
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleAceptadas)
        End Try
    End Function

    ''' <summary>
    ''' Rejected requests of TablaPropia for one combination of the seven keys, rejected between
    ''' fechaIni and fechaFin. One item per delay band that has rows, or none.
    ''' </summary>
    Function GetRechazadasDirectas(ByVal Provincia As String, ByVal Distribuidor As String, ByVal CEntrada As String, ByVal CSalida As String, ByVal TipoCambio As String, ByVal TipoPunto As String, ByVal Tarifa As String) As List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleRechazadas)
        Dim list As New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleRechazadas)
        Try
            For Each fila As DataRow In FilasPropia("FechaRechazo", "Rechazadas<>0", Provincia, Distribuidor, CEntrada, CSalida, TipoCambio, TipoPunto, Tarifa)
                Dim item As New MensajeSolicitudesRealizadasDatosSolicitudesDetalleRechazadas
                item.TipoRetraso = TipoRetraso(fila("Retraso"))
                item.TMSolicitudesRechazadas = TMBanda(fila("Retraso"), fila("Solicitudes"), fila("TM"))
                item.NumSolicitudesRechazadas = fila("Solicitudes").ToString
                list.Add(item)
            Next
            Return list
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return New List(Of MensajeSolicitudesRealizadasDatosSolicitudesDetalleRechazadas)
        End Try
    End Function

    ''' <summary>
    ''' Groups TablaPropia by the seven keys and the delay band of the days from fechasolicitud to
    ''' the given date column (up to 5 days band 1, up to 15 band 2, else band 3), for rows whose
    ''' date falls between fechaIni and fechaFin, and returns the combination's rows, one per band,
    ''' in band order.
    ''' </summary>
    Private Function FilasPropia(ByVal columnaFecha As String, ByVal condicion As String, ByVal Provincia As String, ByVal Distribuidor As String, ByVal CEntrada As String, ByVal CSalida As String, ByVal TipoCambio As String, ByVal TipoPunto As String, ByVal Tarifa As String) As DataRow()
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
        Return tabla.Select("", "Retraso")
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

' Builds the pending-activation entries for one combination of province, distributor, entry, exit,
' change type, point type and tariff, with one entry per delay band. It reads the Datos flags to
' choose one of three SQL texts, which differ only in the tipo values they leave out. It runs the
' chosen query with Datos.fechaFin as the cutoff and loads the grouped rows into a DataTable. A
' DataView then filters those rows once per band, and Compute adds up each band's pending count.
Imports System.Data.SqlClient
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml.Serialization
Imports IxveVex.Formularios
Imports SybeVio

Partial Public Class frmFormulariosOCSUM

    Function GetPendienteActivacionDirectas(ByVal Provincia As String, ByVal Distribuidor As String, ByVal CEntrada As String, ByVal CSalida As String, ByVal TipoCambio As String, ByVal TipoPunto As String, ByVal Tarifa As String) As List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetallePdteActivacion)
        Dim lista As New List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetallePdteActivacion)
        Try

            Dim consulta As SqlCommand
            ' Both flags at 1 keep every tipo. AltaDirecta alone leaves out tipo 1. Any other
            ' case, for example AltaDirecta 0 with CambiosSuministros 1, leaves out tipo 2 and 3.
            If Datos.AltaDirecta = 1 And Datos.CambiosSuministros = 1 Then
                ' A row counts as pending only if it was neither activated nor rejected on or
                ' before fechaFin. RetrasoActivadas is grouped too, so each result row carries a
                ' single Retraso value for the band filter to test.
                consulta = New SqlCommand("Select Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa,sum(PdteActivacion) as PdteActivacion, RetrasoActivadas as Retraso,sum(TMActivadas) as TM from " & Datos.TablaPropia & " where  PdteActivacion<>0 and (FechaActivacion is null or FechaActivacion>@fechaFin) and (FechaRechazo is null or FechaRechazo>@fechaFin) group by Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa, RetrasoActivadas ", Datos.db)
            ElseIf Datos.AltaDirecta = 1 Then
                consulta = New SqlCommand("Select Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa,sum(PdteActivacion) as PdteActivacion, RetrasoActivadas as Retraso,sum(TMActivadas) as TM from " & Datos.TablaPropia & " where tipo<>1 and PdteActivacion<>0 and (FechaActivacion is null or FechaActivacion>@fechaFin) and (FechaRechazo is null or FechaRechazo>@fechaFin) group by Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa, RetrasoActivadas ", Datos.db)
            Else
                consulta = New SqlCommand("Select Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa,sum(PdteActivacion) as PdteActivacion, RetrasoActivadas as Retraso,sum(TMActivadas) as TM from " & Datos.TablaPropia & " where tipo<>2 and tipo<>3 and PdteActivacion<>0 and (FechaActivacion is null or FechaActivacion>@fechaFin) and (FechaRechazo is null or FechaRechazo>@fechaFin) group by Provincia,Nombreprovincia,Distribuidor,NombreDistribuidor,CEntrada,NombreCEntrada,TipoCambio,CSalida,NombreCSalida,TipoPunto,Tarifa,NombreTarifa, RetrasoActivadas ", Datos.db)
            End If
            ' The same single parameter serves whichever of the three query texts was chosen.
            consulta.Parameters.AddWithValue("@fechaFin", Datos.fechaFin)

            Dim da As New SqlDataAdapter(consulta)
            Dim ds As New DataTable
            da.Fill(ds)
            ' A view of its own, kept apart from the one GetPendienteActivacion keeps in
            ' dvPendientesActivacion.
            Dim dvPendientesActivacion As New DataView(ds)
            ' Each value is wrapped in single quotes, so the DataView compares these columns as
            ' text against the arguments exactly as passed.
            Dim filtro As String = "Provincia = '" & Provincia & "' and Distribuidor = '" & Distribuidor & "' and CEntrada = '" & CEntrada & "' and CSalida='" & CSalida & "' and TipoCambio = '" & TipoCambio & "' and TipoPunto = '" & TipoPunto & "' and Tarifa = '" & Tarifa & "' "
            ' Rows are also grouped by RetrasoActivadas: one entry per delay band that has rows, in
            ' band order, with the band's rows added up. Retraso 1 gives "00", 2 gives "05", and
            ' any other value gives "15". No match gives no entry.
            For x As Integer = 1 To 3
                ' For example, x = 1 adds "Retraso=1", while x = 3 adds "Retraso<>1 and
                ' Retraso<>2".
                dvPendientesActivacion.RowFilter = filtro & " and " & If(x < 3, "Retraso=" & x, "Retraso<>1 and Retraso<>2")
                If dvPendientesActivacion.Count = 0 Then Continue For
                Dim mPend As New IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetallePdteActivacion
                mPend.TipoRetraso = TipoRetraso(x)
                ' The same filter string is passed to Compute, so the sum covers every grouped row
                ' in the band. For example, rows holding 3 and 4 give "7".
                mPend.NumSolicitudesPdteActivacion = ds.Compute("Sum(PdteActivacion)", dvPendientesActivacion.RowFilter).ToString
                ' No incident count is taken from the query, so this is always 0 here.
                mPend.NumIncidencias = 0
                lista.Add(mPend)
            Next
        Catch ex As Exception
            ' Any error is shown to the user, and no entry is returned.
            MessageBox.Show(ex.Message)
            ' A fresh list also drops any entries added before the failure.
            lista = New List(Of IxveVex.MensajeSolicitudesRealizadasDatosSolicitudesDetallePdteActivacion)
        End Try
        Return lista
    End Function
End Class

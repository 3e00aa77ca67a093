Imports System.Data.SqlClient

Partial Public Class frmConsutalFacturasMLPerfiladasNuevo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grids take their columns from the tables bound to them, as in
    ''' frmConsultaFacturasMLPerfiladosPorPeriodos, so there is nothing to set up beforehand.
    ''' </summary>
    Private Sub ConfigurarGrid()
        On Error GoTo Err_Renamed

Err_Renamed:
        ' Control reaches this label both by falling through and from the error handler, so
        ' checking Err.Number keeps the normal path silent.
        If Err.Number <> 0 Then
            MessageBox.Show(Err.Description, My.Application.Info.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Stores the hourly profiled consumption shown in grid (one row per day and aggregation)
    ''' in ConsumosPerfiladosREE for the chosen year and month. Rows already stored for that month
    ''' are replaced when chkSobreescribir is checked; otherwise the month is left as it is.
    ''' </summary>
    Private Sub TraspasoConsumosPerfilados()
        ' TablaDeGrid copies a DataView into a new table, so only the rows the view currently
        ' shows are stored.
        Dim tabla As DataTable = TablaDeGrid(Me.grid.DataSource)
        ' An empty or unbound grid stops here, before anything is counted or deleted.
        If tabla Is Nothing OrElse tabla.Rows.Count = 0 Then Exit Sub
        ' PrepararMesREE has already told the user when the month holds rows and overwrite is off,
        ' so this only stops. It also opens the connection that the inserts below use.
        If Not PrepararMesREE("ConsumosPerfiladosREE") Then Exit Sub

        ' Day and aggregation are written as DIA and CODIGO. The 25 hour columns are added by the
        ' loop below.
        Dim columnas As String = "EMPRESA,AÑO,MES,DIA,CODIGO"
        Dim valores As String = "@EMPRESA,@AÑO,@MES,@DIA,@CODIGO"
        ' Each h pairs a column with a parameter. For example, h = 7 adds CC_Activa07 and @H7, so
        ' the lists end with CC_Activa25 and @H25.
        For h As Integer = 1 To 25
            columnas &= ",CC_Activa" & h.ToString("00")
            valores &= ",@H" & h
        Next
        For Each fila As DataRow In tabla.Rows
            ' Each row is inserted on its own, with no enclosing transaction. If one insert
            ' throws, the earlier rows stay stored, and with overwrite on, the month's old rows
            ' are already deleted.
            Dim cmd As New SqlCommand("INSERT INTO ConsumosPerfiladosREE (" & columnas & ") VALUES (" & valores & ")", db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            ' A non-numeric year or month makes Integer.Parse throw. PrepararMesREE parses the
            ' same fields first, so that failure comes before any delete.
            cmd.Parameters.Add("@AÑO", SqlDbType.Int).Value = Integer.Parse(txtAño.Text)
            cmd.Parameters.Add("@MES", SqlDbType.Int).Value = Integer.Parse(cmbMes.Text)
            cmd.Parameters.Add("@DIA", SqlDbType.Int).Value = fila("DIA")
            cmd.Parameters.Add("@CODIGO", SqlDbType.NVarChar).Value = fila("AGREGACION")
            For h As Integer = 1 To 25
                ' Every row must have all 25 CC_Activa columns, or the lookup by name throws.
                cmd.Parameters.Add("@H" & h, SqlDbType.Float).Value = fila("CC_Activa" & h.ToString("00"))
            Next
            cmd.ExecuteNonQuery()
        Next
    End Sub

    ''' <summary>
    ''' Stores the per-client, per-period consumption shown in gridClientes in CONSUMOSCLIENTESREE
    ''' for the chosen year and month, with the columns btnCargarDesdeBD_Click reads back.
    ''' </summary>
    Private Sub TraspasoConsumosClientesPorPeriodos()
        Dim tabla As DataTable = TablaDeGrid(Me.gridClientes.DataSource)
        If tabla Is Nothing OrElse tabla.Rows.Count = 0 Then Exit Sub
        If Not PrepararMesREE("CONSUMOSCLIENTESREE") Then Exit Sub

        ' Some grid columns feed differently named table columns. FechaDesde and FechaHasta go to
        ' FechaLecturaAnt and FechaLectura, CodigoTarifa goes to Tarifa, Tarifa goes to
        ' NombreTarifa, and Telegestionado goes to Telegestion.
        Dim columnas As String = "Empresa,Cliente,Año,Mes,FechaLecturaAnt,FechaLectura,Tarifa,NombreTarifa,Potencia,NivelTension,Comercializadora,CUPS,Agregacion,Telegestion"
        Dim valores As String = "@Empresa,@Cliente,@Año,@Mes,@FechaDesde,@FechaHasta,@Tarifa,@NombreTarifa,@Potencia,@NivelTension,@Comercializadora,@CUPS,@Agregacion,@Telegestion"
        ' Six periods add 12 columns. For example, p = 3 adds ActivaP3 and ReactivaP3.
        For p As Integer = 1 To 6
            columnas &= ",ActivaP" & p & ",ReactivaP" & p
            valores &= ",@ActivaP" & p & ",@ReactivaP" & p
        Next
        For Each fila As DataRow In tabla.Rows
            Dim cmd As New SqlCommand("INSERT INTO CONSUMOSCLIENTESREE (" & columnas & ") VALUES (" & valores & ")", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = fila("Cliente")
            cmd.Parameters.Add("@Año", SqlDbType.Int).Value = Integer.Parse(txtAño.Text)
            cmd.Parameters.Add("@Mes", SqlDbType.Int).Value = Integer.Parse(cmbMes.Text)
            ' FechaONulo stores a missing or unreadable date as NULL instead of failing the
            ' insert.
            cmd.Parameters.Add("@FechaDesde", SqlDbType.DateTime).Value = FechaONulo(fila("FechaDesde"))
            cmd.Parameters.Add("@FechaHasta", SqlDbType.DateTime).Value = FechaONulo(fila("FechaHasta"))
            cmd.Parameters.Add("@Tarifa", SqlDbType.Int).Value = fila("CodigoTarifa")
            cmd.Parameters.Add("@NombreTarifa", SqlDbType.NVarChar).Value = fila("Tarifa")
            cmd.Parameters.Add("@Potencia", SqlDbType.Float).Value = fila("Potencia")
            cmd.Parameters.Add("@NivelTension", SqlDbType.NVarChar).Value = fila("NivelTension")
            cmd.Parameters.Add("@Comercializadora", SqlDbType.NVarChar).Value = fila("Comercializadora")
            cmd.Parameters.Add("@CUPS", SqlDbType.NVarChar).Value = fila("CUPS")
            cmd.Parameters.Add("@Agregacion", SqlDbType.NVarChar).Value = fila("Agregacion")
            cmd.Parameters.Add("@Telegestion", SqlDbType.NVarChar).Value = fila("Telegestionado")
            For p As Integer = 1 To 6
                cmd.Parameters.Add("@ActivaP" & p, SqlDbType.Float).Value = fila("ActivaP" & p)
                cmd.Parameters.Add("@ReactivaP" & p, SqlDbType.Float).Value = fila("ReactivaP" & p)
            Next
            cmd.ExecuteNonQuery()
        Next
    End Sub

    ''' <summary>
    ''' True when the month may be written: it holds no rows yet, or chkSobreescribir is checked
    ''' and its rows have just been deleted.
    ''' </summary>
    Private Function PrepararMesREE(ByVal nombreTabla As String) As Boolean
        ' The table name is concatenated into the SQL text because it cannot be a parameter. Both
        ' callers pass fixed names.
        Dim cmd As New SqlCommand("SELECT COUNT(*) FROM " & nombreTabla & " WHERE EMPRESA=@EMPRESA AND AÑO=@AÑO AND MES=@MES", db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@AÑO", SqlDbType.Int).Value = Integer.Parse(txtAño.Text)
        cmd.Parameters.Add("@MES", SqlDbType.Int).Value = Integer.Parse(cmbMes.Text)
        ' The connection is opened only if needed and is left open for the caller's inserts.
        If db.State <> ConnectionState.Open Then db.Open()
        ' A count of 0 means the month is not stored yet, so writing goes ahead without a delete.
        If CInt(cmd.ExecuteScalar()) = 0 Then Return True
        If Not chkSobreescribir.Checked Then
            MessageBox.Show("Ya existen datos guardados para ese mes", "Welnerio")
            Return False
        End If
        ' The same command and parameters are reused with only the text changed, so the delete
        ' removes exactly the rows just counted.
        cmd.CommandText = "DELETE FROM " & nombreTabla & " WHERE EMPRESA=@EMPRESA AND AÑO=@AÑO AND MES=@MES"
        cmd.ExecuteNonQuery()
        Return True
    End Function

    Private Shared Function TablaDeGrid(ByVal origen As Object) As DataTable
        ' A DataView becomes a table of its visible rows. A source that is neither a view nor a
        ' table gives Nothing, which callers treat as nothing to store.
        If TypeOf origen Is DataView Then Return CType(origen, DataView).ToTable()
        Return TryCast(origen, DataTable)
    End Function

    Private Shared Function FechaONulo(ByVal valor As Object) As Object
        ' IsDate accepts DateTime values and date strings. DBNull and anything else become NULL.
        If IsDate(valor) Then Return CDate(valor)
        Return DBNull.Value
    End Function

End Class

Imports System.Data.SqlClient

''' <summary>
''' Lists the electricity-tax settlement that frmConsulFacturasIE (option 34) saves in
''' IELiquidaciones for an exercise, period and region, and prints it with crInformeLiqui.
''' </summary>
Public Class frmInformeLiqui

    ''' <summary>
    ''' Holds the rows of the last search. It stays Nothing until Visualizar reaches its query, so
    ''' printing before any search only shows the no-records message.
    ''' </summary>
    Dim dtDatos As DataTable

    Private Sub frmInformeLiqui_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Fills the region combo for the current company. Its Codigo values are what
            ' Visualizar later sends as @Comunidad.
            Dim cmd As New SqlCommand("SELECT Codigo, Descripcion FROM IEComunidades WHERE Empresa=@EMPRESA", db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            Dim da As New SqlDataAdapter(cmd)
            Dim dt As New DataTable
            da.Fill(dt)
            cbCom.DataSource = dt
            cbCom.DisplayMember = "Descripcion"
            cbCom.ValueMember = "Codigo"
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        Try
            ' Text that passes IsNumeric but is not a whole number, such as a decimal, makes
            ' Integer.Parse below throw, and the Catch shows that error.
            If Not IsNumeric(txtEjer.Text) Then
                MessageBox.Show("Debe introducir un Ejercicio", "Welnerio")
                txtEjer.Focus()
                Exit Sub
            End If
            ' The period is normalised before checking, so " t2 " becomes "2T" and "3" becomes
            ' "03". Anything unreadable comes back empty and stops here.
            Dim Periodo As String = PeriodoLiquidacion(txtPer.Text)
            If Periodo = "" Then
                MessageBox.Show("Debe seleccionar un Periodo", "Welnerio")
                txtPer.Focus()
                Exit Sub
            End If
            If cbCom.SelectedValue Is Nothing Then
                MessageBox.Show("Debe seleccionar una Comunidad", "Welnerio")
                Exit Sub
            End If
            ' The box shows the period as it was searched, so "T1" is rewritten as "1T".
            txtPer.Text = Periodo
            Dim cmd As New SqlCommand("SELECT * FROM IELiquidaciones where Empresa=@Empresa AND Ejercicio=@Ejercicio AND Periodo=@Periodo AND Comunidad=@Comunidad", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Ejercicio", SqlDbType.Int).Value = Integer.Parse(txtEjer.Text)
            cmd.Parameters.Add("@Periodo", SqlDbType.NVarChar).Value = Periodo
            cmd.Parameters.Add("@Comunidad", SqlDbType.Int).Value = Integer.Parse(cbCom.SelectedValue)
            Dim da As New SqlDataAdapter(cmd)
            ' A new table on each search keeps rows from an earlier search out. A search with no
            ' match leaves it empty, and Imprimir then refuses to print.
            dtDatos = New DataTable
            da.Fill(dtDatos)
            gridDatos.SetDataBinding(dtDatos, "", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' The period as frmConsulFacturasIE stores it: "T1" or "1T" is "1T" (to 4T), a month number
    ''' is two digits ("3" is "03"); anything else gives "".
    ''' </summary>
    Private Function PeriodoLiquidacion(ByVal Texto As String) As String
        Dim Periodo As String = Texto.Trim.ToUpper
        Select Case Periodo
            Case "1T", "T1", "2T", "T2", "3T", "T3", "4T", "T4"
                ' Removing T and then appending it turns both "T3" and "3T" into "3T".
                Return Periodo.Replace("T", "") & "T"
            Case Else
                Dim P As Integer
                If Integer.TryParse(Periodo, P) = False Then Return ""
                ' Any integer passes: "7" gives "07" and "12" stays "12".
                Return P.ToString("00")
        End Select
    End Function

    Private Sub Imprimir_Click(sender As Object, e As EventArgs) Handles Imprimir.Click
        Try
            If dtDatos Is Nothing OrElse dtDatos.Rows.Count = 0 Then
                MessageBox.Show("No hay registros que mostrar", "Welnerio")
                Exit Sub
            End If
            Dim Informe As New crInformeLiqui
            ' The report reads the same table the grid shows, so it prints exactly the rows on
            ' screen.
            Informe.SetDataSource(dtDatos)
            crv.ReportSource = Informe
            ' The viewer covers the whole form over the grid until Salir hides it.
            crv.Dock = DockStyle.Fill
            crv.BringToFront()
            crv.Visible = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        ' A first click only hides the report viewer.
        If crv.Visible = True Then
            crv.Visible = False
        Else
            Me.Close()
        End If
    End Sub
End Class

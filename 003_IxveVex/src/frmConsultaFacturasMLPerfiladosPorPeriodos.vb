' Shows each client's billed hourly consumption for a chosen date range, optionally for one
' client, grouped into six tariff periods with a total, and can export that grid to Excel. Mostrar
' runs three queries: daily hourly sums per client and tariff, one descriptive row per client, and
' the hour-to-period calendar. It then adds each hour's consumption to the client's period column
' chosen by the calendar for that day and tariff. The date text boxes and pickers keep each other
' in step, and the client code is checked against the subscriber table when the box loses focus. A
' pop-up search grid, opened by three buttons, fills in the client code and name, and Visualizar
' asks for both dates before calling Mostrar.
Imports System.Data.SqlClient
Imports System.IO
Imports C1.C1Excel
Imports ClosedXML.Excel
Imports System.Data.OleDb
Imports System.Math
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Public Class frmConsultaFacturasMLPerfiladosPorPeriodos
    ''' <summary>
    ''' Results of the latest client search. btnBuscarCliente1_Click fills it,
    ''' gridBusquedas_DoubleClick reads its row count, and it is set to Nothing when the pop-up is
    ''' toggled off.
    ''' </summary>
    Dim dtBusquedas As DataTable
    Dim sSqlImp As String
    Dim sSqlImp2 As String

    Dim dv As DataView

    Private dtDatos As New DataTable

    Private Sub btnMostrarDatos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error GoTo Err_Renamed
        Call Mostrar()
Err_Renamed:
        If Err.Number <> 0 Then
            MessageBox.Show(Err.Description, My.Application.Info.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If Err.Number = -2147168237 Then
                Resume Next
            End If
        End If
    End Sub
    Private Sub frmConsultaAgregaciones_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' No Exit Sub comes before the label, so the normal path falls through into Err_Renamed.
        ' The Err.Number <> 0 test keeps that fall-through silent, so a message appears only after
        ' a real error.
        On Error GoTo Err_Renamed
        Call ConfigurarGrid()
Err_Renamed:
        If Err.Number <> 0 Then
            MessageBox.Show(Err.Description, My.Application.Info.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If Err.Number = -2147168237 Then
                Resume Next
            End If
        End If


    End Sub
    Private Sub ConfigurarGrid()
        On Error GoTo Err_Renamed

Err_Renamed:
        If Err.Number <> 0 Then
            MessageBox.Show(Err.Description, My.Application.Info.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If Err.Number = -2147168237 Then
                Resume Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the period table bound to grid. It reads the date and client text boxes directly, so
    ''' they must hold parseable values before the call.
    ''' </summary>
    Private Sub Mostrar()
        On Error GoTo Err_Renamed
        Dim sSql As String
        Dim cd As SqlCommand
        Dim da As SqlDataAdapter
        Dim dt As DataTable

        ' CONVERT style 103 reads the DIA/MES/AÑO columns as day/month/year. The GROUP BY gives
        ' one row per client, tariff and day, carrying the 25 hourly sums. The client condition is
        ' added only when a code is typed, which matches the parameter that is added only in that
        ' case.
        sSql = "SELECT CLIENTE, CODIGOTARIFA, TARIFA, CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) as Fecha, SUM(CONSUMOH1) AS HORA1, " & _
        "      SUM(CONSUMOH2) AS HORA2, " & _
        "      SUM(CONSUMOH3) AS HORA3,       SUM(CONSUMOH4) AS HORA4,       SUM(CONSUMOH5) AS HORA5,       SUM(CONSUMOH6) AS HORA6, " & _
        "      SUM(CONSUMOH7) AS HORA7,       SUM(CONSUMOH8) AS HORA8,       SUM(CONSUMOH9) AS HORA9,       SUM(CONSUMOH10) AS HORA10, " & _
        "    SUM(CONSUMOH11) AS HORA11,     SUM(CONSUMOH12) AS HORA12,     SUM(CONSUMOH13) AS HORA13,     SUM(CONSUMOH14) AS HORA14,     SUM(CONSUMOH15) AS HORA15,     SUM(CONSUMOH16) AS HORA16, " & _
        "    SUM(CONSUMOH17) AS HORA17,     SUM(CONSUMOH18) AS HORA18,     SUM(CONSUMOH19) AS HORA19,     SUM(CONSUMOH20) AS HORA20,     SUM(CONSUMOH21) AS HORA21,     SUM(CONSUMOH22) AS HORA22, " & _
        "    SUM(CONSUMOH23) AS HORA23,     SUM(CONSUMOH24) AS HORA24,     SUM(CONSUMOH25) AS HORA25      FROM PerfiladoFacturasML WHERE EMPRESA=@EMPRESA AND CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) >=@DESDE AND CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) <=@HASTA " & _
            IIf(txtCodCliente.Text <> "", " AND CLIENTE=@CLIENTE ", "") & " " & "GROUP BY CLIENTE, CODIGOTARIFA, TARIFA, AÑO,MES,DIA"

        cd = New SqlCommand(sSql, db)
        cd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        ' DateTime.Parse uses the current culture. Text that does not parse raises an error, which
        ' jumps to Err_Renamed before any query runs.
        cd.Parameters.Add("@DESDE", SqlDbType.DateTime).Value = DateTime.Parse(txtFechaDesde.Text)
        cd.Parameters.Add("@HASTA", SqlDbType.DateTime).Value = DateTime.Parse(txtFechaHasta.Text)
        If txtCodCliente.Text <> "" Then cd.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = Integer.Parse(txtCodCliente.Text)
        da = New SqlDataAdapter(cd)
        dt = New DataTable()
        da.Fill(dt)
        ' Returns one descriptive row per client with data in the range. The LEFT JOINs keep
        ' clients that have no ABONADOS or POOLUP match, with nulls in those fields. The company
        ' code is joined into the text, so cd2 takes no @EMPRESA parameter.
        sSql = "SELECT DISTINCT CONVERT(INT,P.CLIENTE) AS CLIENTE, A.NOMBREABONADO, A.CURVACARGATM, A.UNIDADPROGRAMACION AS UP, U.CALENDARIO FROM PerfiladoFacturasML P LEFT JOIN ABONADOS A ON P.EMPRESA=A.EMPRESA AND P.CLIENTE=A.CODABONADO" & _
        " LEFT JOIN POOLUP U ON A.EMPRESA=U.EMPRESA AND A.UNIDADPROGRAMACION=U.CODIGO " & _
        " WHERE P.EMPRESA=" & CodigoEmpresa & " AND CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),P.DIA) + '/' + CONVERT(NVARCHAR(2),P.MES) + '/' + CONVERT(NVARCHAR(4),P.AÑO), 103)) >=@DESDE AND CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),P.DIA) + '/' + CONVERT(NVARCHAR(2),P.MES) + '/' + CONVERT(NVARCHAR(4),P.AÑO), 103)) <=@HASTA " & IIf(txtCodCliente.Text <> "", " AND P.CLIENTE=@CLIENTE ", "") & " " & "GROUP BY CONVERT(INT,P.CLIENTE), A.NOMBREABONADO, A.CURVACARGATM, A.UNIDADPROGRAMACION, U.CALENDARIO"

        Dim cd2 As New SqlCommand(sSql, db)
        cd2.Parameters.Add("@DESDE", SqlDbType.DateTime).Value = DateTime.Parse(txtFechaDesde.Text)
        cd2.Parameters.Add("@HASTA", SqlDbType.DateTime).Value = DateTime.Parse(txtFechaHasta.Text)
        If txtCodCliente.Text <> "" Then cd2.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = Integer.Parse(txtCodCliente.Text)
        Dim da2 As New SqlDataAdapter(cd2)
        Dim dt2 As New DataTable
        da2.Fill(dt2)
        Dim dv2 As New DataView(dt2)
        ' Sorting by CLIENTE and then calling ToTable puts dtNew rows in ascending client order.
        dv2.Sort = "CLIENTE"
        ' One output row per client. P1 to P6 collect consumption per tariff period, and Total
        ' holds the sum of the rounded periods.
        Dim dtNew As New DataTable
        dtNew.Columns.Add("Cliente", Type.GetType("System.Int32"))
        dtNew.Columns.Add("Nombre", Type.GetType("System.String"))
        dtNew.Columns.Add("CurvaCargaTM", Type.GetType("System.String"))
        dtNew.Columns.Add("Tarifa", Type.GetType("System.String"))
        dtNew.Columns.Add("P1", Type.GetType("System.Double"))
        dtNew.Columns.Add("P2", Type.GetType("System.Double"))
        dtNew.Columns.Add("P3", Type.GetType("System.Double"))
        dtNew.Columns.Add("P4", Type.GetType("System.Double"))
        dtNew.Columns.Add("P5", Type.GetType("System.Double"))
        dtNew.Columns.Add("P6", Type.GetType("System.Double"))
        dtNew.Columns.Add("Total", Type.GetType("System.Int32"))
        dtNew.Columns.Add("UP", Type.GetType("System.String"))
        dtNew.Columns.Add("Calendario", Type.GetType("System.Int16"))

        dt2 = dv2.ToTable

        ' Periods start at zero so the += below adds to a number instead of DBNull.
        For k As Integer = 0 To dt2.Rows.Count - 1
            Dim dr1 As DataRow = dtNew.NewRow
            dr1("Cliente") = dt2.Rows(k)("Cliente")
            dr1("Nombre") = dt2.Rows(k)("NombreAbonado")
            dr1("CurvaCargaTM") = dt2.Rows(k)("CurvaCargaTM")
            dr1("UP") = dt2.Rows(k)("UP")
            dr1("Calendario") = dt2.Rows(k)("Calendario")
            dr1("P1") = 0
            dr1("P2") = 0
            dr1("P3") = 0
            dr1("P4") = 0
            dr1("P5") = 0
            dr1("P6") = 0
            dr1("Total") = 0
            dtNew.Rows.Add(dr1)
        Next

        ' Each calendar row covers one day and tariff. Its Hora1 to Hora25 values are used as
        ' period numbers that pick the target P column.
        sSql = "SELECT * FROM CALENDARIOHORAS WHERE EMPRESA=@EMPRESA AND CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) >=@DESDE AND CONVERT(DATETIME,CONVERT(NVARCHAR(10),CONVERT(NVARCHAR(2),DIA) + '/' + CONVERT(NVARCHAR(2),MES) + '/' + CONVERT(NVARCHAR(4),AÑO), 103)) <=@HASTA "
        Dim cd3 As New SqlCommand(sSql, db)
        cd3.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        cd3.Parameters.Add("@DESDE", SqlDbType.DateTime).Value = DateTime.Parse(txtFechaDesde.Text)
        cd3.Parameters.Add("@HASTA", SqlDbType.DateTime).Value = DateTime.Parse(txtFechaHasta.Text)
        Dim da3 As New SqlDataAdapter(cd3)
        Dim dt3 As New DataTable
        da3.Fill(dt3)
        Dim dv3 As New DataView(dt3)
        ' These values carry over between rows. cliente is the last client seen and fila is that
        ' client's row in dtNew. The lookup runs only when the client changes, so rows of one
        ' client are expected to arrive together. Tarifa is taken from the first row seen for each
        ' client.
        Dim tarifa As Integer = -1
        Dim cliente As Integer = -1
        Dim fila As Integer = -1
        For q As Integer = 0 To dt.Rows.Count - 1
            If cliente <> dt.Rows(q)("Cliente") Then
                cliente = dt.Rows(q)("Cliente")
                tarifa = dt.Rows(q)("CodigoTarifa")
                For i As Integer = 0 To dtNew.Rows.Count - 1
                    If dtNew.Rows(i)("Cliente") = cliente Then
                        fila = i
                        dtNew.Rows(fila)("Tarifa") = dt.Rows(q)("Tarifa")
                        Exit For
                    End If
                Next

            End If

            ' Narrows the calendar to the row for this row's date and tariff code.
            dv3.RowFilter = "AÑO=" & DateTime.Parse(dt.Rows(q)("Fecha")).Year & " AND MES=" & DateTime.Parse(dt.Rows(q)("Fecha")).Month & " AND DIA=" & DateTime.Parse(dt.Rows(q)("Fecha")).Day() & " AND TARIFA=" & dt.Rows(q)("CODIGOTARIFA") & " "
            ' Each hour j goes to the period named by the calendar. For example, if the calendar's
            ' Hora10 is 2 and this row's HORA10 is 150, P2 grows by 150. Only the first matching
            ' calendar row is used, and no match raises an error that is handled at Err_Renamed.
            For j As Integer = 1 To 25
                dtNew.Rows(fila)("P" & dv3.ToTable.Rows(0)("Hora" & j)) += dt.Rows(q)("Hora" & j)

            Next
        Next
        ' Math.Round with no mode rounds halves to even, so 12.5 gives 12 and 13.5 gives 14. Total
        ' adds the already rounded periods, so it equals the sum of the six period values shown.
        For l As Integer = 0 To dtNew.Rows.Count - 1
            For k As Integer = 1 To 6
                dtNew.Rows(l)("P" & k) = Math.Round(Double.Parse((dtNew.Rows(l)("P" & k))), 0)
            Next

            dtNew.Rows(l)("Total") = dtNew.Rows(l)("P1") + dtNew.Rows(l)("P2") + dtNew.Rows(l)("P3") + dtNew.Rows(l)("P4") + dtNew.Rows(l)("P5") + dtNew.Rows(l)("P6")
        Next

        grid.SetDataBinding(dtNew, "", True)
        ' i runs from 4 to 9 and i - 3 picks P1 to P6, so i = 4 is P1. SUM is DBNull when there
        ' are no rows, and both that case and a zero sum leave the footer blank. A sum of 1234567
        ' shows with the culture's group separator, for example 1,234,567.
        For i As Integer = 4 To 9
            If Not (dtNew.Compute("SUM(P" & i - 3 & ")", "") Is DBNull.Value) Then
                grid.Columns("P" & i - 3).FooterText = Format(Integer.Parse((dtNew.Compute("SUM(P" & i - 3 & ")", ""))), "###,##0")

                If grid.Columns("P" & i - 3).FooterText = "0" Then
                    grid.Columns("P" & i - 3).FooterText = ""
                End If
            Else
                grid.Columns("P" & i - 3).FooterText = ""
            End If

        Next

        If Not (dtNew.Compute("SUM(Total)", "") Is DBNull.Value) Then
            grid.Columns("Total").FooterText = Format(Integer.Parse((dtNew.Compute("SUM(Total)", ""))), "###,##0")

            If grid.Columns("Total").FooterText = "0" Then
                grid.Columns("Total").FooterText = ""
            End If
        Else
            grid.Columns("Total").FooterText = ""
        End If
' Error 3704 resumes at the next statement with no message. Any other error shows its description,
' and only -2147168237 resumes; all others end the method.
Err_Renamed:
        If Err.Number <> 0 Then
            If Err.Number = 3704 Then Resume Next

            MessageBox.Show(Err.Description, My.Application.Info.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If Err.Number = -2147168237 Then
                Resume Next
            End If
        End If
    End Sub
    Private Sub ordenar()


        On Error GoTo Err_Renamed

        If dv Is Nothing Then Exit Sub

Err_Renamed:
        If Err.Number <> 0 Then
            MessageBox.Show(Err.Description, My.Application.Info.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If Err.Number = -2147168237 Then
                Resume Next
            End If
        End If
    End Sub
    Private Sub Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salir.Click
        On Error GoTo Err_Renamed
        Me.Close()
Err_Renamed:
        If Err.Number <> 0 Then
            MessageBox.Show(Err.Description, My.Application.Info.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If Err.Number = -2147168237 Then
                Resume Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows a zero cell as blank and any other value as an integer with group separators, so 1500
    ''' becomes 1,500 in a culture that groups with commas. A value that is not an integer fails
    ''' Integer.Parse and goes to the handler.
    ''' </summary>
    Private Sub grid_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles grid.FormatText
        On Error GoTo Err_Renamed
        If e.Value = "0" Then
            e.Value = ""
        Else
            e.Value = Format(Integer.Parse(e.Value), "###,##0")
        End If
Err_Renamed:
        If Err.Number <> 0 Then
            MessageBox.Show(Err.Description, My.Application.Info.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If Err.Number = -2147168237 Then
                Resume Next
            End If
        End If
    End Sub
    Private Sub rbDia_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call ordenar()

    End Sub

    Private Sub Exportar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Exportar.Click
        On Error GoTo Err_Renamed
        Dim ds As DataTable
        ' The grid's source is the dtNew table bound by the last Mostrar, so nothing is exported
        ' before a query has run.
        If grid.DataSource Is Nothing Then Exit Sub
        ds = grid.DataSource
        If Not Directory.Exists(AppPath(True) & "ExcelTmp\") Then
            Directory.CreateDirectory(AppPath(True) & "ExcelTmp\")
        End If
        ' The file name carries a timestamp down to the second, so exports made in different
        ' seconds get separate files under ExcelTmp.
        Call ExcelDataTable(ds, AppPath(True) & "ExcelTmp\ConsultaFacturasPerfiladasPorPeriodos_" & Format(DateTime.Parse(Now()), "yyyyMMdd_HHmmss") & ".xlsx", True)
        PanelExcel.Visible = False
        ' Keeps the normal path out of the handler.
        Exit Sub
Err_Renamed:
        If Err.Number <> 0 Then
            MessageBox.Show(Err.Description, My.Application.Info.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If Err.Number = -2147168237 Then
                Resume Next
            End If
        End If
    End Sub

    Private Sub Imprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Imprimir.Click
        On Error GoTo Err_Renamed

        Exit Sub
Err_Renamed:
        If Err.Number <> 0 Then
            MessageBox.Show(Err.Description, My.Application.Info.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If Err.Number = -2147168237 Then
                Resume Next
            End If
        End If

    End Sub

#Region "Eventos Objetos"
    Private Sub txtFechaDesde_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaDesde.KeyPress
        Try
            ' Enter (code 13) moves on to the end date. Setting Handled stops the key from
            ' reaching the box.
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtFechaHasta.Focus()
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try


    End Sub
    Private Sub txtFechaHasta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaHasta.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtCodCliente.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Enter ends the focus chain on the toolbar's Visualizar button. Other than Enter, only
    ''' backspace (8) and the digits 0 to 9 (48 to 57) get through, so a typed code holds digits
    ''' only.
    ''' </summary>
    Private Sub txtCodCliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCodCliente.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                ToolBar.Focus()
                Visualizar.Select()
            ElseIf Asc(e.KeyChar) = 8 OrElse (Asc(e.KeyChar) >= 48 AndAlso Asc(e.KeyChar) <= 57) Then

            Else
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' A blank box is left as it is, and Visualizar later asks for the date. A valid date is
    ''' rewritten as dd/MM/yyyy and copied to the picker. An invalid one only triggers a warning and
    ''' keeps its text.
    ''' </summary>
    Private Sub txtFechaDesde_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaDesde.LostFocus
        Try
            If txtFechaDesde.Text.Trim = "" Then

            ElseIf IsDate(txtFechaDesde.Text) Then
                Dim fecha As Date = DateTime.Parse(txtFechaDesde.Text)
                txtFechaDesde.Text = Format(fecha, "dd/MM/yyyy")
                dtpFechaDesde.Value = fecha
            Else
                MessageBox.Show("Introduzca una fecha válida", "Welnerio")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub txtFechaHasta_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaHasta.LostFocus
        Try
            If txtFechaHasta.Text.Trim = "" Then


            ElseIf IsDate(txtFechaHasta.Text) Then
                Dim fecha As Date = DateTime.Parse(txtFechaHasta.Text)
                txtFechaHasta.Text = Format(fecha, "dd/MM/yyyy")
                dtpFechaHasta.Value = fecha
            Else
                MessageBox.Show("Introduzca una fecha válida", "Welnerio")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Checks the code against ABONADOS for the current company. An unknown code clears both code
    ''' and name. A known one writes back the code as the database returns it, together with the
    ''' subscriber name.
    ''' </summary>
    Private Sub txtCodCliente_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodCliente.LostFocus
        Try
            If txtCodCliente.Text.Trim = "" Then
                txtNomCliente.Text = ""
            Else
                Dim cd As New SqlCommand("SELECT CODABONADO, NOMBREABONADO FROM ABONADOS WHERE EMPRESa=@EMPRESA AND CODABONADO=@ABONADO", db)
                cd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                cd.Parameters.Add("@ABONADO", SqlDbType.Int).Value = Integer.Parse(txtCodCliente.Text)
                Dim da As New SqlDataAdapter(cd)
                Dim dt As New DataTable
                da.Fill(dt)
                If dt.Rows.Count = 0 Then
                    txtCodCliente.Text = ""
                    txtNomCliente.Text = ""
                Else
                    txtCodCliente.Text = dt.Rows(0)(0)
                    txtNomCliente.Text = dt.Rows(0)(1)
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Copies the picked date into the text box in the same dd/MM/yyyy form that LostFocus
    ''' produces.
    ''' </summary>
    Private Sub dtpFechaDesde_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaDesde.CloseUp
        Try
            txtFechaDesde.Text = Format(dtpFechaDesde.Value, "dd/MM/yyyy")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub dtpFechaHasta_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaHasta.CloseUp
        Try
            txtFechaHasta.Text = Format(dtpFechaHasta.Value, "dd/MM/yyyy")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' An empty result just closes the pop-up. Otherwise the current row's first two columns, code
    ''' and name, fill the client boxes.
    ''' </summary>
    Private Sub gridBusquedas_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridBusquedas.DoubleClick
        On Error GoTo Err_Renamed
        If dtBusquedas.Rows.Count = 0 Then
            gridBusquedas.Visible = False
            Exit Sub
        End If
        txtCodCliente.Text = gridBusquedas.Columns(0).Text
        txtNomCliente.Text = gridBusquedas.Columns(1).Text
        gridBusquedas.Visible = False

        Call filtrar()
        Call ordenar()
Err_Renamed:
        If Err.Number <> 0 Then
            MessageBox.Show(Err.Description, My.Application.Info.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If Err.Number = -2147168237 Then
                Resume Next
            End If
        End If
    End Sub
    Private Sub filtrar()
    End Sub
    ''' <summary>
    ''' One handler serves three search buttons, and iBoton records which one was clicked.
    ''' </summary>
    Private Sub btnBuscarCliente1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuscarCliente1.Click, btnBuscarCliente2.Click, btnBuscarCliente3.Click
        Dim iBoton As Integer
        Dim bQuitar As Boolean
        On Error GoTo Err_Renamed

        If CType(sender, Button).Name = "btnBuscarCliente1" Then
            iBoton = 0
        ElseIf CType(sender, Button).Name = "btnBuscarCliente2" Then
            iBoton = 1
        ElseIf CType(sender, Button).Name = "btnBuscarCliente3" Then
            iBoton = 2
        End If

        Dim sSql As String = ""
        Dim cd As SqlCommand = New SqlCommand()
        Dim da As SqlDataAdapter = New SqlDataAdapter()
        cd.Connection = db


        ' The pop-up's x position (395, 396 or 397) marks which button opened it. Clicking the
        ' same button again while it is visible closes it, and a different button queries again
        ' and moves it.
        If gridBusquedas.Visible = True Then
            Select Case iBoton
                Case 0

                    If gridBusquedas.Location = New System.Drawing.Point(395, 125) Then
                        bQuitar = True
                    End If
                Case 1
                    If gridBusquedas.Location = New System.Drawing.Point(396, 125) Then
                        bQuitar = True
                    End If
                Case 2
                    If gridBusquedas.Location = New System.Drawing.Point(397, 125) Then
                        bQuitar = True
                    End If


            End Select
            If bQuitar = True Then
                dtBusquedas = Nothing
                gridBusquedas.Visible = False
                Exit Sub
            End If
        End If

        If iBoton = 0 Then
            ' Button 0 lists every subscriber by code. Button 1 lists by name and filters by the
            ' name box when it has text. Button 2 lists every subscriber by name.
            sSql = "Select distinct CodAbonado,NombreTitular from Abonados where empresa=" & CodigoEmpresa & " order by CodAbonado"
        ElseIf iBoton = 1 Then

            If Trim(txtNomCliente.Text) = "" Then
                sSql = "Select distinct CodAbonado,NombreTitular from Abonados where empresa=@empresa order by NombreTitular"
            Else
                sSql = "Select distinct CodAbonado,NombreTitular from Abonados where empresa=@empresa and NombreTitular like @NOMBRE order by NombreTitular"
                ' The wildcards make this a contains match, so the text abc becomes %abc% and
                ' matches any name holding abc.
                cd.Parameters.Add("@NOMBRE", SqlDbType.NVarChar).Value = "%" & Trim(txtNomCliente.Text) & "%"
            End If
        ElseIf iBoton = 2 Then
            sSql = "Select distinct CodAbonado,NombreTitular from Abonados where empresa=@empresa order by NombreTitular"
        End If
        cd.CommandText = sSql
        cd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        da.SelectCommand = cd
        dtBusquedas = Nothing
        dtBusquedas = New DataTable
        da.Fill(dtBusquedas)

        gridBusquedas.Columns(0).DataField = "CodAbonado"
        gridBusquedas.Columns(1).DataField = "NombreTitular"

        gridBusquedas.SetDataBinding(dtBusquedas, "", True)
        gridBusquedas.AllowRowSelect = True
        gridBusquedas.Refresh()

        ' Stores the marker position that the toggle check above compares against.
        Select Case iBoton
            Case 0
                gridBusquedas.Location = New System.Drawing.Point(395, 125)
            Case 1
                gridBusquedas.Location = New System.Drawing.Point(396, 125)
            Case 2
                gridBusquedas.Location = New System.Drawing.Point(397, 125)
        End Select

        gridBusquedas.Visible = True
        gridBusquedas.BringToFront()
Err_Renamed:
        If Err.Number <> 0 Then
            MessageBox.Show(Err.Description, My.Application.Info.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If Err.Number = -2147168237 Then
                Resume Next
            End If
        End If
    End Sub
    Private Sub Visualizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Visualizar.Click
        Try

            ' Both dates must be filled before Mostrar runs, because Mostrar parses them without
            ' checking first.
            If txtFechaDesde.Text = "" OrElse txtFechaHasta.Text = "" Then
                MessageBox.Show("Introduzca las fechas de consumo", "Welnerio")
                Exit Sub
            End If
            Call Mostrar()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class

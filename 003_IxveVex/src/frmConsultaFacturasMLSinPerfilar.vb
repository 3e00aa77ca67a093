' Lists invoices whose dates fall in a chosen range, that do not appear in PERFILADOFACTURASML,
' and whose six period consumptions add up to something other than zero. Mostrar runs the query
' into dtDatos and wraps it in the view dvDatos, which feeds the main grid. Filtrar then narrows
' that view to one subscriber code, and Ordenar sorts it by the checked radio button; every route
' that changes dates or client calls Visualizar, then Filtrar, then Ordenar, in that order.
' Mostrar also saves the query text and dates so that Imprimir can rerun the same query for the
' report viewer.
Imports System.Data.SqlClient
Public Class frmConsultaFacturasMLSinPerfilar

    ''' <summary>
    ''' Holds the rows of the subscriber lookup popup; gridBusquedas_DoubleClick reads its row
    ''' count.
    ''' </summary>
    Dim dtBusquedas As DataTable
    Dim dtDatos As DataTable
    Dim dvDatos As DataView
    Dim dtAux As DataTable
    ''' <summary>
    ''' Holds the SQL and date strings used by the last Mostrar, so that printing reproduces that
    ''' search even if the date boxes have been edited since.
    ''' </summary>
    Dim sqlImp As String
    Dim fechaDesdeImp As String
    Dim fechaHastaImp As String

    Private Sub btnBuscarCliente1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBuscarCliente1.Click

        On Error GoTo Err_Renamed

        Dim i As Integer
        Dim cumple As Boolean

        ' The sender's name picks the lookup mode: 0 orders subscribers by code, 1 filters by the
        ' typed name, and 2 orders by name.
        If CType(sender, Button).Name = "btnBuscarCliente1" Then
            i = 0
        ElseIf CType(sender, Button).Name = "btnBuscarCliente2" Then
            i = 1
        ElseIf CType(sender, Button).Name = "btnBuscarCliente3" Then
            i = 2
        End If

        Dim sql As String = ""

        Dim cm As New SqlCommand
        Dim da As New SqlDataAdapter

        cm.Connection = db

        ' The popup's exact X position records which mode opened it. Pressing the same button
        ' again finds the matching position and hides the popup. For example, mode 1 places it at
        ' (361,125), so a second press in mode 1 closes it, while a press in mode 0 reloads the
        ' list and moves it to (360,125).
        If gridBusquedas.Visible = True Then
            Select Case i
                Case (0)
                    If gridBusquedas.Location = New Point(360, 125) Then cumple = True
                Case (1)
                    If gridBusquedas.Location = New Point(361, 125) Then cumple = True
                Case (2)
                    If gridBusquedas.Location = New Point(362, 125) Then cumple = True
            End Select
            If cumple = True Then
                dtBusquedas = Nothing
                gridBusquedas.Visible = False
                Exit Sub
            End If
        End If

        If i = 0 Then
            sql = "Select distinct CodAbonado,NombreTitular from Abonados where empresa=" & CodigoEmpresa & " order by CodAbonado"
        ElseIf i = 1 Then
            If Trim(txtNomCliente.Text) = "" Then
                sql = "Select distinct CodAbonado,NombreTitular from Abonados where empresa=@empresa order by NombreTitular"
            Else
                sql = "Select distinct CodAbonado,NombreTitular from Abonados where empresa=@empresa and NombreTitular like @nombre order by NombreTitular"
                ' The name is wrapped in % so the LIKE matches it anywhere in NombreTitular; for
                ' example, typing "ana" matches "Juliana".
                cm.Parameters.Add("@nombre", SqlDbType.NVarChar).Value = "%" & Trim(txtNomCliente.Text) & "%"
            End If
        ElseIf i = 2 Then
            sql = "Select distinct CodAbonado,NombreTitular from Abonados where empresa=@empresa order by NombreTitular"
        End If

        cm.CommandText = sql

        ' Added on every path, including mode 0, where the SQL has no @empresa placeholder.
        cm.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa

        da.SelectCommand = cm

        dtBusquedas = Nothing
        dtBusquedas = New DataTable

        da.Fill(dtBusquedas)

        gridBusquedas.Columns(0).DataField = "CodAbonado"
        gridBusquedas.Columns(1).DataField = "NombreTitular"
        gridBusquedas.SetDataBinding(dtBusquedas, "", True)
        gridBusquedas.AllowRowSelect = True

        gridBusquedas.Refresh()

        Select Case i
            Case (0)
                gridBusquedas.Location = New Point(360, 125)
            Case (1)
                gridBusquedas.Location = New Point(361, 125)
            Case (2)
                gridBusquedas.Location = New Point(362, 125)
        End Select

        gridBusquedas.Visible = True
        gridBusquedas.BringToFront()

        Exit Sub

' Under On Error with Resume Next, the error text is shown and execution continues at the
' statement after the one that failed, rather than leaving the method.
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Sub

    Private Sub txtFechaDesde_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaDesde.KeyPress
        On Error GoTo Err_Renamed
        ' Enter is consumed and moves focus to the end date with its text fully selected, so the
        ' user can type over it.
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Then
            e.Handled = True
            txtFechaHasta.Focus()
            txtFechaHasta.SelectionStart = 0
            txtFechaHasta.SelectionLength = Len(txtFechaHasta.Text)
        End If
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub txtFechaDesde_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaDesde.LostFocus
        On Error GoTo Err_Renamed
        ' A valid date is rewritten as dd/MM/yyyy and copied into the picker before the search
        ' reruns. Non-empty text that is not a date keeps the focus here. Empty text still reaches
        ' Visualizar, which then asks for both dates.
        If IsDate(txtFechaDesde.Text) Then
            txtFechaDesde.Text = Format(CDate(txtFechaDesde.Text), "dd/MM/yyyy")
            dtpFechaDesde.Value = CDate(txtFechaDesde.Text)
            Visualizar.PerformClick()
            Filtrar()
            Ordenar()
        Else
            If txtFechaDesde.Text <> "" Then
                MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                txtFechaDesde.Focus()
            Else
                Visualizar.PerformClick()
                Filtrar()
                Ordenar()
            End If
        End If
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub txtFechaHasta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaHasta.KeyPress
        On Error GoTo Err_Renamed
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Then
            e.Handled = True
            txtCodCliente.Focus()
            txtCodCliente.SelectionStart = 0
            txtCodCliente.SelectionLength = txtCodCliente.Text.Length
        End If
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub txtFechaHasta_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaHasta.LostFocus
        On Error GoTo Err_Renamed
        If IsDate(txtFechaHasta.Text) Then
            txtFechaHasta.Text = Format(CDate(txtFechaHasta.Text), "dd/MM/yyyy")
            dtpFechaHasta.Value = CDate(txtFechaHasta.Text)
            Visualizar.PerformClick()
            Filtrar()
            Ordenar()
        Else
            If txtFechaHasta.Text <> "" Then
                MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                txtFechaHasta.Focus()
            Else
                Visualizar.PerformClick()
                Filtrar()
                Ordenar()
            End If
        End If
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub dtpFechaDesde_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaDesde.CloseUp
        ' Closing the picker only updates the text box; the search reruns when that box later
        ' loses focus.
        txtFechaDesde.Text = Format(dtpFechaDesde.Value, "dd/MM/yyyy")
    End Sub

    Private Sub dtpFechaHasta_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaHasta.CloseUp
        txtFechaHasta.Text = Format(dtpFechaHasta.Value, "dd/MM/yyyy")
    End Sub

    Private Sub txtCodCliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCodCliente.KeyPress
        On Error GoTo Err_Renamed
        Dim sql As String = ""
        sql = "Select CodAbonado,NombreTitular from Abonados where empresa=@empresa order by NombreTitular"
        ' Enter jumps to the toolbar's Visualizar item. Any other key is dropped unless it is
        ' backspace (8) or a digit in codes 48–57, which keeps the box numeric for the lookup and
        ' the row filter.
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Then
            e.Handled = True
            ToolBar.Focus()
            ToolBar.Items("Visualizar").Select()
        Else
            If Asc(e.KeyChar) <> 8 Then
                If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                    e.Handled = True
                End If
            End If
        End If
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub txtCodCliente_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodCliente.Leave
        On Error GoTo Err_Renamed
        Dim sql As String
        ' An empty code clears the name. A code with no matching subscriber in this company clears
        ' both boxes, because Convert.ToString turns a missing scalar into "". Filtrar then shows
        ' every row or only the code's rows.
        If txtCodCliente.Text = "" Then
            txtNomCliente.Text = ""
        Else
            sql = ""
            sql = "Select NombreTitular from Abonados where empresa=@empresa and codabonado=@codabonado order by NombreTitular"
            Dim cm As New SqlCommand(sql, db)
            cm.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            cm.Parameters.Add("@codabonado", SqlDbType.BigInt).Value = Integer.Parse(txtCodCliente.Text)
            Dim d As String = Convert.ToString(cm.ExecuteScalar)
            If d <> "" Then
                txtNomCliente.Text = d
            Else
                txtCodCliente.Text = ""
                txtNomCliente.Text = ""
            End If
        End If
        Filtrar()
        Ordenar()
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Visualizar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Visualizar.Click
        On Error GoTo Err_Renamed
        ' Both dates are required; Mostrar binds them as the @desde and @hasta range limits.
        If txtFechaDesde.Text = "" Or txtFechaHasta.Text = "" Then
            MessageBox.Show("Debe seleccionar las Fechas", "Welnerio")
            Exit Sub
        End If

        Mostrar()
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description)
        Resume Next
    End Sub

    Private Sub Mostrar()
        On Error GoTo Err_Renamed
        Dim sql As String = ""
        Dim sql2 As String = ""
        Dim cm As SqlCommand
        Dim da As SqlDataAdapter

        ' Joins the invoice to its toll invoice by company, reading year and period, invoice
        ' number and subscriber, and to the subscriber for CURVACARGATM. ISNULL treats a missing
        ' period as 0, so a row with P1=500 and the rest null has Total 500 and is kept.
        sql = "SELECT " & _
    "	R.CODABONADO, R.NOMBREABONADO, R.NUMFACTURA, R.FECHA, " & _
    "	R.FECHALECTURAANT, R.FECHALECTURA, F.TOTCONSUMOP1, " & _
    "	F.TOTCONSUMOP2, F.TOTCONSUMOP3, F.TOTCONSUMOP4, " & _
    "	F.TOTCONSUMOP5, F.TOTCONSUMOP6, " & _
    "	ISNULL(F.TOTCONSUMOP1,0)+ISNULL(F.TOTCONSUMOP2,0)+ISNULL(F.TOTCONSUMOP3,0)+ISNULL(F.TOTCONSUMOP4,0)+ISNULL(F.TOTCONSUMOP5,0)+ISNULL(F.TOTCONSUMOP6,0) AS Total, " & _
    "	A.CURVACARGATM " & _
    "FROM RECIBOGRAFICO R " & _
    "	INNER JOIN FACTURAPEAJE F " & _
    "		ON R.EMPRESA=F.EMPRESA " & _
    "		AND R.AÑOLECTURA=F.AÑO " & _
    "		AND R.BIMLECTURA=F.MES " & _
    "		AND R.NUMFACTURA=F.NUMFACTURA " & _
    "		AND R.CODABONADO=F.CODABONADO " & _
    "   INNER JOIN ABONADOS A " & _
    "       ON R.EMPRESA=A.EMPRESA " & _
    "       AND R.CODABONADO=A.CODABONADO " & _
    "WHERE R.EMPRESA =" & CodigoEmpresa & " AND R.FECHA BETWEEN @desde AND @hasta AND NOT R.NUMFACTURA IN (SELECT FACTURA FROM PERFILADOFACTURASML) " & _
    "	AND ISNULL(TOTCONSUMOP1,0)+ISNULL(TOTCONSUMOP2,0)+ISNULL(TOTCONSUMOP3,0)+ISNULL(TOTCONSUMOP4,0)+ISNULL(TOTCONSUMOP5,0)+ISNULL(TOTCONSUMOP6,0) <> 0"


        ' Saved before the command runs, so Imprimir reuses exactly this text and these dates.
        sqlImp = sql
        sqlImp = sql
        fechaDesdeImp = txtFechaDesde.Text
        fechaHastaImp = txtFechaHasta.Text

        cm = New SqlCommand(sql, db)
        cm.Parameters.Add("@desde", SqlDbType.VarChar).Value = fechaDesdeImp
        cm.Parameters.Add("@hasta", SqlDbType.VarChar).Value = fechaHastaImp
        da = New SqlDataAdapter(cm)
        dtDatos = New DataTable
        da.Fill(dtDatos)
        dvDatos = New DataView(dtDatos)
        grid.SetDataBinding(dvDatos, "", True)

        ' Columns 6 to 11 map to TotConsumoP1 to P6 through j-5, so column 6 sums P1 and column 11
        ' sums P6, while column 12 sums Total. ToTable copies only the rows that pass the view's
        ' filter. The "###,##0" format shows whole numbers with grouped thousands, and an empty
        ' result clears the footers.
        If dvDatos.ToTable.Rows.Count > 0 Then
            For j = 6 To 11
                grid.Columns(j).FooterText = Format(Double.Parse(dvDatos.ToTable.Compute("SUM(TotConsumoP" & j - 5 & ")", "")), "###,##0")
            Next
            grid.Columns(12).FooterText = Format(Double.Parse(dvDatos.ToTable.Compute("SUM(Total)", "")), "###,##0")
        Else
            For j = 6 To 12
                grid.Columns(j).FooterText = ""
            Next
        End If

        Filtrar()
        Ordenar()

        Exit Sub

Err_Renamed:

        ' Error 3704 is resumed without showing a message; any other error is reported first.
        If Err.Number = 3704 Then Resume Next

        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Sub

    Private Sub frmConsultaConsumosSinPerfilar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo Err_Renamed
        ' Opens with the whole current year as the range, but runs no query until a date box loses
        ' focus or Visualizar is pressed.
        txtFechaDesde.Text = "01/01/" & Date.Parse(Now).Year
        txtFechaHasta.Text = "31/12/" & Date.Parse(Now).Year
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Salir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Salir.Click
        On Error GoTo Err_Renamed
        ' The first Salir closes an open report preview, and only a second one closes the form.
        If crv.Visible = True Then
            crv.Visible = False
        Else
            Me.Close()
        End If
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub grid_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles grid.FormatText
        On Error GoTo Err_Renamed
        ' In the six period columns and the total, an empty cell becomes "0" and a zero is then
        ' shown as blank, so zero and missing values both appear empty.
        If e.ColIndex = 6 Or e.ColIndex = 7 Or e.ColIndex = 8 Or e.ColIndex = 9 Or e.ColIndex = 10 Or e.ColIndex = 11 Or e.ColIndex = 12 Then
            If e.Value = "" Then e.Value = "0"
            If e.Value = 0 Then
                e.Value = ""
            End If
        End If
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Filtrar()
        On Error GoTo Err_Renamed
        If dvDatos Is Nothing Then Exit Sub

        ' The typed code goes straight into the filter expression; a code of 1234 gives
        ' CodAbonado=1234. The footers are recomputed afterwards, so the totals match the visible
        ' rows.
        If txtCodCliente.Text <> "" Then
            dvDatos.RowFilter = "CodAbonado=" & txtCodCliente.Text & ""
        Else
            dvDatos.RowFilter = ""
        End If

        If dvDatos.ToTable.Rows.Count > 0 Then
            For j = 6 To 11
                grid.Columns(j).FooterText = Format(Double.Parse(dvDatos.ToTable.Compute("SUM(TotConsumoP" & j - 5 & ")", "")), "###,##0")
            Next
            grid.Columns(12).FooterText = Format(Double.Parse(dvDatos.ToTable.Compute("SUM(Total)", "")), "###,##0")
        Else
            For j = 6 To 12
                grid.Columns(j).FooterText = ""
            Next
        End If

        grid.Refresh()

        Exit Sub

Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Sub

    Private Sub Ordenar()
        On Error GoTo Err_Renamed
        If dvDatos Is Nothing Then Exit Sub

        ' The first checked option in this order sets the sort. If none is checked, the view keeps
        ' its previous sort.
        If ordenCliente.Checked = True Then
            dvDatos.Sort = "CodAbonado,NumFactura"
        Else
            If ordenCurva.Checked = True Then
                dvDatos.Sort = "CurvaCargaTM DESC, CODABONADO"
            Else
                If ordenFactura.Checked = True Then
                    dvDatos.Sort = "NumFactura"
                Else
                    If ordenFechaFactura.Checked = True Then
                        dvDatos.Sort = "Fecha"
                    End If
                End If
            End If
        End If

        grid.Refresh()

        Exit Sub

Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Sub

    ''' <summary>
    ''' One handler serves all four sort options. It does nothing until Mostrar has created the
    ''' view.
    ''' </summary>
    Private Sub ordenCliente_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ordenCliente.CheckedChanged, ordenCurva.CheckedChanged, ordenFactura.CheckedChanged, ordenFechaFactura.CheckedChanged
        On Error GoTo Err_Renamed
        If dvDatos Is Nothing Then Exit Sub
        Ordenar()
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub gridBusquedas_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridBusquedas.DoubleClick
        On Error GoTo Err_Renamed
        ' An empty result list just closes the popup. Otherwise the selected row's code and name
        ' fill the client boxes and the filter is applied at once.
        If dtBusquedas.Rows.Count = 0 Then
            gridBusquedas.Visible = False
            Exit Sub
        End If
        txtCodCliente.Text = gridBusquedas.Columns(0).Text
        txtNomCliente.Text = gridBusquedas.Columns(1).Text
        gridBusquedas.Visible = False
        Filtrar()
        Ordenar()
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Exportar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Exportar.Click
        On Error GoTo Err_Renamed
        If dvDatos Is Nothing Then Exit Sub
        Dim dtAux As DataTable
        ' ToTable copies the rows as currently filtered and sorted, so the export matches the
        ' grid.
        dtAux = dvDatos.ToTable
        Dim path As String = AppPath(True)
        ' The ExcelTmp folder name is appended straight onto the AppPath(True) result and created
        ' on first use. Each file is named with a yyyyMMdd_HHmmss timestamp so that repeated
        ' exports get different names.
        If Not System.IO.Directory.Exists(path & "ExcelTmp\") Then
            System.IO.Directory.CreateDirectory(path & "ExcelTmp\")
        End If
        ExcelDataTable(dtAux, path & "ExcelTmp\" & "ConsultaFacturasSinPerfilar_" & Format(Date.Parse(Now()), "yyyyMMdd_HHmmss") & ".xlsx", True)
        PanelExcel.Visible = False

        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Imprimir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Imprimir.Click
        On Error GoTo Err_Renamed
        Dim dt As New DataTable
        ' Reruns the saved query rather than reading dvDatos, so the report ignores the client
        ' filter and the sort order.
        Dim da As New SqlDataAdapter(sqlImp, db)
        da.SelectCommand.Parameters.Add("@desde", SqlDbType.VarChar).Value = fechaDesdeImp
        da.SelectCommand.Parameters.Add("@hasta", SqlDbType.VarChar).Value = fechaHastaImp
        da.Fill(dt)

        If dt.Rows.Count = 0 Then
            MessageBox.Show("No hay registros que mostrar", "Welnerio")
            Exit Sub
        End If

        Dim F As New crConsultaConsumosSinPerfilar
        ' The company name is wrapped in single quotes so the formula field receives it as a
        ' string literal.
        F.DataDefinition.FormulaFields.Item("Empresa").Text = "'" & NombreEmpresa & "'"
        F.SetDataSource(dt)

        crv.ReportSource = F
        ' The viewer fills the form and sits on top of the grid until Salir hides it.
        crv.Dock = DockStyle.Fill
        crv.BringToFront()
        crv.Visible = True

        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

End Class

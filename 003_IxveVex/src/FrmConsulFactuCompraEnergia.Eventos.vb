' Event handlers for a form that lists purchase invoices filtered by supplier and date range, and
' lets the user page through them. The invoices sit in dtGen, exposed through dvGen, which both
' gridGen and GridGen1 bind to, and the navigation buttons keep the two grids on the same bookmark
' before calling MostrarLineas. The filter values Proveedor, Desde and Hasta are changed only from
' the Leave handlers of their text boxes, and those handlers call Mostrardatos only when a value
' actually changes. GridBuscar is one shared lookup popup, and its X position records which button
' opened it. Every handler catches its own exceptions and shows the message in a box.
Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports WinSCPnet
Imports ClosedXML
Imports ClosedXML.Excel
Imports Newtonsoft.Json
Imports ICSharpCode.SharpZipLib
Imports APIVerifactu.Newtonsoft.Json

Partial Public Class FrmConsulFactuCompraEnergia
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each invoice row, totals Base1 to Base3 into three buckets. A base goes to BaseISP when
    ''' its ISPn is "S", to BaseIVA when PorcentajeIVAn is not the exact string "0", and to
    ''' BaseExenta otherwise. Example: Base1=100 with ISP1="S", Base2=50 at "21", Base3=30 at "0"
    ''' gives BaseISP=100, BaseIVA=50, BaseExenta=30. A DBNull percentage reads as "", so it counts
    ''' as taxed, and DBNull bases are skipped.
    ''' </summary>
    Private Sub CalcularIVAs()
        Try
            Dim drSeleccionado As DataRow, i As Integer
            For Each drSeleccionado In dtGen.Rows
                ' The totals are reset first because the loop adds with +=. Running this again on
                ' the same rows would otherwise double them.
                drSeleccionado.Item("BaseISP") = 0
                drSeleccionado.Item("BaseIVA") = 0
                drSeleccionado.Item("BaseExenta") = 0
                For i = 1 To 3
                    If drSeleccionado.Item("ISP" & i).ToString = "S" Then
                        If drSeleccionado.Item("Base" & i) IsNot DBNull.Value Then drSeleccionado.Item("BaseISP") += drSeleccionado.Item("Base" & i)
                    Else
                        If Not drSeleccionado.Item("PorcentajeIVA" & i).ToString = "0" Then
                            If drSeleccionado.Item("Base" & i) IsNot DBNull.Value Then drSeleccionado.Item("BaseIVA") += drSeleccionado.Item("Base" & i)
                        End If
                    End If
                    ' This test is separate from the If above. Excluding ISP lines here means an
                    ' ISP base at 0% lands only in BaseISP, so each base is counted in exactly one
                    ' total.
                    If drSeleccionado.Item("PorcentajeIVA" & i).ToString = "0" AndAlso Not drSeleccionado.Item("ISP" & i).ToString = "S" Then
                        If drSeleccionado.Item("Base" & i) IsNot DBNull.Value Then drSeleccionado.Item("BaseExenta") += drSeleccionado.Item("Base" & i)
                    End If
                Next
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Builds a fresh view over dtGen, which drops any earlier sort, and binds both grids to that
    ''' same view so they share rows and order. It then picks the sort key from the sender's name.
    ''' It runs on both check and uncheck, and the RBPFACTURA and RBFECHA branches apply only when
    ''' those buttons arrive as sender.
    ''' </summary>
    Private Sub RBProveedor_CheckedChanged(sender As Object, e As EventArgs) Handles RBProveedor.CheckedChanged
        Try
            dvGen = New DataView(dtGen)
            gridGen.SetDataBinding(dvGen, "", True)
            GridGen1.SetDataBinding(dvGen, "", True)
            If CType(sender, RadioButton).Name.ToUpper = "RBPROVEEDOR" Then
                dvGen.Sort = "Proveedor,Serie,NumeroFactura"
            ElseIf CType(sender, RadioButton).Name.ToUpper = "RBPFACTURA" Then
                dvGen.Sort = "Serie,NumeroFactura,Proveedor"
            ElseIf CType(sender, RadioButton).Name.ToUpper = "RBFECHA" Then
                dvGen.Sort = "FechaFactura,Proveedor,Serie,NumeroFactura"
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Every navigation button returns early on an empty grid, then copies gridGen's bookmark into
    ''' GridGen1 so the two grids stay aligned before the detail lines refresh.
    ''' </summary>
    Private Sub Primero_Click(sender As Object, e As EventArgs) Handles Primero.Click
        Try
            If gridGen.RowCount = 0 Then Exit Sub
            gridGen.Bookmark = 0
            GridGen1.Bookmark = 0
            MostrarLineas()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub Ultimo_Click(sender As Object, e As EventArgs) Handles Ultimo.Click
        Try
            If gridGen.RowCount = 0 Then Exit Sub
            ' Bookmarks are zero-based, so with 10 rows the last row is bookmark 9.
            gridGen.Bookmark = gridGen.RowCount - 1
            GridGen1.Bookmark = gridGen.Bookmark
            MostrarLineas()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub Anterior_Click(sender As Object, e As EventArgs) Handles Anterior.Click
        Try
            If gridGen.RowCount = 0 Then Exit Sub
            ' On the first row the position stays put, but MostrarLineas still runs.
            If gridGen.Bookmark <> 0 Then
                gridGen.Bookmark = gridGen.Bookmark - 1
                GridGen1.Bookmark = gridGen.Bookmark
            End If
            MostrarLineas()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub Siguiente_Click(sender As Object, e As EventArgs) Handles Siguiente.Click
        Try
            If gridGen.RowCount = 0 Then Exit Sub
            ' On the last row the position stays put, but MostrarLineas still runs.
            If gridGen.Bookmark <> gridGen.RowCount - 1 Then
                gridGen.Bookmark = gridGen.Bookmark + 1
                GridGen1.Bookmark = gridGen.Bookmark
            End If
            MostrarLineas()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Toggles the supplier lookup. If the popup is already showing at (99,127), the position only
    ''' this button uses, it is hidden. Otherwise it is moved here and refilled with every supplier
    ''' that has invoices for the company, ordered by code. Because of the left join, suppliers
    ''' missing from TablaProveedores appear with an empty name.
    ''' </summary>
    Private Sub BtnCodProv_Click(sender As Object, e As EventArgs) Handles BtnCodProv.Click
        Try
            If GridBuscar.Visible = True And GridBuscar.Location.Y = 127 And GridBuscar.Location.X = 99 Then
                GridBuscar.Visible = False
                Exit Sub
            Else
                GridBuscar.Location = New Point(99, 127)
                GridBuscar.Width = 485
            End If
            ' The DataField values must match the column names the query returns, Proveedor and
            ' pro-raz, or the columns show nothing.
            GridBuscar.Columns(0).Caption = "Codigo"
            GridBuscar.Columns(1).Caption = "Nombre"
            GridBuscar.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = AlignHorzEnum.Far
            GridBuscar.Columns(1).DataField = "pro-raz"
            GridBuscar.Splits(0).DisplayColumns(0).Width = 89
            GridBuscar.Columns(0).DataField = "Proveedor"
            cmdBuscar = New SqlCommand("Select distinct PoolComprasFacturasDatos.Proveedor,TablaProveedores.[pro-raz] from PoolComprasFacturasDatos left join TablaProveedores on PoolComprasFacturasDatos.empresa=TablaProveedores.[pro-emp] and PoolComprasFacturasDatos.Proveedor=TablaProveedores.[pro-cod] where PoolComprasFacturasDatos.empresa=@Empresa order by PoolComprasFacturasDatos.proveedor", db)
            ' CodigoEmpresa is a string sent as an Int parameter. It must hold a number, or the
            ' Fill fails and the Catch reports it.
            cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
            daBuscar = New SqlDataAdapter(cmdBuscar)
            dtBuscar = New DataTable : daBuscar.Fill(dtBuscar)
            GridBuscar.SetDataBinding(dtBuscar, "", True)
            GridBuscar.Visible = True
            GridBuscar.BringToFront()
            GridBuscar.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same toggle as the code button, keyed to X=100. This one searches by name.
    ''' </summary>
    Private Sub BtnNomProv1_Click(sender As Object, e As EventArgs) Handles BtnNomProv1.Click
        Try
            If GridBuscar.Visible = True And GridBuscar.Location.X = 100 And GridBuscar.Location.Y = 127 Then
                GridBuscar.Visible = False
                Exit Sub
            Else
                GridBuscar.Location = New Point(100, 127)
                GridBuscar.Width = 485
            End If
            GridBuscar.Columns(0).Caption = "Codigo"
            GridBuscar.Columns(1).Caption = "Nombre"
            GridBuscar.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = AlignHorzEnum.Far
            GridBuscar.Columns(1).DataField = "pro-raz"
            GridBuscar.Splits(0).DisplayColumns(0).Width = 89
            GridBuscar.Columns(0).DataField = "Proveedor"
            ' With no name typed, every supplier is listed by name. With a name, an inner join
            ' plus LIKE '%text%' keeps only suppliers whose name contains the text, for example
            ' "ENER" matches "SUR ENERGIA". Suppliers with no name row drop out.
            If TxtNomProv.Text.Trim.ToString = "" Then
                cmdBuscar = New SqlCommand("Select distinct PoolComprasFacturasDatos.Proveedor,TablaProveedores.[pro-raz] from PoolComprasFacturasDatos left join TablaProveedores on PoolComprasFacturasDatos.empresa=TablaProveedores.[pro-emp] and PoolComprasFacturasDatos.Proveedor=TablaProveedores.[pro-cod] where PoolComprasFacturasDatos.empresa=@Empresa order by Tablaproveedores.[pro-raz]", db)
            Else
                cmdBuscar = New SqlCommand("Select distinct PoolComprasFacturasDatos.Proveedor,TablaProveedores.[pro-raz] from PoolComprasFacturasDatos inner join TablaProveedores on PoolComprasFacturasDatos.empresa=TablaProveedores.[pro-emp] and PoolComprasFacturasDatos.Proveedor=TablaProveedores.[pro-cod] where PoolComprasFacturasDatos.empresa=@Empresa and [pro-raz] like @Nombre  order by Tablaproveedores.[pro-raz]", db)
                cmdBuscar.Parameters.Add("@Nombre", SqlDbType.NVarChar).Value = "%" & TxtNomProv.Text.Trim.ToString & "%"
            End If
            cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
            daBuscar = New SqlDataAdapter(cmdBuscar)
            dtBuscar = New DataTable : daBuscar.Fill(dtBuscar)
            GridBuscar.SetDataBinding(dtBuscar, "", True)
            GridBuscar.Visible = True
            GridBuscar.BringToFront()
            GridBuscar.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same toggle keyed to X=101. Here the typed text is a starting point, not a substring.
    ''' </summary>
    Private Sub BtnNomProv2_Click(sender As Object, e As EventArgs) Handles BtnNomProv2.Click
        Try
            If GridBuscar.Visible = True And GridBuscar.Location.X = 101 And GridBuscar.Location.Y = 127 Then
                GridBuscar.Visible = False
                Exit Sub
            Else
                GridBuscar.Location = New Point(101, 127)
                GridBuscar.Width = 485
            End If
            GridBuscar.Columns(0).Caption = "Codigo"
            GridBuscar.Columns(1).Caption = "Nombre"
            GridBuscar.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = AlignHorzEnum.Far
            GridBuscar.Columns(1).DataField = "pro-raz"
            GridBuscar.Splits(0).DisplayColumns(0).Width = 89
            GridBuscar.Columns(0).DataField = "Proveedor"
            If TxtNomProv.Text.Trim.ToString = "" Then
                cmdBuscar = New SqlCommand("Select distinct PoolComprasFacturasDatos.Proveedor,TablaProveedores.[pro-raz] from PoolComprasFacturasDatos left join TablaProveedores on PoolComprasFacturasDatos.empresa=TablaProveedores.[pro-emp] and PoolComprasFacturasDatos.Proveedor=TablaProveedores.[pro-cod] where PoolComprasFacturasDatos.empresa=@Empresa order by Tablaproveedores.[pro-raz]", db)
            Else
                ' Lists suppliers whose name sorts at or after the typed text, under the database
                ' collation. Typing "M" shows everything from the first name starting with M to
                ' the end of the list.
                cmdBuscar = New SqlCommand("Select distinct PoolComprasFacturasDatos.Proveedor,TablaProveedores.[pro-raz] from PoolComprasFacturasDatos inner join TablaProveedores on PoolComprasFacturasDatos.empresa=TablaProveedores.[pro-emp] and PoolComprasFacturasDatos.Proveedor=TablaProveedores.[pro-cod] where PoolComprasFacturasDatos.empresa=@Empresa and [pro-raz] >= @Proveedor  order by Tablaproveedores.[pro-raz]", db)
                cmdBuscar.Parameters.Add("@Proveedor", SqlDbType.NVarChar).Value = TxtNomProv.Text.Trim.ToString
            End If
            cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
            daBuscar = New SqlDataAdapter(cmdBuscar)
            dtBuscar = New DataTable : daBuscar.Fill(dtBuscar)
            GridBuscar.SetDataBinding(dtBuscar, "", True)
            GridBuscar.Visible = True
            GridBuscar.BringToFront()
            GridBuscar.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()

    End Sub
    ''' <summary>
    ''' Copies the picked date into the matching text box as dd/MM/yyyy, then calls that box's Leave
    ''' handler so the same validation and change check decide whether to reload.
    ''' </summary>
    Private Sub DTPDesde_CloseUp(sender As Object, e As EventArgs) Handles DTPDesde.CloseUp, DTPHasta.CloseUp
        Try
            If CType(sender, DateTimePicker).Name.ToUpper = "DTPDESDE" Then
                TxtDesde.Text = Format(CDate(CType(sender, DateTimePicker).Text), "dd/MM/yyyy")
                TxtDesde_Leave(TxtDesde, Nothing)
            ElseIf CType(sender, DateTimePicker).Name.ToUpper = "DTPHASTA" Then
                TxtHasta.Text = Format(CDate(CType(sender, DateTimePicker).Text), "dd/MM/yyyy")
                TxtHasta_Leave(TxtHasta, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Enter jumps to TxtHasta with its text selected. "/" is let through as the date separator,
    ''' and any key for which compruebaNumero returns 0 is swallowed.
    ''' </summary>
    Private Sub TxtDesde_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtDesde.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                TxtHasta.Focus()
                TxtHasta.SelectionStart = 0
                TxtHasta.SelectionLength = TxtHasta.Text.Length
                e.Handled = True
                Exit Sub
            End If
            If e.KeyChar = "/" Then Exit Sub
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' All three lookup buttons place the popup at Y=127, so any of them reaches this branch. The
    ''' chosen code and name are copied in, and TxtCodProv_Leave applies the supplier filter. The
    ''' popup is hidden in every case.
    ''' </summary>
    Private Sub GridBuscar_DoubleClick(sender As Object, e As EventArgs) Handles GridBuscar.DoubleClick
        Try
            If GridBuscar.Location.Y = 127 Then
                TxtCodProv.Text = GridBuscar.Columns(0).Text.Trim
                TxtNomProv.Text = GridBuscar.Columns(1).Text.Trim
                TxtCodProv_Leave(TxtCodProv, Nothing)
                TxtDesde.Focus()
                TxtDesde.SelectionStart = 0
                TxtDesde.SelectionLength = TxtDesde.Text.Length
            End If
            GridBuscar.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub GridGen_FetchCellStyle(sender As Object, e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles gridGen.FetchCellStyle, GridGen1.FetchCellStyle
        Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Shared by both grids. Non-empty values other than "0", outside column 6, are shown as
    ''' numbers with two decimals, for example "1234.5" becomes "1,234.50" (separators follow the
    ''' current culture). An exact "0" is blanked in every column. CDbl throws on non-numeric text,
    ''' and the Catch handles that.
    ''' </summary>
    Private Sub GridGen_FormatText(sender As Object, e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles gridGen.FormatText, GridGen1.FormatText
        Try
            If Not e.Value = "" Then
                If Not e.Value = "0" Then
                    If e.ColIndex <> 6 Then
                        e.Value = Format(CDbl(e.Value), "###,##0.00")

                    End If

                Else
                    e.Value = ""
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Enter moves to ComboTipo. Unlike the date boxes, "/" is not let through, so only keys
    ''' accepted by compruebaNumero reach the code box.
    ''' </summary>
    Private Sub TxtCodProv_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtCodProv.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                ComboTipo.Focus()
                e.Handled = True
                Exit Sub
            End If
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Checks the typed code against the suppliers that have invoices for the company. A match
    ''' shows its name (blank when there is none) and reloads only if the code differs from
    ''' Proveedor. No match restores the last accepted code, or clears the box when Proveedor is 0,
    ''' and keeps focus here. An empty box clears the name and resets Proveedor to 0, reloading only
    ''' if it was set.
    ''' </summary>
    Private Sub TxtCodProv_Leave(sender As Object, e As EventArgs) Handles TxtCodProv.Leave
        Try
            If TxtCodProv.Text <> "" Then
                cmdAux = New SqlCommand("Select distinct PoolComprasFacturasDatos.proveedor,TablaProveedores.[pro-raz] from PoolComprasFacturasDatos left join TablaProveedores on PoolComprasFacturasDatos.empresa=TablaProveedores.[pro-emp] and PoolComprasFacturasDatos.Proveedor=TablaProveedores.[pro-cod] where PoolComprasFacturasDatos.empresa=@empresa and PoolComprasFacturasDatos.proveedor=@Proveedor", db)
                cmdAux.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                cmdAux.Parameters.Add("@Proveedor", SqlDbType.Int).Value = TxtCodProv.Text.Trim
                daAux = New SqlDataAdapter(cmdAux)
                dtAux = New DataTable : daAux.Fill(dtAux)
                If dtAux.Rows.Count <> 0 Then
                    If dtAux.Rows(0).Item("pro-raz") IsNot DBNull.Value Then
                        TxtNomProv.Text = dtAux.Rows(0).Item("Pro-raz").ToString
                    Else
                        TxtNomProv.Text = ""
                    End If
                    ' Integer.Parse succeeds here because the code already matched an Int
                    ' parameter in the query. The comparison stops a plain tab-through from
                    ' reloading.
                    If Proveedor <> Integer.Parse(TxtCodProv.Text) Then
                        Proveedor = Integer.Parse(TxtCodProv.Text)
                        Mostrardatos()
                    End If
                Else
                    If Proveedor <> 0 Then
                        TxtCodProv.Text = Proveedor.ToString
                    Else
                        TxtCodProv.Text = ""
                    End If
                    TxtCodProv.Focus()
                    TxtCodProv.SelectionStart = 0
                    TxtCodProv.SelectionLength = TxtCodProv.Text.Length
                End If
            Else
                TxtNomProv.Text = ""
                If Proveedor <> 0 Then
                    Proveedor = 0
                    Mostrardatos()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' A valid date is normalised to dd/MM/yyyy and copied to the picker. Mostrardatos runs only
    ''' when the day differs from Desde. An empty box resets Desde to 01/01/0001, which is the
    ''' no-date value, and an invalid entry shows a message and keeps focus.
    ''' </summary>
    Private Sub TxtDesde_Leave(sender As Object, e As EventArgs) Handles TxtDesde.Leave
        Try
            If Not TxtDesde.Text = "" Then
                If IsDate(TxtDesde.Text) Then
                    TxtDesde.Text = Format(CDate(TxtDesde.Text), "dd/MM/yyyy")
                    DTPDesde.Text = TxtDesde.Text
                    ' Comparing formatted strings ignores any time of day stored in Desde.
                    If Not Format(CDate(TxtDesde.Text), "dd/MM/yyyy") = Format(Desde, "dd/MM/yyyy") Then
                        Desde = CDate(TxtDesde.Text)
                        Mostrardatos()
                    End If
                Else
                    MsgBox("La Fecha no es correcta")
                    TxtDesde.Focus()
                    TxtDesde.SelectionStart = 0
                    TxtDesde.SelectionLength = TxtDesde.Text.Length
                End If
            Else
                ' "01/01/0001" reads the same whether the culture puts the day or the month first,
                ' so this parse gives Date.MinValue in either case.
                If Desde <> Date.Parse("01/01/0001") Then
                    Desde = Date.Parse("01/01/0001")
                    Mostrardatos()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Enter moves on to TxtCodProv with its text selected. Other keys follow the same filter as
    ''' TxtDesde.
    ''' </summary>
    Private Sub TxtHasta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtHasta.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                TxtCodProv.Focus()
                TxtCodProv.SelectionStart = 0
                TxtCodProv.SelectionLength = TxtCodProv.Text.Length
                Exit Sub
            End If
            If e.KeyChar = "/" Then Exit Sub
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same rules as TxtDesde_Leave, applied to Hasta and DTPHasta: normalise and sync, reload only
    ''' on a changed day, and use 01/01/0001 when the box is empty.
    ''' </summary>
    Private Sub TxtHasta_Leave(sender As Object, e As EventArgs) Handles TxtHasta.Leave
        Try
            If Not TxtHasta.Text = "" Then
                If IsDate(TxtHasta.Text) Then
                    TxtHasta.Text = Format(CDate(TxtHasta.Text), "dd/MM/yyyy")
                    DTPHasta.Text = TxtHasta.Text
                    If Not Format(CDate(TxtHasta.Text), "dd/MM/yyyy") = Format(Hasta, "dd/MM/yyyy") Then
                        Hasta = CDate(TxtHasta.Text)
                        Mostrardatos()
                    End If
                Else
                    MsgBox("La Fecha no es correcta")
                    TxtHasta.Focus()
                    TxtHasta.SelectionStart = 0
                    TxtHasta.SelectionLength = TxtHasta.Text.Length
                End If
            Else
                If Hasta <> Date.Parse("01/01/0001") Then
                    Hasta = Date.Parse("01/01/0001")
                    Mostrardatos()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Moving within GridGen1 refreshes the detail lines. The row-count check keeps MostrarLineas
    ''' from running while dtGen is empty.
    ''' </summary>
    Private Sub GridGen1_RowColChange(sender As Object, e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles GridGen1.RowColChange
        Try
            If dtGen.Rows.Count > 0 Then
                MostrarLineas()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
End Class

Imports System.Data.SqlClient
Imports System.Text
''' <summary>
''' Compares, for each RF-type flat-rate client of the current company, the invoice amounts in
''' ReciboGrafico with the receipts in TPRecibosSinFacturas over a date range, and can create
''' receipts for the difference. Visualizar rebuilds three work tables named per company and user
''' (clients, invoices, receipts). It then builds a summary in dtResumen that feeds both summary
''' grids, and moving through GridResumen1 loads one client's invoice–receipt detail into GridDatos.
''' Changing the client or a date through the text boxes or pickers clears the grids, so results
''' from older filters are not left on screen. btnOkImportacion walks dtResumen and, for each client
''' with a nonzero Desvio, writes a row to recibo and one to TPRecibosSinFacturas, then reruns
''' Visualizar. The detail, navigation and receipt actions read the work tables and dtResumen, so
''' they expect Visualizar to have run first.
''' </summary>
Public Class FrmControlReciboSinFactu
    '-- Para la Carga de las rejillas
    Dim cmdBuscar As SqlCommand
    Dim daBuscar As SqlDataAdapter
    Dim dtBuscar As DataTable
    Dim cmdResumen As SqlCommand
    Dim daResumen As SqlDataAdapter
    ''' <summary>
    ''' Summary rows from the last Visualizar run. The table is bound to both summary grids and is
    ''' read by the navigation buttons and by btnOkImportacion.
    ''' </summary>
    Dim dtResumen As DataTable
    Dim cmdDatos As SqlCommand
    Dim daDatos As SqlDataAdapter
    Dim dtDatos As DataTable
    Dim cmdAux As SqlCommand
    Dim daAux As SqlDataAdapter
    Dim dtAux As DataTable
    '-- Variables para las búsquedas
    Dim Fecha1 As Date
    ''' <summary>
    ''' Fecha1 and Fecha2 hold the last accepted Desde and Hasta dates. The Leave handlers compare a
    ''' newly typed date with them and clear the results only when the day differs.
    ''' </summary>
    Dim Fecha2 As Date
    ''' <summary>
    ''' Client code used by the last Visualizar run, or 0 when that run covered all clients.
    ''' TxtCodCli_Leave compares against it and puts it back when an unknown code is typed.
    ''' </summary>
    Dim Cliente As Integer
    ''' <summary>
    ''' Work table names are built at load as a prefix plus the trimmed company and user codes, so
    ''' each company and user pair gets its own tables; e.g. company 3 and user 12 give
    ''' TmpClientes312.
    ''' </summary>
    Dim TablaClientes As String
    Dim TablaFacturas As String
    Dim TablaRecibos As String
    ''' <summary>
    ''' Index of the summary row chosen by the navigation buttons. It is kept between clicks and
    ''' held between 0 and dtResumen.Rows.Count - 1.
    ''' </summary>
    Dim FilaSeleccionada As Integer
    Private Sub FrmControlReciboSinFactu_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            TablaClientes = "TmpClientes" & Datos.CodigoEmpresa.Trim & Datos.CodigoUsuario.Trim
            TablaFacturas = "TmpFacturas" & Datos.CodigoEmpresa.Trim & Datos.CodigoUsuario.Trim
            TablaRecibos = "TmpRecibos" & Datos.CodigoEmpresa.Trim & Datos.CodigoUsuario.Trim
            '-- Inicializar las fechas del groupbox
            DTPDesde.Value = Date.Parse(Format(DateAndTime.Now, "dd/MM/yyyy"))
            DTPHasta.Value = Date.Parse(Format(DateAndTime.Now, "dd/MM/yyyy"))
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtCodCli_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtCodCli.KeyPress
        Try
            ' Enter (code 13) moves to the Desde field with its text selected, and marks the key
            ' handled so no carriage return reaches the box.
            If Asc(e.KeyChar) = 13 Then
                TxtDesde.Focus()
                TxtDesde.SelectionStart = 0
                TxtDesde.SelectionLength = TxtDesde.Text.Length
                e.Handled = True
                Exit Sub
            End If
            ' Any other key is discarded when Datos.compruebaNumero returns 0 for its character
            ' code.
            If Datos.compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtCodCli_Leave(sender As Object, e As EventArgs) Handles TxtCodCli.Leave
        Try
            If TxtCodCli.Text <> "" Then
                ' A code equal to the last visualized client needs no lookup. Only a changed code
                ' is checked and clears the results.
                If Integer.Parse(TxtCodCli.Text) <> Cliente Then
                    ' The code is accepted only if the client exists in Abonados for this company
                    ' and has a TarifaPlanaClientes row of type RF, the same set the search grid
                    ' lists.
                    cmdAux = New SqlCommand("Select Abonados.NombreTitular from Abonados inner join TarifaPlanaClientes on Abonados.empresa=TArifaPlanaClientes.empresa and Abonados.CodAbonado=TarifaPlanaClientes.Cliente where Abonados.empresa=@Empresa and Abonados.CodAbonado=@Cliente and TarifaPlanaClientes.Tipo=@Tipo", Datos.db)
                    cmdAux.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
                    cmdAux.Parameters.Add("@Cliente", SqlDbType.Int).Value = Integer.Parse(TxtCodCli.Text)
                    cmdAux.Parameters.Add("@Tipo", SqlDbType.NVarChar).Value = "RF"
                    daAux = New SqlDataAdapter(cmdAux)
                    dtAux = New DataTable
                    daAux.Fill(dtAux)
                    If dtAux.Rows.Count <> 0 Then
                        If dtAux.Rows(0)("NombreTitular") IsNot DBNull.Value Then
                            TxtNomCli.Text = dtAux.Rows(0)("NombreTitular").ToString
                        Else
                            TxtNomCli.Text = ""
                        End If
                    Else
                        ' Unknown code: the last visualized client is put back, or both boxes are
                        ' emptied when there is none. Focus returns with the text selected so it
                        ' can be retyped, and the grids are left as they were.
                        If Cliente <> 0 Then
                            TxtCodCli.Text = Cliente.ToString
                        Else
                            TxtCodCli.Text = ""
                            TxtNomCli.Text = ""
                        End If
                        TxtCodCli.Focus()
                        TxtCodCli.SelectionStart = 0
                        TxtCodCli.SelectionLength = TxtCodCli.Text.Length
                        Exit Sub
                    End If
                    ' A newly accepted client makes the summary, detail and totals stale, so all
                    ' are cleared until Visualizar runs again.
                    GridResumen.SetDataBinding(Nothing, "", True)
                    GridResumen1.SetDataBinding(Nothing, "", True)
                    GridDatos.SetDataBinding(Nothing, "", True)
                    TxtImporteFactu.Text = ""
                    TxtImporteR.Text = ""
                End If
            Else
                ' Emptying the box means all clients. Results are cleared only if the last run was
                ' for a single client, since an all-clients run already matches the empty filter.
                If Cliente <> 0 Then
                    Cliente = 0
                    GridResumen.SetDataBinding(Nothing, "", True)
                    GridResumen1.SetDataBinding(Nothing, "", True)
                    GridDatos.SetDataBinding(Nothing, "", True)
                    TxtImporteFactu.Text = ""
                    TxtImporteR.Text = ""
                End If
                TxtNomCli.Text = ""
            End If
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtNomCli_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtNomCli.KeyPress
        Try
            ' Enter jumps to the Desde field. Unlike the code box, any character can be typed here
            ' because the name only serves as search text for the name buttons.
            If Asc(e.KeyChar) = 13 Then
                TxtDesde.Focus()
                TxtDesde.SelectionStart = 0
                TxtDesde.SelectionLength = TxtDesde.Text.Length
                e.Handled = True
            End If
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtDesde_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtDesde.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                TxtHasta.Focus()
                TxtHasta.SelectionStart = 0
                TxtHasta.SelectionLength = TxtHasta.Text.Length
                e.Handled = True
                Exit Sub
            End If
            ' The slash is let through so dd/MM/yyyy text can be typed; other characters go
            ' through the same number check as the client code.
            If e.KeyChar = "/" Then Exit Sub
            If Datos.compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtDesde_Leave(sender As Object, e As EventArgs) Handles TxtDesde.Leave
        Try
            If TxtDesde.Text.Trim <> "" Then
                ' Text that is not a date is left as typed and changes nothing. A valid date is
                ' rewritten as dd/MM/yyyy and copied into the picker.
                If IsDate(TxtDesde.Text) Then
                    TxtDesde.Text = Format(CDate(TxtDesde.Text), "dd/MM/yyyy")
                    DTPDesde.Value = Date.Parse(TxtDesde.Text)
                    ' Comparing the formatted text with Fecha1 means only a real change of day
                    ' updates Fecha1 and clears the grids and totals.
                    If TxtDesde.Text.ToString <> Format(Fecha1, "dd/MM/yyyy") Then
                        Fecha1 = Date.Parse(TxtDesde.Text)
                        GridResumen.SetDataBinding(Nothing, "", True)
                        GridResumen1.SetDataBinding(Nothing, "", True)
                        GridDatos.SetDataBinding(Nothing, "", True)
                        TxtImporteFactu.Text = ""
                        TxtImporteR.Text = ""
                    End If
                End If
            End If
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtHasta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtHasta.KeyPress
        Try
            ' Enter wraps focus back to the client code, closing the cycle code, Desde, Hasta.
            If Asc(e.KeyChar) = 13 Then
                TxtCodCli.Focus()
                TxtCodCli.SelectionStart = 0
                TxtCodCli.SelectionLength = TxtCodCli.Text.Length
                e.Handled = True
                Exit Sub
            End If
            If e.KeyChar = "/" Then Exit Sub
            If Datos.compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtHasta_Leave(sender As Object, e As EventArgs) Handles TxtHasta.Leave
        Try
            ' Same rules as TxtDesde_Leave, using Fecha2 to detect a change.
            If TxtHasta.Text.ToString <> "" Then
                If IsDate(TxtHasta.Text) Then
                    TxtHasta.Text = Format(CDate(TxtHasta.Text), "dd/MM/yyyy")
                    DTPHasta.Value = Date.Parse(TxtHasta.Text)
                    If TxtHasta.Text.ToString <> Format(Fecha2, "dd/MM/yyyy") Then
                        Fecha2 = Date.Parse(TxtHasta.Text)
                        GridResumen.SetDataBinding(Nothing, "", True)
                        GridResumen1.SetDataBinding(Nothing, "", True)
                        GridDatos.SetDataBinding(Nothing, "", True)
                        TxtImporteFactu.Text = ""
                        TxtImporteR.Text = ""
                    End If
                End If
            End If
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub DTPDesde_CloseUp(sender As Object, e As EventArgs) Handles DTPHasta.CloseUp, DTPDesde.CloseUp, _
        DTPFechaRecibo.CloseUp, DTPFechaRemesar.CloseUp
        Try
            ' One handler serves four pickers, told apart by control name. The picked value is
            ' written into the matching text box and that box's Leave handler is called, so picked
            ' and typed dates go through the same formatting and clearing.
            If DirectCast(sender, DateTimePicker).Name.ToUpper = "DTPDESDE" Then
                TxtDesde.Text = Format(DTPDesde.Value, "dd/MM/yyyy")
                TxtDesde_Leave(TxtDesde, e)
            ElseIf DirectCast(sender, DateTimePicker).Name.ToUpper = "DTPHASTA" Then
                TxtHasta.Text = Format(DTPHasta.Value, "dd/MM/yyyy")
                TxtHasta_Leave(TxtHasta, e)
            ElseIf DirectCast(sender, DateTimePicker).Name.ToUpper = "DTPFECHARECIBO" Then
                TxtFechaRecibo.Text = Format(DTPFechaRecibo.Value, "dd/MM/yyyy")
                TxtFechaRecibo_Leave(TxtFechaRecibo, e)
            ElseIf DirectCast(sender, DateTimePicker).Name.ToUpper = "DTPFECHAREMESAR" Then
                TxtFechaRemesar.Text = Format(DTPFechaRemesar.Value, "dd/MM/yyyy")
                TxtFechaRemesar_Leave(TxtFechaRecibo, e)
            End If
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub
    Private Sub BtnCodProv_Click(sender As Object, e As EventArgs) Handles BtnCodProv.Click
        Try
            ' The three search buttons share GridBuscar and mark which one opened it by its X
            ' position (83, 84 or 85). Clicking the same button again hides the grid, while
            ' another button reloads and moves it.
            If GridBuscar.Visible And GridBuscar.Location = New Point(83, 117) Then
                GridBuscar.Visible = False
                Exit Sub
            End If
            ' Lists every RF client of the company, ordered by code, with no filter on the typed
            ' name.
            cmdBuscar = New SqlCommand("Select distinct TarifaPlanaClientes.Cliente,Abonados.NombreTitular from Abonados inner join TarifaPlanaClientes on Abonados.empresa=TArifaPlanaClientes.empresa and Abonados.CodAbonado=TarifaPlanaClientes.Cliente where Abonados.empresa=@Empresa and TarifaPlanaClientes.Tipo=@Tipo order by TarifaPlanaClientes.Cliente", Datos.db)
            cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
            cmdBuscar.Parameters.Add("@Tipo", SqlDbType.NVarChar).Value = "RF"
            daBuscar = New SqlDataAdapter(cmdBuscar)
            dtBuscar = New DataTable
            daBuscar.Fill(dtBuscar)
            GridBuscar.Location = New Point(83, 117)
            GridBuscar.SetDataBinding(dtBuscar, "", True)
            GridBuscar.Visible = True
            GridBuscar.BringToFront()
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub BtnNomProv1_Click(sender As Object, e As EventArgs) Handles BtnNomProv1.Click
        Try
            ' Second search button: a second click on it hides the grid, as with the code button.
            If GridBuscar.Visible And GridBuscar.Location = New Point(84, 117) Then
                GridBuscar.Visible = False
                Exit Sub
            End If
            ' An empty name lists all RF clients by name. Otherwise LIKE with % on both sides
            ' matches the text anywhere in the name; e.g. "ana" finds every name containing "ana".
            If TxtNomCli.Text.Trim = "" Then
                cmdBuscar = New SqlCommand("Select distinct TarifaPlanaClientes.Cliente,Abonados.NombreTitular from Abonados inner join TarifaPlanaClientes on Abonados.empresa=TArifaPlanaClientes.empresa and Abonados.CodAbonado=TarifaPlanaClientes.Cliente where Abonados.empresa=@Empresa and TarifaPlanaClientes.Tipo=@Tipo order by Abonados.NombreTitular", Datos.db)
            Else
                cmdBuscar = New SqlCommand("Select distinct TarifaPlanaClientes.Cliente,Abonados.NombreTitular from Abonados inner join TarifaPlanaClientes on Abonados.empresa=TArifaPlanaClientes.empresa and Abonados.CodAbonado=TarifaPlanaClientes.Cliente where Abonados.empresa=@Empresa and TarifaPlanaClientes.Tipo=@Tipo and Abonados.NombreTitular like @Nombre order by Abonados.NombreTitular", Datos.db)
                cmdBuscar.Parameters.Add("@Nombre", SqlDbType.NVarChar).Value = "%" & TxtNomCli.Text.Trim & "%"
            End If
            cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
            cmdBuscar.Parameters.Add("@Tipo", SqlDbType.NVarChar).Value = "RF"
            daBuscar = New SqlDataAdapter(cmdBuscar)
            dtBuscar = New DataTable
            daBuscar.Fill(dtBuscar)
            GridBuscar.Location = New Point(84, 117)
            GridBuscar.SetDataBinding(dtBuscar, "", True)
            GridBuscar.Visible = True
            GridBuscar.BringToFront()
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub BtnNomProv2_Click(sender As Object, e As EventArgs) Handles BtnNomProv2.Click
        Try
            ' Third search button, same toggle as the other two.
            If GridBuscar.Visible And GridBuscar.Location = New Point(85, 117) Then
                GridBuscar.Visible = False
                Exit Sub
            End If
            ' Instead of a contains match, >= lists the names that sort at or after the typed
            ' text, so the list starts from that point alphabetically.
            If TxtNomCli.Text.Trim = "" Then
                cmdBuscar = New SqlCommand("Select distinct TarifaPlanaClientes.Cliente,Abonados.NombreTitular from Abonados inner join TarifaPlanaClientes on Abonados.empresa=TArifaPlanaClientes.empresa and Abonados.CodAbonado=TarifaPlanaClientes.Cliente where Abonados.empresa=@Empresa and TarifaPlanaClientes.Tipo=@Tipo order by Abonados.NombreTitular", Datos.db)
            Else
                cmdBuscar = New SqlCommand("Select distinct TarifaPlanaClientes.Cliente,Abonados.NombreTitular from Abonados inner join TarifaPlanaClientes on Abonados.empresa=TArifaPlanaClientes.empresa and Abonados.CodAbonado=TarifaPlanaClientes.Cliente where Abonados.empresa=@Empresa and TarifaPlanaClientes.Tipo=@Tipo and Abonados.NombreTitular >= @Nombre order by Abonados.NombreTitular", Datos.db)
                cmdBuscar.Parameters.Add("@Nombre", SqlDbType.NVarChar).Value = TxtNomCli.Text.Trim
            End If
            cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
            cmdBuscar.Parameters.Add("@Tipo", SqlDbType.NVarChar).Value = "RF"
            daBuscar = New SqlDataAdapter(cmdBuscar)
            dtBuscar = New DataTable
            daBuscar.Fill(dtBuscar)
            GridBuscar.Location = New Point(85, 117)
            GridBuscar.SetDataBinding(dtBuscar, "", True)
            GridBuscar.Visible = True
            GridBuscar.BringToFront()
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        Try
            Dim cmdAux As SqlCommand
            ' Work tables from an earlier run are dropped first, because the SELECT INTO
            ' statements below create them.
            If Datos.ExisteTabla(TablaClientes) Then
                cmdAux = New SqlCommand("Drop table " & TablaClientes & "", Datos.db)
                cmdAux.ExecuteNonQuery()
            End If
            If Datos.ExisteTabla(TablaRecibos) Then
                cmdAux = New SqlCommand("Drop table " & TablaRecibos & "", Datos.db)
                cmdAux.ExecuteNonQuery()
            End If
            If Datos.ExisteTabla(TablaFacturas) Then
                cmdAux = New SqlCommand("Drop table " & TablaFacturas & "", Datos.db)
                cmdAux.ExecuteNonQuery()
            End If
            '-- Fechas
            Dim SQLCondicionFechas1 As New StringBuilder
            Dim SQLCondicionFechas2 As New StringBuilder
            ' Two copies of the date filter are built because invoices are filtered on
            ' ReciboGrafico.Fecha and receipts on TPRecibosSinFacturas.FechaRecibo. An empty box
            ' leaves that end of the range open.
            If TxtDesde.Text <> "" Then
                SQLCondicionFechas1.Append(" and ReciboGrafico.Fecha>='" & Format(CDate(TxtDesde.Text), "dd/MM/yyyy") & "'")
                SQLCondicionFechas2.Append(" and TPRecibosSinFacturas.FechaRecibo>='" & Format(CDate(TxtDesde.Text), "dd/MM/yyyy") & "'")
            End If
            If TxtHasta.Text <> "" Then
                SQLCondicionFechas1.Append(" and ReciboGrafico.Fecha<='" & Format(CDate(TxtHasta.Text), "dd/MM/yyyy") & "'")
                SQLCondicionFechas2.Append(" and TPRecibosSinFacturas.FechaRecibo<='" & Format(CDate(TxtHasta.Text), "dd/MM/yyyy") & "'")
            End If
            '-- Clientes
            If TxtCodCli.Text <> "" Then
                ' Cliente records the filter used by this run; TxtCodCli_Leave compares later
                ' edits against it.
                Cliente = Integer.Parse(TxtCodCli.Text)
                ' A single code is copied straight from Abonados. With no code, every RF client of
                ' the company is copied, once each thanks to distinct.
                cmdAux = New SqlCommand("Select Empresa,CodAbonado,NombreTitular into " & TablaClientes & " from Abonados where empresa=@Empresa and CodAbonado=@Cliente", Datos.db)
                cmdAux.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
                cmdAux.Parameters.Add("@Cliente", SqlDbType.Int).Value = Integer.Parse(TxtCodCli.Text)
            Else
                Cliente = 0
                cmdAux = New SqlCommand("Select distinct Abonados.Empresa,Abonados.CodAbonado,Abonados.NombreTitular into " & TablaClientes & " from Abonados inner join TarifaPlanaClientes on Abonados.empresa=TArifaPlanaClientes.empresa and Abonados.CodAbonado=TarifaPlanaClientes.Cliente where Abonados.empresa=@Empresa and TarifaPlanaClientes.Tipo=@Tipo ", Datos.db)
                cmdAux.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
                cmdAux.Parameters.Add("@Tipo", SqlDbType.NVarChar).Value = "RF"
            End If
            ' ExecuteScalar only runs the SELECT INTO here; its return value is not used.
            cmdAux.ExecuteScalar()
            '-- Facturas
            cmdAux = New SqlCommand("Select row_number() over (Partition by ReciboGrafico.CodAbonado order by ReciboGrafico.CodAbonado,ReciboGrafico.NumFactura) as Orden,ReciboGrafico.Empresa,ReciboGrafico.CodAbonado,ReciboGrafico.NumFactura,ReciboGrafico.Fecha,REciboGrafico.Importe into " & TablaFacturas & " from " & TablaClientes & " inner join ReciboGrafico on " & TablaClientes & ".empresa=ReciboGrafico.empresa and " & TablaClientes & ".codabonado=ReciboGrafico.CodAbonado Where " & TablaClientes & ".empresa=@Empresa " & SQLCondicionFechas1.ToString & " ", Datos.db)
            cmdAux.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
            cmdAux.ExecuteScalar()
            '-- Recibos
            cmdAux = New SqlCommand("Select row_number() over (Partition by TPRecibosSinFacturas.Cliente order by TPRecibosSinFacturas.Cliente,TPRecibosSinFacturas.Recibo) as Orden,TPRecibosSinFacturas.Empresa,TPRecibosSinFacturas.Cliente,TPRecibosSinFacturas.Recibo,TPRecibosSinFacturas.FechaRecibo,TPRecibosSinFacturas.Importe as ImporteRecibo,TPRecibosSinFacturas.FechaARemesar into " & TablaRecibos & " from " & TablaClientes & " inner join TPRecibosSinFacturas on " & TablaClientes & ".empresa=TPRecibosSinFacturas.Empresa and " & TablaClientes & ".codabonado=TPRecibosSinFacturas.Cliente where " & TablaClientes & ".empresa=@Empresa " & SQLCondicionFechas2.ToString & "", Datos.db)
            cmdAux.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
            cmdAux.ExecuteScalar()
            '-- Montar el Grid Resumen
            cmdResumen = New SqlCommand("Select " & TablaClientes & ".CodAbonado," & TablaClientes & ".NombreTitular,count(" & TablaFacturas & ".NumFactura) as Facturas,sum(isnull(" & TablaFacturas & ".Importe,0)) as Importe,Recibos.Recibo as Recibos,isnull(Recibos.ImporteRecibo,0) as ImporteRecibo,round(sum(isnull(" & TablaFacturas & ".Importe,0))-isnull(Recibos.ImporteRecibo,0),2) as Desvio from " & TablaClientes & " left join " & TablaFacturas & " on " & TablaClientes & ".empresa=" & TablaFacturas & ".empresa and " & TablaClientes & ".codabonado=" & TablaFacturas & ".codabonado left join (Select " & TablaRecibos & ".Cliente,count(" & TablaRecibos & ".Recibo) as Recibo,sum(isnull(" & TablaRecibos & ".ImporteRecibo,0)) as ImporteRecibo from " & TablaRecibos & " group by " & TablaRecibos & ".Cliente) as Recibos  on " & TablaClientes & ".CodAbonado=Recibos.Cliente group by " & TablaClientes & ".CodAbonado," & TablaClientes & ".NombreTitular,Recibos.Recibo,isnull(Recibos.ImporteRecibo,0) order by " & TablaClientes & ".CodAbonado ", Datos.db)
            daResumen = New SqlDataAdapter(cmdResumen)
            dtResumen = New DataTable
            daResumen.Fill(dtResumen)
            ' Both summary grids are bound to the same table, so they show the same rows.
            GridResumen.SetDataBinding(dtResumen, "", True)
            GridResumen1.SetDataBinding(dtResumen, "", True)
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub GridBuscar_DoubleClick(sender As Object, e As EventArgs) Handles GridBuscar.DoubleClick
        Try
            ' Copies the chosen row's code and name, then runs the code box's Leave logic so the
            ' choice is checked and old results are cleared, as with a typed code.
            TxtCodCli.Text = Me.GridBuscar.Columns(0).Text.Trim
            TxtNomCli.Text = Me.GridBuscar.Columns(1).Text.Trim
            TxtCodCli_Leave(TxtCodCli, e)
            GridBuscar.Visible = False
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub Primero_Click(sender As Object, e As EventArgs) Handles Primero.Click
        Try
            ' With no summary rows nothing happens.
            If dtResumen.Rows.Count = 0 Then Exit Sub
            FilaSeleccionada = 0
            GridResumen.SelectedRows.Clear()
            ' Marks the row as selected and moves the grid's current row to the same index through
            ' Bookmark.
            GridResumen.SelectedRows.Add(FilaSeleccionada)
            GridResumen.Bookmark = FilaSeleccionada
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub GridDatos_FormatText(sender As Object, e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles GridDatos.FormatText
        Try
            ' Amounts in the detail grid are shown with group separators and two decimals. Zero or
            ' empty values are shown blank.
            If e.Column.DataField = "Importe" Or e.Column.DataField = "ImporteRecibo" Then
                If e.Value.ToString <> "0" And e.Value.ToString <> "" Then
                    e.Value = Format(Double.Parse(e.Value), "###,##0.00")
                Else
                    e.Value = ""
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub Anterior_Click(sender As Object, e As EventArgs) Handles Anterior.Click
        Try
            If dtResumen.Rows.Count = 0 Then Exit Sub
            ' At the first row the position stays put and a message is shown, rather than wrapping
            ' to the end.
            If FilaSeleccionada = 0 Then
                MsgBox("No hay mas registros")
                Exit Sub
            End If
            FilaSeleccionada = FilaSeleccionada - 1
            GridResumen.SelectedRows.Clear()
            GridResumen.SelectedRows.Add(FilaSeleccionada)
            GridResumen.Bookmark = FilaSeleccionada
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub Ultimo_Click(sender As Object, e As EventArgs) Handles Ultimo.Click
        Try
            If dtResumen.Rows.Count = 0 Then Exit Sub
            ' The last row index is Count - 1; e.g. 5 summary rows give index 4.
            FilaSeleccionada = dtResumen.Rows.Count - 1
            GridResumen.SelectedRows.Clear()
            GridResumen.SelectedRows.Add(FilaSeleccionada)
            GridResumen.Bookmark = FilaSeleccionada
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub Siguiente_Click(sender As Object, e As EventArgs) Handles Siguiente.Click
        Try
            If dtResumen.Rows.Count = 0 Then Exit Sub
            ' At the last row the position stays put and a message is shown, rather than wrapping
            ' to the start.
            If FilaSeleccionada = dtResumen.Rows.Count - 1 Then
                MsgBox("No hay mas registros")
                Exit Sub
            End If
            FilaSeleccionada = FilaSeleccionada + 1
            GridResumen.SelectedRows.Clear()
            GridResumen.SelectedRows.Add(FilaSeleccionada)
            GridResumen.Bookmark = FilaSeleccionada
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtFechaRecibo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtFechaRecibo.KeyPress
        Try
            ' Enter moves on to the remittance date with its text selected.
            If Asc(e.KeyChar) = 13 Then
                TxtFechaRemesar.Focus()
                TxtFechaRemesar.SelectionStart = 0
                TxtFechaRemesar.SelectionLength = TxtFechaRemesar.Text.Length
                e.Handled = True
                Exit Sub
            End If
            If e.KeyChar = "/" Then Exit Sub
            If Datos.compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtFechaRecibo_Leave(sender As Object, e As EventArgs) Handles TxtFechaRecibo.Leave
        Try
            If TxtFechaRecibo.Text <> "" Then
                ' Only normalizes the text and syncs the picker. These dates are used when
                ' receipts are created, not in the search, so nothing is cleared.
                If IsDate(TxtFechaRecibo.Text) Then
                    TxtFechaRecibo.Text = Format(CDate(TxtFechaRecibo.Text), "dd/MM/yyyy")
                    DTPFechaRecibo.Value = Date.Parse(TxtFechaRecibo.Text)
                End If
            End If
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtFechaRemesar_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtFechaRemesar.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                ' Enter returns to the client code without selecting its text.
                TxtCodCli.Focus()
                e.Handled = True
                Exit Sub
            End If
            If e.KeyChar = "/" Then Exit Sub
            If Datos.compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtFechaRemesar_Leave(sender As Object, e As EventArgs) Handles TxtFechaRemesar.Leave
        Try
            If TxtFechaRemesar.Text <> "" Then
                If IsDate(TxtFechaRemesar.Text) Then
                    TxtFechaRemesar.Text = Format(CDate(TxtFechaRemesar.Text), "dd/MM/yyyy")
                    DTPFechaRemesar.Value = Date.Parse(TxtFechaRemesar.Text)
                End If
            End If
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub btnCancelarImportacion_Click(sender As Object, e As EventArgs) Handles btnCancelarImportacion.Click
        ' Hides the receipt panel without writing anything.
        PanelRecibo.Visible = False
    End Sub
    Private Sub GuardarRecibo_Click(sender As Object, e As EventArgs) Handles GuardarRecibo.Click
        Try
            ' Shows the panel where the receipt and remittance dates are entered; the writing
            ' happens in btnOkImportacion.
            PanelRecibo.Location = New Point(343, 214)
            PanelRecibo.Visible = True
            PanelRecibo.BringToFront()
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub btnOkImportacion_Click(sender As Object, e As EventArgs) Handles btnOkImportacion.Click
        Try
            Dim i As Integer
            '-- Primero grabamos las facturas
            If MessageBox.Show("Desea crear un Recibo con los datos Visualizados?", "Welnerio", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then Exit Sub
            If TxtFechaRecibo.Text.Trim = "" Then
                MessageBox.Show("Debe introducir una Fecha de Recibo")
                TxtFechaRecibo.Focus()
                TxtFechaRecibo.SelectionStart = 0
                TxtFechaRecibo.SelectionLength = Len(TxtFechaRecibo.Text)
                Exit Sub
            End If
            ' The table is filled with the rows of company 0 so it has recibo's columns.
            ' SqlCommandBuilder derives the insert and update commands from this select.
            Dim cmdFactu As New SqlCommand("Select * from recibo where CODIGO_EMPRESA=0", Datos.db)
            Dim daFactu As New SqlDataAdapter(cmdFactu)
            Dim dtFactu As New DataTable
            daFactu.Fill(dtFactu)
            Dim cb As New SqlCommandBuilder(daFactu)
            daFactu.UpdateCommand = cb.GetUpdateCommand
            daFactu.InsertCommand = cb.GetInsertCommand
            ' Same setup for TPRecibosSinFacturas, the table Visualizar reads receipts from, so
            ' rows added here are counted in the next run.
            Dim cmdRecibos As New SqlCommand("Select * from TPRecibosSinFacturas where empresa=0", Datos.db)
            Dim daRecibos As New SqlDataAdapter(cmdRecibos)
            Dim dtRecibos As New DataTable
            daRecibos.Fill(dtRecibos)
            Dim cbr As New SqlCommandBuilder(daRecibos)
            daRecibos.UpdateCommand = cbr.GetUpdateCommand
            daRecibos.InsertCommand = cbr.GetInsertCommand
            '--Bucle
            Dim NumeroFra As Long
            ' One receipt per summary row whose Desvio is not null and whose text is not "0".
            ' Clients that are already balanced are skipped.
            For i = 0 To dtResumen.Rows.Count - 1
                If dtResumen.Rows(i)("Desvio") IsNot DBNull.Value Then
                    If dtResumen.Rows(i)("Desvio").ToString <> "0" Then
                        '-- Leer el Numero de Factura a introducir
                        Dim cmdAux2 As New SqlCommand("Select isnull(max(numero_recibo),88990000)+1 as maximo from recibo where codigo_empresa=@Empresa and Numero_recibo like '8899%' and len(numero_recibo)=8", Datos.db)
                        cmdAux2.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
                        Dim FilaFactu As DataRow = dtFactu.NewRow
                        FilaFactu("codigo_Empresa") = Datos.CodigoEmpresa
                        FilaFactu("Numero_recibo") = cmdAux2.ExecuteScalar
                        ' NumeroFra keeps the number for locating the row, for Codigo_factura, and
                        ' as the receipt number in TPRecibosSinFacturas.
                        NumeroFra = Long.Parse(FilaFactu("Numero_recibo").ToString)
                        FilaFactu("Codigo_Cliente") = dtResumen.Rows(i)("CodAbonado")
                        dtFactu.Rows.Add(FilaFactu)
                        '-- Buscamos la Fila en las Facturas
                        Dim Fila As Integer = 0
                        ' Finds the index of the row just added by matching its number and client,
                        ' because the remaining fields are set through dtFactu.Rows(Fila).
                        For Each x As DataRow In dtFactu.Rows
                            If x("Numero_recibo").ToString = NumeroFra.ToString _
                                And x("Codigo_Cliente").ToString = dtResumen.Rows(i)("CodAbonado").ToString Then Exit For
                            Fila = Fila + 1
                        Next
                        dtFactu.Rows(Fila)("Codigo_factura") = NumeroFra
                        dtFactu.Rows(Fila)("Fecha_Factura") = Date.Parse(TxtFechaRecibo.Text)
                        If TxtFechaRemesar.Text <> "" Then dtFactu.Rows(Fila)("FechaARemesar") = Date.Parse(TxtFechaRemesar.Text)
                        ' The due date is the receipt date plus 7 days.
                        dtFactu.Rows(Fila)("Fecha_Vencimiento") = DateAndTime.DateAdd(DateInterval.Day, 7, Date.Parse(TxtFechaRecibo.Text))
                        ' The amount is the client's Desvio rounded to 2 decimals by
                        ' Datos.RoundSys.
                        dtFactu.Rows(Fila)("Importe") = Datos.RoundSys(Double.Parse(dtResumen.Rows(i)("Desvio").ToString), 2)
                        ' The payment method comes from Abonados.TipoCobro. If that finds no row,
                        ' TablaClientes [cli-pag] is tried with the same parameters, and the field
                        ' stays unset when neither returns a row.
                        cmdAux = New SqlCommand("Select TipoCobro as FormaPago from Abonados where empresa=@Empresa and CodAbonado=@Cliente", Datos.db)
                        cmdAux.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
                        cmdAux.Parameters.Add("@Cliente", SqlDbType.Int).Value = dtResumen.Rows(i)("CodAbonado")
                        daAux = New SqlDataAdapter(cmdAux)
                        dtAux = New DataTable
                        daAux.Fill(dtAux)
                        If dtAux.Rows.Count = 0 Then
                            cmdAux.CommandText = "Select [cli-pag] as FormaPago from TablaClientes where [cli-emp]=@empresa and [cli-cli]=@cliente"
                            daAux = New SqlDataAdapter(cmdAux)
                            dtAux = New DataTable
                            daAux.Fill(dtAux)
                        End If
                        If dtAux.Rows.Count <> 0 Then
                            dtFactu.Rows(Fila)("Forma_de_pago") = dtAux.Rows(0)("FormaPago")
                        End If
                        ' tipodoc takes the code of the TipoDocumento entry whose text is "Giro",
                        ' and is left unset if there is no such entry.
                        cmdAux = New SqlCommand("Select [td-codigo]  from TipoDocumento where [td-empresa]=@Empresa and [td-texto]=@Giro", Datos.db)
                        cmdAux.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
                        cmdAux.Parameters.Add("@Giro", SqlDbType.NVarChar).Value = "Giro"
                        daAux = New SqlDataAdapter(cmdAux)
                        dtAux = New DataTable
                        daAux.Fill(dtAux)
                        If dtAux.Rows.Count <> 0 Then
                            dtFactu.Rows(Fila)("tipodoc") = dtAux.Rows(0)("Td-codigo")
                        End If
                        dtFactu.Rows(Fila)("TipoFactura") = "V"
                        dtFactu.Rows(Fila)("TipoVarios") = "V"
                        ' Datos.GrabarDatosSEPA is given the table and row index before saving.
                        ' daFactu.Update then writes the new row at once, so the next max query
                        ' sees its number.
                        Datos.GrabarDatosSEPA(dtFactu, True, Fila)
                        daFactu.Update(dtFactu)
                        '--Generar el Recibo
                        FilaFactu = dtRecibos.NewRow
                        FilaFactu("Empresa") = Datos.CodigoEmpresa.Trim
                        FilaFactu("Cliente") = dtResumen.Rows(i)("CodAbonado")
                        FilaFactu("Recibo") = NumeroFra
                        dtRecibos.Rows.Add(FilaFactu)
                        '-- Buscamos la Fila en los Recibos
                        Fila = 0
                        For Each x As DataRow In dtRecibos.Rows
                            If x("Recibo").ToString = NumeroFra.ToString _
                                And x("Cliente").ToString = dtResumen.Rows(i)("CodAbonado").ToString Then Exit For
                            Fila = Fila + 1
                        Next
                        dtRecibos.Rows(Fila)("FechaRecibo") = Date.Parse(TxtFechaRecibo.Text)
                        If TxtFechaRemesar.Text <> "" Then dtRecibos.Rows(Fila)("FechaARemesar") = Date.Parse(TxtFechaRemesar.Text)
                        dtRecibos.Rows(Fila)("Importe") = Datos.RoundSys(Double.Parse(dtResumen.Rows(i)("Desvio").ToString), 2)
                        daRecibos.Update(dtRecibos)
                    End If
                End If
            Next
            MessageBox.Show("Recibos Creados", "Welnerio")
            ' Rerunning Visualizar rebuilds the work tables and summary so the new receipts
            ' appear. When their date falls inside the range, each client's Desvio drops by the
            ' amount written.
            Visualizar.PerformClick()
            PanelRecibo.Visible = False
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub GridResumen1_RowColChange(sender As Object, e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles GridResumen1.RowColChange
        Try
            ' The detail follows the current summary row. When the grid shows no code, the first
            ' summary row is used; with no summary rows the detail and totals are cleared.
            If GridResumen1.Columns("CodAbonado").Text <> "" Then
                ' The first part lists each invoice with the receipt of the same Orden beside it,
                ' or none. The second part adds receipts whose Orden has no invoice. Together they
                ' pair the n-th invoice with the n-th receipt; e.g. 3 invoices and 2 receipts give
                ' two paired rows plus one invoice-only row, while 1 invoice and 2 receipts give
                ' one paired row plus one receipt-only row.
                cmdDatos = New SqlCommand("Select " & TablaClientes & ".CodAbonado," & TablaClientes & ".NombreTitular," & TablaFacturas & ".NumFactura," & TablaFacturas & ".Fecha," & TablaFacturas & ".Importe," & TablaRecibos & ".Recibo," & TablaRecibos & ".FechaRecibo," & TablaRecibos & ".ImporteRecibo," & TablaRecibos & ".FechaARemesar from " & TablaClientes & " inner join " & TablaFacturas & " on " & TablaClientes & ".empresa=" & TablaFacturas & ".empresa and " & TablaClientes & ".codabonado=" & TablaFacturas & ".codabonado left join " & TablaRecibos & " on " & TablaFacturas & ".empresa=" & TablaRecibos & ".Empresa and " & TablaFacturas & ".codabonado=" & TablaRecibos & ".Cliente and " & TablaFacturas & ".Orden=" & TablaRecibos & ".orden where " & TablaClientes & ".Codabonado=@Cliente union Select " & TablaClientes & ".codabonado," & TablaClientes & ".NombreTitular," & TablaFacturas & ".NumFactura," & TablaFacturas & ".Fecha," & TablaFacturas & ".Importe," & TablaRecibos & ".Recibo," & TablaRecibos & ".FechaRecibo," & TablaRecibos & ".ImporteRecibo," & TablaRecibos & ".FechaARemesar from " & TablaClientes & " inner join " & TablaRecibos & " on " & TablaClientes & ".empresa=" & TablaRecibos & ".Empresa and " & TablaClientes & ".codabonado=" & TablaRecibos & ".Cliente left join " & TablaFacturas & " on " & TablaRecibos & ".Empresa=" & TablaFacturas & ".empresa and " & TablaRecibos & ".Cliente=" & TablaFacturas & ".codabonado and " & TablaRecibos & ".orden=" & TablaFacturas & ".Orden where " & TablaClientes & ".Codabonado=@Cliente and " & TablaFacturas & ".empresa is null ", Datos.db)
                cmdDatos.Parameters.Add("@Cliente", SqlDbType.Int).Value = GridResumen1.Columns("CodAbonado").Text
            Else
                If dtResumen.Rows.Count <> 0 Then
                    cmdDatos = New SqlCommand("Select " & TablaClientes & ".CodAbonado," & TablaClientes & ".NombreTitular," & TablaFacturas & ".NumFactura," & TablaFacturas & ".Fecha," & TablaFacturas & ".Importe," & TablaRecibos & ".Recibo," & TablaRecibos & ".FechaRecibo," & TablaRecibos & ".ImporteRecibo," & TablaRecibos & ".FechaARemesar from " & TablaClientes & " inner join " & TablaFacturas & " on " & TablaClientes & ".empresa=" & TablaFacturas & ".empresa and " & TablaClientes & ".codabonado=" & TablaFacturas & ".codabonado left join " & TablaRecibos & " on " & TablaFacturas & ".empresa=" & TablaRecibos & ".Empresa and " & TablaFacturas & ".codabonado=" & TablaRecibos & ".Cliente and " & TablaFacturas & ".Orden=" & TablaRecibos & ".orden where " & TablaClientes & ".Codabonado=@Cliente union Select " & TablaClientes & ".codabonado," & TablaClientes & ".NombreTitular," & TablaFacturas & ".NumFactura," & TablaFacturas & ".Fecha," & TablaFacturas & ".Importe," & TablaRecibos & ".Recibo," & TablaRecibos & ".FechaRecibo," & TablaRecibos & ".ImporteRecibo," & TablaRecibos & ".FechaARemesar from " & TablaClientes & " inner join " & TablaRecibos & " on " & TablaClientes & ".empresa=" & TablaRecibos & ".Empresa and " & TablaClientes & ".codabonado=" & TablaRecibos & ".Cliente left join " & TablaFacturas & " on " & TablaRecibos & ".Empresa=" & TablaFacturas & ".empresa and " & TablaRecibos & ".Cliente=" & TablaFacturas & ".codabonado and " & TablaRecibos & ".orden=" & TablaFacturas & ".Orden where " & TablaClientes & ".Codabonado=@Cliente and " & TablaFacturas & ".empresa is null ", Datos.db)
                    cmdDatos.Parameters.Add("@Cliente", SqlDbType.Int).Value = dtResumen.Rows(0)("CodAbonado")
                Else
                    GridDatos.SetDataBinding(Nothing, "", True)
                    TxtImporteFactu.Text = ""
                    TxtImporteR.Text = ""
                    Exit Sub
                End If
            End If
            daDatos = New SqlDataAdapter(cmdDatos)
            dtDatos = New DataTable
            daDatos.Fill(dtDatos)
            Dim dv As New DataView(dtDatos)
            GridDatos.SetDataBinding(dv, "", True)
            ' The view is sorted by client, invoice and receipt; receipt-only rows have a null
            ' NumFactura.
            dv.Sort = "CodAbonado,NumFactura,Recibo"
            '-- Montar los Importes
            If dtDatos.Rows.Count <> 0 Then
                ' Compute returns DBNull when no row has a value, and its text is empty, so the
                ' total box stays blank instead of showing 0.
                If dtDatos.Compute("Sum(Importe)", "Importe Is Not null").ToString <> "" Then
                    TxtImporteFactu.Text = Format(Double.Parse(dtDatos.Compute("Sum(Importe)", "Importe Is Not null").ToString), "###,##0.00")
                Else
                    TxtImporteFactu.Text = ""
                End If
                If dtDatos.Compute("Sum(ImporteRecibo)", "ImporteRecibo Is Not null").ToString <> "" Then
                    TxtImporteR.Text = Format(Double.Parse(dtDatos.Compute("Sum(ImporteRecibo)", "ImporteRecibo Is Not null").ToString), "###,##0.00")
                Else
                    TxtImporteR.Text = ""
                End If
            Else
                TxtImporteFactu.Text = ""
                TxtImporteR.Text = ""
            End If
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub
    Private Sub GridResumen_FormatText(sender As Object, e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles GridResumen1.FormatText, GridResumen.FormatText
        Try
            ' Same amount formatting as the detail grid, also applied to Desvio, so a balanced
            ' client shows a blank Desvio.
            If e.Column.DataField = "Importe" Or e.Column.DataField = "ImporteRecibo" Or e.Column.DataField = "Desvio" Then
                If e.Value.ToString <> "0" And e.Value.ToString <> "" Then
                    e.Value = Format(Double.Parse(e.Value), "###,##0.00")
                Else
                    e.Value = ""
                End If
            ElseIf e.Column.DataField = "Facturas" Or e.Column.DataField = "Recibos" Then
                If e.Value.ToString <> "0" And e.Value.ToString <> "" Then

                Else
                    e.Value = ""
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class

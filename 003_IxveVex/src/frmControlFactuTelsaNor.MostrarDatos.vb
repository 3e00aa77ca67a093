' Loads invoice PDF records, joined with subscriber and user data, into a grid, filtered by
' delivery channel (email or web) and send status or by electronic-invoice type, plus optional
' client and date ranges and a chosen sort order. MostrarDatos builds the condition text, binds
' parameters only for the filled boxes, fills dtDatos and binds it to gridDatos. The navigation
' buttons move the shared FilaSeleccionada index within dtDatos and sync the grid selection and
' bookmark to it. The FormatText handler turns raw codes in grid columns 2 and 3 into display
' text. Every handler shows the error description in a message box and resumes at the next
' statement.
Imports System.Data.SqlClient

Partial Public Class frmControlFactuTelsaNor
    Inherits System.Windows.Forms.Form

    Private Sub MostrarDatos()
        On Error GoTo Err_Renamed
        Dim fi As String = ""
        Dim cmCommand As SqlCommand
        Dim daAdapter As SqlDataAdapter
        ' Options are tested in priority order: email, then web, then automatic electronic
        ' invoice, then manual electronic invoice.
        If filtroEmail.Checked Then
            'dentro de email filtramos por pendientes o todas
            If filtroTodas.Checked Then
                fi = "ImpresionFactura='E'"
            Else
                If filtroPendientes.Checked Then
                    ' Enviar and Convertir are enabled only in the email plus pending branch;
                    ' nothing here disables them again.
                    Enviar.Enabled = True
                    Convertir.Enabled = True
                    fi = "ImpresionFactura='E' and FechaEnviado is null"
                Else
                    ' When neither all nor pending is checked, only invoices already sent are
                    ' shown, meaning FechaEnviado has a value.
                    fi = "ImpresionFactura='E' and not FechaEnviado is null"
                End If
            End If
        Else
            If filtroWeb.Checked Then
                If filtroTodas.Checked Then
                    fi = "ImpresionFactura='W'"
                Else
                    If filtroPendientes.Checked Then
                        fi = "ImpresionFactura='W' and FechaEnviado is null"
                    Else
                        fi = "ImpresionFactura='W' and not FechaEnviado is null"
                    End If
                End If
            Else
                If rbFacturaEAuto.Checked Then
                    fi = "FacturaElectronicaOficial='S'"
                Else
                    If rbFacturaEMan.Checked Then
                        ' Manual electronic invoices need the official flag 'N' and a non-null,
                        ' nonzero manual value.
                        fi = "FacturaElectronicaOficial='N' and not FacturaElectronicaManual is null and FacturaElectronicaManual <> 0 "
                    End If
                End If
            End If
        End If
        ' Each range condition is added only when its box has text, and the same test guards the
        ' matching parameter further down, so every placeholder in the text has a parameter bound
        ' to it.
        If txtDesdeCliente.Text <> "" Then
            fi &= " and Abonados.CodAbonado >= @DesdeCliente "
        End If
        If txtHastaCliente.Text <> "" Then
            fi &= " and Abonados.CodAbonado <= @HastaCliente "
        End If
        If txtFechaDesde.Text <> "" Then
            fi &= " and FechaFactura >= @FechaDesde "
        End If
        If txtFechaHasta.Text <> "" Then
            fi &= " and FechaFactura <= @FechaHasta "
        End If
        ' AltaTension is the first sort key in all three orders, so rows are grouped by it before
        ' the chosen key.
        If ordenFechaFactura.Checked Then
            fi &= " order by Abonados.AltaTension, FacturasPDFClientes.FechaFactura,FacturasPDFClientes.Cliente"
        Else
            If ordenFactura.Checked Then
                fi &= " order by Abonados.AltaTension, FacturasPDFClientes.Factura"
            Else
                fi &= " order by Abonados.AltaTension, FacturasPDFClientes.Cliente"
            End If
        End If

        cmCommand = New SqlCommand
        cmCommand.Connection = db
        cmCommand.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
        ' Boton is 1 when nombrepdf is neither null nor empty, otherwise 0. Mail takes the first
        ' non-empty value of EmailEnvio, EmailFactu and EmailTitular, and falls back to [E-mail];
        ' for example, with EmailEnvio empty and EmailFactu set, Mail is EmailFactu. Left joins
        ' keep invoices that have no matching subscriber or user row.
        cmCommand.CommandText = "Select FacturasPDFClientes.*, Abonados.AltaTension, (case isnull(facturaspdfclientes.nombrepdf,'') when '' then 0 else 1 end) as Boton,Abonados.NombreTitular,Abonados.ImpresionFactura, ug.nomusuario as nomgen, ue.nomusuario as nomenv, (case isnull(Abonados.EmailEnvio,'') when '' then (case isnull(Abonados.EmailFactu,'') when '' then	(case isnull(Abonados.EmailTitular,'')  when '' then Abonados.[E-mail] else Abonados.EmailTitular end) else Abonados.EmailFactu end) else Abonados.EmailEnvio end ) as Mail  from FacturasPDFClientes left join Abonados on FacturasPDFClientes.empresa=Abonados.empresa and FacturasPDFClientes.Cliente=Abonados.CodAbonado left join usuarios ug on facturaspdfclientes.empresa=ug.empresa and facturaspdfclientes.gestorgenerado=ug.codusuario left join usuarios ue on facturaspdfclientes.empresa=ue.empresa and facturaspdfclientes.gestorenviado=ue.codusuario  where FacturasPDFClientes.empresa=@Empresa and " & fi
        If txtDesdeCliente.Text <> "" Then cmCommand.Parameters.AddWithValue("@DesdeCliente", txtDesdeCliente.Text)
        If txtHastaCliente.Text <> "" Then cmCommand.Parameters.AddWithValue("@HastaCliente", txtHastaCliente.Text)
        If txtFechaDesde.Text <> "" Then cmCommand.Parameters.AddWithValue("@FechaDesde", txtFechaDesde.Text)
        If txtFechaHasta.Text <> "" Then cmCommand.Parameters.AddWithValue("@FechaHasta", txtFechaHasta.Text)
        daAdapter = New SqlDataAdapter(cmCommand)
        ' A new table replaces dtDatos on each call, and the navigation handlers index into it.
        dtDatos = New DataTable
        daAdapter.Fill(dtDatos)
        gridDatos.SetDataBinding(dtDatos, "", True)
        Exit Sub
Err_Renamed:
        ' Resume Next continues after the failing statement, so later steps still run once the
        ' message has been shown.
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Siguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Siguiente.Click
        On Error GoTo Err_Renamed
        If dtDatos.Rows.Count = 0 Then Exit Sub
        ' With 5 rows, index 4 is the last, so the user gets a message and nothing moves.
        If FilaSeleccionada = dtDatos.Rows.Count - 1 Then
            MsgBox("No hay mas registros")
            Exit Sub
        End If
        FilaSeleccionada = FilaSeleccionada + 1
        gridDatos.SelectedRows.Clear()
        ' The selection is cleared first so that only the new row stays selected, and Bookmark
        ' moves the grid's current row to that same index.
        gridDatos.SelectedRows.Add(FilaSeleccionada)
        gridDatos.Bookmark = FilaSeleccionada
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Anterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Anterior.Click
        On Error GoTo Err_Renamed
        If dtDatos.Rows.Count = 0 Then Exit Sub
        ' Index 0 is the first row, so moving back from it is refused.
        If FilaSeleccionada = 0 Then
            MsgBox("No hay mas registros")
            Exit Sub
        End If
        FilaSeleccionada = FilaSeleccionada - 1
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(FilaSeleccionada)
        gridDatos.Bookmark = FilaSeleccionada
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Primero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Primero.Click
        On Error GoTo Err_Renamed
        If dtDatos.Rows.Count = 0 Then Exit Sub
        FilaSeleccionada = 0
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(FilaSeleccionada)
        gridDatos.Bookmark = FilaSeleccionada
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Ultimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ultimo.Click
        On Error GoTo Err_Renamed
        If dtDatos.Rows.Count = 0 Then Exit Sub
        ' The last row's index is one less than the row count.
        FilaSeleccionada = dtDatos.Rows.Count - 1
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(FilaSeleccionada)
        gridDatos.Bookmark = FilaSeleccionada
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salir.Click
        On Error GoTo Err_Renamed
        Me.Close()
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub gridDatos_FormatText(sender As Object, e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles gridDatos.FormatText
        On Error GoTo Err_Renamed
        ' Columns are matched by position, so reordering the grid columns would change which
        ' values get translated. In column 3, "E" shows as "E-Mail" and every other value shows as
        ' "Web".
        If e.ColIndex = 3 Then
            If e.Value = "E" Then
                e.Value = "E-Mail"
            Else
                e.Value = "Web"
            End If
        ElseIf e.ColIndex = 2 Then
            ' The comparison ignores case, so "no" or "No" shows as "Baja" and every other value
            ' shows as "Alta".
            If e.Value.ToString.ToUpper = "NO" Then
                e.Value = "Baja"
            Else
                e.Value = "Alta"
            End If
        End If

        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

End Class

' Loads the current company's invoice PDF records into the grid and lets the user step through
' them. MostrarDatos builds a condition and ORDER BY string from the form's option buttons and
' text boxes, runs it against FacturasPDFClientes joined to Abonados and usuarios, and replaces
' dtDatos, which gridDatos is bound to. The navigation handlers share FilaSeleccionada with that
' table and copy it into the grid's selection and bookmark, so they rely on MostrarDatos having
' filled dtDatos first. Each handler shows any error in a message box and then resumes at the next
' statement.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Drawing.Color
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class frmControlFactuTelsaNorMulti
    Inherits System.Windows.Forms.Form

    Private Sub MostrarDatos()
        On Error GoTo FINERROR
        Dim filtro As String = ""

        ' The delivery option sets the base condition. E-mail or Web is matched on
        ' ImpresionFactura and split into all, not yet sent (FechaEnviado null) or already sent.
        ' With neither option checked, the electronic-invoice buttons choose automatic or manual
        ' invoices instead.
        If filtroEmail.Checked = True Then
            If filtroTodas.Checked = True Then
                filtro = "ImpresionFactura='E'"
            ElseIf filtroPendientes.Checked = True Then
                ' Enviar and Convertir are enabled only on this branch, and this method never
                ' disables them again.
                Enviar.Enabled = True
                Convertir.Enabled = True
                filtro = "ImpresionFactura='E' and FechaEnviado is null"
            Else
                filtro = "ImpresionFactura='E' and not FechaEnviado is null"
            End If
        Else
            If filtroWeb.Checked = True Then
                If filtroTodas.Checked = True Then
                    filtro = "ImpresionFactura='W'"
                Else
                    If filtroPendientes.Checked = True Then
                        filtro = "ImpresionFactura='W' and FechaEnviado is null"
                    Else
                        filtro = "ImpresionFactura='W' and not FechaEnviado is null"
                    End If
                End If
            Else
                If rbFacturaEAuto.Checked Then
                    filtro = "FacturaElectronicaOficial='S'"
                ElseIf rbFacturaEMan.Checked Then
                    ' Manual electronic invoices are the non-official ones that have a
                    ' FacturaElectronicaManual that is neither null nor zero.
                    filtro = "FacturaElectronicaOficial='N' and not FacturaElectronicaManual is null and FacturaElectronicaManual <> 0 "
                End If
            End If
        End If

        ' Each range bound adds its clause only when its box has text, so an empty box leaves that
        ' side of the range open.
        If txtDesdeCliente.Text <> "" Then
            filtro = filtro & " and Abonados.CodAbonado >= @DesdeCliente "
        End If
        If txtHastaCliente.Text <> "" Then
            filtro = filtro & " and Abonados.CodAbonado <= @HastaCliente "
        End If

        If txtFechaDesde.Text <> "" Then
            filtro = filtro & " and FechaFactura >= @FechaDesde "
        End If

        If txtFechaHasta.Text <> "" Then
            filtro = filtro & " and FechaFactura <= @FechaHasta "
        End If

        'filtro BT,AT
        If rbTodosTension.Checked Then
            ' All voltages adds only a space, which leaves the conditions unchanged.
            filtro = filtro + " "
        ElseIf rbAT.Checked Then
            filtro = filtro + " and Abonados.AltaTension='Si' "
        ElseIf rbBT.Checked Then
            filtro = filtro + " and Abonados.AltaTension='No' "
        End If


        ' ORDER BY goes onto the same string, so it must come after every condition.
        ' VariosTipoReport is always the first sort key.
        If ordenFechaFactura.Checked Then
            filtro = filtro + " order by  VariosTipoReport,FacturasPDFClientes.FechaFactura,FacturasPDFClientes.Cliente"
        ElseIf ordenFactura.Checked Then
            filtro = filtro + " order by VariosTipoReport,FacturasPDFClientes.Factura"
        Else
            filtro = filtro + " order by VariosTipoReport,FacturasPDFClientes.Cliente"
        End If

        'direcciones con mail
        Dim comando As New SqlCommand

        comando.Connection = db
        ' Mail takes the first non-empty address in the order EmailEnvio, EmailFactu,
        ' EmailTitular, then [E-mail]. For example, if EmailEnvio is empty and EmailFactu is set,
        ' EmailFactu is used. Boton is 1 when nombrepdf is non-empty. The left joins keep PDF rows
        ' whose client or users are missing, with nulls in those columns.
        comando.CommandText = "Select FacturasPDFClientes.*, Abonados.AltaTension, " & _
                                        "(case isnull(facturaspdfclientes.nombrepdf,'') when '' then 0 else 1 end) as Boton, " & _
                                        "Abonados.NombreTitular, Abonados.NIF, Abonados.ImpresionFactura, " & _
                                        "ug.nomusuario as nomgen, ue.nomusuario as nomenv, " & _
                                        " ISNULL(DOSREPORTB,0) as DosReportB, " & _
                                        " ISNULL(TRESREPORTC,0) as TresReportC," & _
                                        "isnull(CuatroReportD,0) as CuatroReportD, " & _
                                        "(case isnull(Abonados.EmailEnvio,'') when '' then " & _
                                        "(case isnull(Abonados.EmailFactu,'') when '' then" & vbTab & _
                                        "(case isnull(Abonados.EmailTitular,'') " & _
                                        " when '' then Abonados.[E-mail] else Abonados.EmailTitular end) else Abonados.EmailFactu end) " & _
                                        "else Abonados.EmailEnvio end ) as Mail, " & _
                                        " ISNULL(VariosTipoReport,'') as VariosTipoReport " & _
                                         " from FacturasPDFClientes " & _
                                         "left join Abonados on FacturasPDFClientes.empresa=Abonados.empresa and FacturasPDFClientes.Cliente=Abonados.CodAbonado " & _
                                         "left join usuarios ug on facturaspdfclientes.empresa=ug.empresa and facturaspdfclientes.gestorgenerado=ug.codusuario " & _
                                         "left join usuarios ue on facturaspdfclientes.empresa=ue.empresa and facturaspdfclientes.gestorenviado=ue.codusuario " & _
                                         " where FacturasPDFClientes.empresa=@Empresa and " & filtro
        ' The company is always used. The four filter parameters are always added, but the query
        ' only uses the ones whose clause was appended above. The values are sent as text, so SQL
        ' Server converts them to the column types.
        comando.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
        comando.Parameters.AddWithValue("@DesdeCliente", txtDesdeCliente.Text)
        comando.Parameters.AddWithValue("@HastaCliente", txtHastaCliente.Text)
        comando.Parameters.AddWithValue("@FechaDesde", txtFechaDesde.Text)
        comando.Parameters.AddWithValue("@FechaHasta", txtFechaHasta.Text)

        Dim da As New SqlDataAdapter(comando)
        ' A new table replaces the old one on every run and the grid is rebound to it.
        ' FilaSeleccionada is not reset here, so it can point past the end of a smaller result.
        dtDatos = New DataTable
        da.Fill(dtDatos)
        gridDatos.SetDataBinding(dtDatos, "", True)

        Exit Sub
FINERROR:
        ' After the message, Resume Next continues with the statement after the one that failed.
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Siguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Siguiente.Click
        On Error GoTo FINERROR
        If dtDatos.Rows.Count = 0 Then Exit Sub
        ' With 5 rows and FilaSeleccionada at 4, the click only shows the message. Otherwise the
        ' index moves up by one and the grid follows it.
        If FilaSeleccionada = dtDatos.Rows.Count - 1 Then
            MsgBox("No hay mas registros")
            Exit Sub
        Else
            FilaSeleccionada = FilaSeleccionada + 1
        End If
        ' Clearing before adding leaves exactly one selected row, and Bookmark moves the grid's
        ' current row to the same index.
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(FilaSeleccionada)
        gridDatos.Bookmark = FilaSeleccionada
        Exit Sub
FINERROR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Anterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Anterior.Click
        On Error GoTo FINERROR
        If dtDatos.Rows.Count = 0 Then Exit Sub
        ' At the first row the click only shows the message and leaves the selection as it is.
        If FilaSeleccionada = 0 Then
            MsgBox("No hay mas registros")
            Exit Sub
        Else
            FilaSeleccionada = FilaSeleccionada - 1
            gridDatos.SelectedRows.Clear()
            gridDatos.SelectedRows.Add(FilaSeleccionada)
            gridDatos.Bookmark = FilaSeleccionada
        End If
        Exit Sub
FINERROR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Primero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Primero.Click
        On Error GoTo FINERROR
        If dtDatos.Rows.Count = 0 Then Exit Sub
        ' Jumping to the first row ignores the previous position.
        FilaSeleccionada = 0
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(FilaSeleccionada)
        gridDatos.Bookmark = FilaSeleccionada
        Exit Sub
FINERROR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Ultimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ultimo.Click
        On Error GoTo FINERROR
        If dtDatos.Rows.Count = 0 Then Exit Sub
        ' The last index is the row count minus one, for example 4 for 5 rows.
        FilaSeleccionada = dtDatos.Rows.Count - 1
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(FilaSeleccionada)
        gridDatos.Bookmark = FilaSeleccionada

        Exit Sub
FINERROR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salir.Click
        On Error GoTo FINERROR
        ' While crv is visible, Salir hides it and keeps the form open, so a second click is
        ' needed to close the form.
        If crv.Visible Then
            crv.Visible = False
        Else
            Me.Close()
        End If

        Exit Sub
FINERROR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub gridDatos_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles gridDatos.FormatText
        On Error GoTo FINERROR
        ' Column 3 shows "E-Mail" for the stored value "E" and "Web" for any other value. Column 2
        ' shows "Baja" for "NO" in any letter case and "Alta" for everything else.
        If e.ColIndex = 3 Then
            If e.Value = "E" Then
                e.Value = "E-Mail"
            Else
                e.Value = "Web"
            End If
        ElseIf e.ColIndex = 2 Then
            If e.Value.ToString.ToUpper = "NO" Then
                e.Value = "Baja"
            Else
                e.Value = "Alta"
            End If
        End If
        Exit Sub
FINERROR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

End Class

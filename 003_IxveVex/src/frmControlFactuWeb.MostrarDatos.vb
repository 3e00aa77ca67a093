' Loads and navigates the invoice PDF list of one company and saves its mail-sending settings.
' MostrarDatos builds a WHERE clause from the filter, range, tension and ordering controls, fills
' dtDatos and binds it to gridDatos. The four navigation buttons move the shared FilaSeleccionada
' index over dtDatos and keep the grid selection and bookmark on it. GuardarDatosEmailC writes the
' settings controls into the first row of dtDatosEmailC and saves it through daDatosEmailC.
Imports System.Data.SqlClient
Partial Public Class frmControlFactuWeb
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Treats dtDatosEmailC as holding one settings row. When the table is empty it adds a new row
    ''' keyed by the company code, so row 0 always exists before the field writes below.
    ''' </summary>
    Private Sub GuardarDatosEmailC()
        Try
            If dtDatosEmailC.Rows.Count = 0 Then
                Dim fila As DataRow = dtDatosEmailC.NewRow
                fila("Empresa") = Datos.CodigoEmpresa
                dtDatosEmailC.Rows.Add(fila)

            End If
            dtDatosEmailC.Rows(0)("NombreMostrar") = txtNombreMostrarC.Text
            dtDatosEmailC.Rows(0)("DireccionEmail") = txtDireccionC.Text
            dtDatosEmailC.Rows(0)("Usuario") = txtUsuarioC.Text
            dtDatosEmailC.Rows(0)("Password") = txtPasswordC.Text
            dtDatosEmailC.Rows(0)("SMTP") = txtSMTPc.Text
            dtDatosEmailC.Rows(0)("Puerto") = txtPuertoSMTPc.Text
            ' The checkbox is stored as the number 1 or 0 rather than as a Boolean.
            dtDatosEmailC.Rows(0)("SSL") = IIf(chkSSLc.Checked, 1, 0)
            dtDatosEmailC.Rows(0)("Asunto") = txtAsuntoC.Text
            dtDatosEmailC.Rows(0)("CCO") = txtCCOc.Text
            dtDatosEmailC.Rows(0)("Firma") = txtFirmaC.Text
            ' Update sends an INSERT for a newly added row and an UPDATE for an edited one. Any
            ' failure, here or in the field writes, only shows the exception message.
            daDatosEmailC.Update(dtDatosEmailC)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub



    ''' <summary>
    ''' The first group of radio buttons picks the base condition: e-mail delivery ('E'), web
    ''' delivery ('W'), or official versus manual electronic invoices. For 'E' and 'W', the second
    ''' group narrows it to all, pending (FechaEnviado null), listed in facturaspdfclienteserrores,
    ''' or already sent.
    ''' </summary>
    Private Sub MostrarDatos()
        On Error GoTo vb6labels

        Dim Cadsql As String

        Cadsql = ""
        If filtroEmail.Checked Then
            If filtroTodas.Checked Then
                Cadsql = "ImpresionFactura='E'"
            Else
                If filtroPendientes.Checked Then
                    ' Enviar and Convertir are enabled only in this branch. No other branch here
                    ' disables them.
                    Enviar.Enabled = True
                    Convertir.Enabled = True

                    Cadsql = "ImpresionFactura='E' and FechaEnviado is null"
                Else
                    If FiltroError.Checked Then
                        Cadsql = " ImpresionFactura='E' and Factura in (Select factura from facturaspdfclienteserrores where empresa=@Empresa)"
                    Else
                        Cadsql = "ImpresionFactura='E' and not FechaEnviado is null"
                    End If
                End If
            End If

        Else
            If filtroWeb.Checked Then
                If filtroTodas.Checked Then
                    Cadsql = "ImpresionFactura='W'"
                Else
                    If filtroPendientes.Checked Then
                        Cadsql = "ImpresionFactura='W' and FechaEnviado is null"
                    Else
                        If FiltroError.Checked Then
                            Cadsql = " ImpresionFactura='W' and Factura in (Select factura from facturaspdfclienteserrores where empresa=@Empresa)"

                        Else
                            Cadsql = "ImpresionFactura='W' and not FechaEnviado is null"
                        End If
                    End If
                End If

            Else
                If rbFacturaEAuto.Checked Then
                    Cadsql = "FacturaElectronicaOficial='S'"
                Else
                    If rbFacturaEMan.Checked Then
                        Cadsql = "FacturaElectronicaOficial='N' and not FacturaElectronicaManual is null and FacturaElectronicaManual <> 0 "
                    End If
                End If
            End If
        End If

        ' Each optional range condition is appended only when its textbox has text. The matching
        ' parameter is added under the same test further down, so a condition and its parameter
        ' must be kept in step.
        If txtDesdeCliente.Text <> "" Then
            Cadsql = Cadsql & " and Abonados.CodAbonado >= @DesdeCliente "
        End If

        If txtHastaCliente.Text <> "" Then
            Cadsql = Cadsql & " and Abonados.CodAbonado <= @HastaCliente "
        End If

        If txtFechaDesde.Text <> "" Then
            Cadsql = Cadsql & " and FechaFactura >= @FechaDesde "
        End If

        If txtFechaHasta.Text <> "" Then
            Cadsql = Cadsql & " and FechaFactura <= @FechaHasta "
        End If


        ' AltaTension is compared with the text 'Si' or 'No'. The "all" option appends only a
        ' space.
        If rbTodosTension.Checked Then
            Cadsql = Cadsql & " "
        Else
            If rbAT.Checked Then
                Cadsql = Cadsql & " and Abonados.AltaTension='Si' "
            Else
                If rbBT.Checked Then
                    Cadsql = Cadsql & " and Abonados.AltaTension='No' "
                End If
            End If
        End If

        ' Every ordering starts with AltaTension and VariosTipoReport, so rows stay grouped by
        ' tension and report type. Only the last keys change.
        If ordenFechaFactura.Checked Then
            Cadsql = Cadsql & " order by Abonados.AltaTension, VariosTipoReport,  FacturasPDFClientes.FechaFactura,FacturasPDFClientes.Cliente"
        Else
            If ordenFactura.Checked Then
                Cadsql = Cadsql & " order by Abonados.AltaTension, VariosTipoReport,  FacturasPDFClientes.Factura"
            Else
                Cadsql = Cadsql & " order by Abonados.AltaTension, VariosTipoReport,  FacturasPDFClientes.Cliente"
            End If
        End If

        Dim cmdDatos As New SqlCommand
        cmdDatos.Connection = Datos.db
        ' @Empresa is always added because the main WHERE uses it. The error-list subquery uses it
        ' too.
        cmdDatos.Parameters.AddWithValue("@Empresa", Datos.CodigoEmpresa)
        If txtDesdeCliente.Text <> "" Then
            cmdDatos.Parameters.AddWithValue("@DesdeCliente", txtDesdeCliente.Text)
        End If
        If txtHastaCliente.Text <> "" Then
            cmdDatos.Parameters.AddWithValue("@HastaCliente", txtHastaCliente.Text)
        End If
        If txtFechaDesde.Text <> "" Then
            cmdDatos.Parameters.AddWithValue("@FechaDesde", txtFechaDesde.Text)
        End If
        If txtFechaHasta.Text <> "" Then
            cmdDatos.Parameters.AddWithValue("@FechaHasta", txtFechaHasta.Text)
        End If

        ' Boton is 1 when nombrepdf is neither null nor empty. Mail takes the first non-empty
        ' address in the order EmailEnvio, EmailFactu, EmailTitular, [E-mail]. For example, with
        ' EmailEnvio empty and EmailFactu set, Mail is EmailFactu. The left joins keep invoices
        ' that have no matching Abonados or usuarios row.
        cmdDatos.CommandText = "Select FacturasPDFClientes.*, Abonados.AltaTension, (case isnull(facturaspdfclientes.nombrepdf,'') when '' then 0 else 1 end) as Boton, Abonados.NombreTitular, Abonados.NIF, Abonados.ImpresionFactura, ug.nomusuario as nomgen, ue.nomusuario as nomenv,  ISNULL(VariosTipoReport,'') as VariosTipoReport,   (case isnull(Abonados.EmailEnvio,'') when '' then (case isnull(Abonados.EmailFactu,'') when '' then" & vbTab & "(case isnull(Abonados.EmailTitular,'')  when '' then Abonados.[E-mail] else Abonados.EmailTitular end) else Abonados.EmailFactu end) else Abonados.EmailEnvio end ) as Mail  from FacturasPDFClientes left join Abonados on FacturasPDFClientes.empresa=Abonados.empresa and FacturasPDFClientes.Cliente=Abonados.CodAbonado left join usuarios ug on facturaspdfclientes.empresa=ug.empresa and facturaspdfclientes.gestorgenerado=ug.codusuario left join usuarios ue on facturaspdfclientes.empresa=ue.empresa and facturaspdfclientes.gestorenviado=ue.codusuario  where FacturasPDFClientes.empresa=@Empresa and " & Cadsql
        Dim da1 As New SqlDataAdapter(cmdDatos)
        ' A new DataTable replaces the old one on each refresh, and the grid is rebound to it.
        ' FilaSeleccionada is not reset here.
        dtDatos = New DataTable
        da1.Fill(dtDatos)
        gridDatos.SetDataBinding(dtDatos, "", True)

        Exit Sub
' Resume Next shows the error and then continues with the statement after the failing one, so
' later steps still run.
vb6labels:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Siguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Siguiente.Click
        On Error GoTo vb6labels
        If dtDatos.Rows.Count = 0 Then
            Exit Sub
        End If
        ' With 5 rows, index 4 is the last one, so pressing this button there shows a message
        ' instead of moving.
        If FilaSeleccionada = dtDatos.Rows.Count - 1 Then
            MsgBox("No hay mas registros")
            Exit Sub
        Else
            FilaSeleccionada = FilaSeleccionada + 1
        End If
        ' The selection is cleared before the new index is added, so only one row stays selected.
        ' Bookmark then moves the grid's current row to the same index.
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(FilaSeleccionada)
        gridDatos.Bookmark = FilaSeleccionada

        Exit Sub
vb6labels:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Anterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Anterior.Click
        On Error GoTo vb6labels
        If dtDatos.Rows.Count = 0 Then
            Exit Sub
        End If
        ' Index 0 is the lower bound. Moving back from it only shows a message.
        If FilaSeleccionada = 0 Then
            MsgBox("No hay mas registros")
            Exit Sub
        Else
            FilaSeleccionada = FilaSeleccionada - 1
        End If
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(FilaSeleccionada)
        gridDatos.Bookmark = FilaSeleccionada

        Exit Sub
vb6labels:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Primero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Primero.Click
        On Error GoTo vb6labels
        If dtDatos.Rows.Count = 0 Then
            Exit Sub
        End If
        FilaSeleccionada = 0
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(FilaSeleccionada)
        gridDatos.Bookmark = FilaSeleccionada

        Exit Sub
vb6labels:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Ultimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ultimo.Click
        On Error GoTo vb6labels
        If dtDatos.Rows.Count = 0 Then
            Exit Sub
        End If
        ' Jumps to the last index, Rows.Count - 1, which the empty-table check above keeps at zero
        ' or more.
        FilaSeleccionada = dtDatos.Rows.Count - 1
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(FilaSeleccionada)
        gridDatos.Bookmark = FilaSeleccionada

        Exit Sub
vb6labels:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salir.Click
        On Error GoTo vb6labels
        ' When the report viewer crv is showing, the first press only hides it. A press while it
        ' is hidden closes the form.
        If crv.Visible Then
            crv.Visible = False


        Else
            Me.Close()
        End If

        Exit Sub
vb6labels:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub gridDatos_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles gridDatos.FormatText
        On Error GoTo vb6labels
        ' Only display text changes here, not the bound data. In column 3 an 'E' shows as E-Mail
        ' and any other value as Web. In column 2, "NO" in any letter case shows as Baja and
        ' anything else as Alta.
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
vb6labels:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub


End Class

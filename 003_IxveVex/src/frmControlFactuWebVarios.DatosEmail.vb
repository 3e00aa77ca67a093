' Configures and stores this company's SMTP sending settings and lists the invoice PDFs recorded
' in FacturasPDFClientesVarios in a grid. Load creates any settings or log table that is not there
' yet and fills each settings table through an adapter whose insert and update commands come from
' a command builder. It then copies the first row into the text boxes, and the save routines copy
' the text boxes back and push the change through the same adapter. MostrarDatos turns the filter
' and sort controls into a WHERE and ORDER BY clause and rebinds the grid, and the navigation
' buttons move FilaSeleccionada through the rows of dtdatos. Database routines share the
' connection db and open it only when it is closed, and every routine shows its own errors in a
' message box instead of passing them on.
Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid

Partial Public Class frmControlFactuWebVarios
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates the scratch table of client, invoice and incidence text. If the table already
    ''' exists, CREATE TABLE fails and the error is only shown, so calling this twice does no harm
    ''' to existing rows.
    ''' </summary>
    Private Sub CrearTablaErroresEnvio()
        Try
            Dim cmd As New SqlCommand("", db)
            Dim vacio As String = ""
            vacio = "CREATE TABLE [dbo].[TmpERroresenvio](" & _
                    " [Cliente] [int] NOT NULL," & _
                    " [Factura] [int] NOT NULL," & _
                    " [Incidencia]  [nvarchar](1000) NULL);"
            cmd.CommandText = vacio
            ' The connection is opened on demand and left open afterwards for the next command.
            If Not db.State = ConnectionState.Open Then db.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Removes every row of TmpERroresenvio without dropping it; the table must already exist or
    ''' the error message appears.
    ''' </summary>
    Private Sub VaciarTablaErroresEnvio()
        Try
            Dim cmd As New SqlCommand("", db)
            Dim vacio As String = ""
            vacio = "delete from [TmpERroresenvio] "
            cmd.CommandText = vacio
            If Not db.State = ConnectionState.Open Then db.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub


    Private Sub frmControlFactuWebVarios_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' A nonzero VariosTipoReport() turns on the extra report variants. B, C and Mas each
            ' get their table created on first use and then loaded into their controls, while
            ' Indiv only gets its table ensured and its button shown.
            If VariosTipoReport() <> 0 Then
                parametroReportB = True
                If Not ExisteTabla("ConfiguracionEmailPropioB") Then
                    CrearTablaB()
                End If
                CargarDatosEmailB()
                MostrarDatosEmailB()
                btnConfigMailB.Visible = True
                btnInfoColores.Visible = True

                parametroReportC = True
                If Not ExisteTabla("ConfiguracionEmailPropioC") Then
                    CrearTablaC()
                End If
                CargarDatosEmailC()
                MostrarDatosEmailC()
                btnConfigMailC.Visible = True

                parametroReportMas = True
                If Not ExisteTabla("ConfiguracionEmailPropioMas") Then
                    CrearTablaMas()
                End If
                CargarDatosEmailMas()
                MostrarDatosEmailMas()
                btnConfigMailMas.Visible = True


                parametroReportIndiv = True
                If Not ExisteTabla("ConfiguracionEmailPropioIndiv") Then
                    CrearTablaIndiv()
                End If
                btnConfigMailIndiv.Visible = True
                btnInfoColores.Visible = True
            Else
                ' Only these three flags are reset and only the C button is hidden here;
                ' parametroReportIndiv and the other buttons keep whatever state they already had.
                parametroReportB = False
                parametroReportC = False
                parametroReportMas = False
                btnConfigMailC.Visible = False
            End If

            ' The base settings table and the send log are ensured on every load, before
            ' CargarDatosEmail queries ConfiguracionEmailPropio.
            If Not ExisteTabla("ConfiguracionEmailPropio") Then
                CrearTabla()
            End If
            If Not ExisteTabla("LogEnvioEmailPDF") Then
                CrearTabla2()
            End If
            ' ISNULL turns an empty FACTURA3MODELOS into 0. If the company has no row at all,
            ' ExecuteScalar returns Nothing, which converts to 0, so parametro3modelos is False.
            Dim cmdcopiaspan As New SqlCommand("SELECT ISNULL(FACTURA3MODELOS,0) AS RESULTADO FROM EMPRESA WHERE CODIGOEMPRESA=@EMPRESA", db)
            cmdcopiaspan.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            If Not db.State = ConnectionState.Open Then db.Open()
            Dim parrafo3modelos As Integer = cmdcopiaspan.ExecuteScalar
            ' Only the exact value 1 switches the option on; a stored 2, for example, leaves it
            ' False.
            If parrafo3modelos = 1 Then
                parametro3modelos = True
            Else
                parametro3modelos = False
            End If


            CargarDatosEmail()
            MostrarDatosEmail()
            Me.WindowState = FormWindowState.Maximized
            ' dtdatos is given an empty table first, so the navigation buttons still find a table
            ' if MostrarDatos fails before it assigns its own.
            dtdatos = New DataTable
            MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Loads the company's settings row and prepares the adapter so that GuardarDatosEmail can save
    ''' through it. The command builder derives the INSERT and UPDATE from this SELECT *, and
    ''' GetUpdateCommand needs key column information from the table; without it the call throws,
    ''' and dtDatosEmail is not reassigned.
    ''' </summary>
    Private Sub CargarDatosEmail()
        Try
            cmdDatosEmail = New System.Data.SqlClient.SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIO WHERE EMPRESA=@EMPRESA", db)
            cmdDatosEmail.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            daDatosEmail = New System.Data.SqlClient.SqlDataAdapter(cmdDatosEmail)
            cbDatosEmail = New System.Data.SqlClient.SqlCommandBuilder(daDatosEmail)
            daDatosEmail.UpdateCommand = cbDatosEmail.GetUpdateCommand
            daDatosEmail.InsertCommand = cbDatosEmail.GetInsertCommand
            dtDatosEmail = New DataTable
            daDatosEmail.Fill(dtDatosEmail)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Copies the first settings row into the controls. An empty table returns early and leaves the
    ''' controls as they were, and an error partway through leaves the fields before it already
    ''' filled.
    ''' </summary>
    Private Sub MostrarDatosEmail()
        Try
            '''''''''''''''''''''''' CONFIGURACION EMAIL '''''''''''''''''''''''''''''''
            If dtDatosEmail.Rows.Count = 0 Then Exit Sub
            txtNombreMostrar.Text = dtDatosEmail.Rows(0)("NombreMostrar").ToString
            txtDireccion.Text = dtDatosEmail.Rows(0)("DireccionEmail").ToString
            txtUsuario.Text = dtDatosEmail.Rows(0)("Usuario").ToString
            txtPassword.Text = dtDatosEmail.Rows(0)("Password").ToString
            txtSMTP.Text = dtDatosEmail.Rows(0)("SMTP").ToString
            txtPuertoSMTP.Text = dtDatosEmail.Rows(0)("Puerto").ToString
            ' SSL is stored as an integer flag, and the value 1 checks the box.
            chkSSL.Checked = IIf(dtDatosEmail.Rows(0)("SSL") = 1, True, False)
            txtAsunto.Text = dtDatosEmail.Rows(0)("Asunto").ToString
            txtCCO.Text = dtDatosEmail.Rows(0)("CCO").ToString
            txtFirma.Text = dtDatosEmail.Rows(0)("Firma").ToString
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' When the company has no settings row yet, a new row keyed by CodigoEmpresa is added, so
    ''' Update runs the generated INSERT; otherwise it runs the UPDATE on the existing row.
    ''' </summary>
    Private Sub GuardarDatosEmail()
        Try
            '''''''''''''''''''''''' CONFIGURACION EMAIL '''''''''''''''''''''''''''''''
            If dtDatosEmail.Rows.Count = 0 Then
                Dim row As DataRow
                row = dtDatosEmail.NewRow
                row("Empresa") = CodigoEmpresa
                dtDatosEmail.Rows.Add(row)
            End If
            dtDatosEmail.Rows(0)("NombreMostrar") = txtNombreMostrar.Text
            dtDatosEmail.Rows(0)("DireccionEmail") = txtDireccion.Text
            dtDatosEmail.Rows(0)("Usuario") = txtUsuario.Text
            dtDatosEmail.Rows(0)("Password") = txtPassword.Text
            dtDatosEmail.Rows(0)("SMTP") = txtSMTP.Text
            dtDatosEmail.Rows(0)("Puerto") = txtPuertoSMTP.Text
            ' The check box is saved as 1 or 0, which is the form MostrarDatosEmail reads back.
            dtDatosEmail.Rows(0)("SSL") = IIf(chkSSL.Checked, 1, 0)
            dtDatosEmail.Rows(0)("Asunto") = txtAsunto.Text
            dtDatosEmail.Rows(0)("CCO") = txtCCO.Text
            dtDatosEmail.Rows(0)("Firma") = txtFirma.Text
            ' Update sends only the rows whose state has changed. If it fails, the edited values
            ' stay in dtDatosEmail and are sent again on the next save.
            daDatosEmail.Update(dtDatosEmail)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Works the same way as GuardarDatosEmail, but uses the Mas controls, table and adapter. Load
    ''' calls CargarDatosEmailMas only when VariosTipoReport() is nonzero.
    ''' </summary>
    Private Sub GuardarDatosEmailMas()
        Try
            '''''''''''''''''''''''' CONFIGURACION EMAIL '''''''''''''''''''''''''''''''
            If dtDatosEmailMas.Rows.Count = 0 Then
                Dim row As DataRow
                row = dtDatosEmailMas.NewRow
                row("Empresa") = CodigoEmpresa
                dtDatosEmailMas.Rows.Add(row)
            End If
            dtDatosEmailMas.Rows(0)("NombreMostrar") = txtNombreMostrarMas.Text
            dtDatosEmailMas.Rows(0)("DireccionEmail") = txtDireccionMas.Text
            dtDatosEmailMas.Rows(0)("Usuario") = txtUsuarioMas.Text
            dtDatosEmailMas.Rows(0)("Password") = txtPasswordMas.Text
            dtDatosEmailMas.Rows(0)("SMTP") = txtSMTPMas.Text
            dtDatosEmailMas.Rows(0)("Puerto") = txtPuertoSMTPMas.Text
            dtDatosEmailMas.Rows(0)("SSL") = IIf(chkSSLMas.Checked, 1, 0)
            dtDatosEmailMas.Rows(0)("Asunto") = txtAsuntoMas.Text
            dtDatosEmailMas.Rows(0)("CCO") = txtCCOMas.Text
            dtDatosEmailMas.Rows(0)("Firma") = txtFirmaMas.Text
            daDatosEmailMas.Update(dtDatosEmailMas)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike a one-row-per-company layout, the key here is Empresa plus a one-character Tipo, so
    ''' each company can keep one settings row per type.
    ''' </summary>
    Private Sub CrearTablaIndiv()
        Try
            Dim cmd As New SqlCommand("", db)
            Dim vacio As String = ""
            vacio = "CREATE TABLE [dbo].[ConfiguracionEmailPropioIndiv](" & _
                    "[Empresa] [int] NOT NULL,Tipo nvarchar(1) not null," & _
                    "[NombreMostrar] [nvarchar](100) NULL," & _
                    "[DireccionEmail] [nvarchar](100) NULL," & _
                    "[Usuario] [nvarchar](100) NULL," & _
                    "[Password] [nvarchar](100) NULL," & _
                    "[SMTP] [nvarchar](100) NULL," & _
                    "[Puerto] [int] NULL," & _
                    "[SSL] [int] NULL," & _
                    "[Asunto] [nvarchar](100) NULL," & _
                    "[CCO] [nvarchar](100) NULL," & _
                    "[Firma] [nvarchar](4000) NULL);"
            cmd.CommandText = vacio
            If Not db.State = ConnectionState.Open Then db.Open()
            cmd.ExecuteNonQuery()

            ' The key is added in a second statement. If CREATE TABLE fails, the Try skips this
            ' line, so an existing table is never altered.
            vacio = "ALTER TABLE [ConfiguracionEmailPropioIndiv] ADD CONSTRAINT [PK_ConfiguracionEmailPropioIndiv] PRIMARY KEY CLUSTERED ([Empresa],Tipo);"
            cmd.CommandText = vacio
            If Not db.State = ConnectionState.Open Then db.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Builds the filter and sort text from the form's controls, then runs the listing query and
    ''' binds the result to gridDatos.
    ''' </summary>
    Private Sub MostrarDatos()

        ' Any failure shows the message and leaves the routine, so a bad client number or date
        ' does not run the query without that filter clause.
        On Error GoTo err

        Dim vFiltrosnom As String = ""
        ' The clause always begins with the company condition, so each later condition can simply
        ' start with " and".
        vFiltrosnom = "TablaClientes.[cli-emp]=" & CodigoEmpresa & " "

        If Not txtDesdeCliente.Text = "" Then
            ' Client bounds are parsed as integers, so "0012" becomes 12. With a from value of 10
            ' and a to value of 20, the clause gains "[cli-cli] >= 10 and [cli-cli] <= 20".
            vFiltrosnom = vFiltrosnom & " and TablaClientes.[cli-cli] >= " & Integer.Parse(txtDesdeCliente.Text) & " "
        End If
        If Not txtHastaCliente.Text = "" Then
            vFiltrosnom = vFiltrosnom & " and TablaClientes.[cli-cli] <= " & Integer.Parse(txtHastaCliente.Text) & " "
        End If
        If Not txtFechaDesde.Text = "" Then
            ' The parsed date is rewritten as day/month/year text, so the comparison depends on
            ' the server reading day-first date literals.
            vFiltrosnom = vFiltrosnom & " and FechaFactura >= '" & Format(DateTime.Parse(txtFechaDesde.Text), "dd/MM/yyyy") & "' "
        End If
        If Not txtFechaHasta.Text = "" Then
            vFiltrosnom = vFiltrosnom & " and FechaFactura <= '" & Format(DateTime.Parse(txtFechaHasta.Text), "dd/MM/yyyy") & "' "
        End If
        ' All gives no condition. Pending keeps rows whose FechaEnviado is null and also enables
        ' Enviar and Convertir. Any other choice keeps only rows that were already sent.
        If filtroTodas.Checked Then
        Else
            If filtroPendientes.Checked Then
                Enviar.Enabled = True
                Convertir.Enabled = True
                vFiltrosnom = vFiltrosnom & " and FacturasPDFClientesVarios.FechaEnviado is null"
            Else
                vFiltrosnom = vFiltrosnom & " and not FacturasPDFClientesVarios.FechaEnviado is null"
            End If
        End If
        ' Each ordering begins with VariosTipoReport, so invoices are grouped by report type
        ' before the chosen key. The ORDER BY ends the text, so no condition may be appended after
        ' it.
        If ordenFechaFactura.Checked Then
            vFiltrosnom = vFiltrosnom & " order by TablaClientes.VariosTipoReport, FacturasPDFClientesVarios.FechaFactura,FacturasPDFClientesVarios.Cliente"
        Else
            If ordenFactura.Checked Then
                vFiltrosnom = vFiltrosnom & " order by TablaClientes.VariosTipoReport, FacturasPDFClientesVarios.Factura"
            Else
                vFiltrosnom = vFiltrosnom & " order by TablaClientes.VariosTipoReport, FacturasPDFClientesVarios.Cliente"
            End If
        End If
        Dim cmd As New System.Data.SqlClient.SqlCommand
        ' Boton is 1 when the row has a PDF name. Mail takes EmailEnvio, then [cli-email], then
        ' emailfactu, whichever is first non-empty. The left joins keep invoices that lack a
        ' matching client or user, and those rows get null names.
        cmd = New SqlCommand("Select FacturasPDFClientesVarios.*,(case isnull(FacturasPDFClientesVarios.nombrepdf,'') when '' then 0 else 1 end) as Boton, TablaClientes.[cli-raz] as NombreTitular, UsuarioG.nomusuario as nomgen, UsuarioE.nomusuario as nomenv,  ISNULL(DOSREPORTB,0) as DosReportB,  ISNULL(TRESREPORTC,0) as TresReportC, (case isnull(tablaclientes.EmailEnvio,'') when '' then (case isnull(tablaclientes.[cli-email],'') when '' then" & vbTab & "tablaclientes.emailfactu else tablaclientes.[cli-email] end) else tablaclientes.EmailEnvio end ) as Mail,TablaClientes.VariosTipoReport from ((FacturasPDFClientesVarios " & _
                             " left join TablaClientes on FacturasPDFClientesVarios.empresa=TablaClientes.[cli-emp] and FacturasPDFClientesVarios.Cliente=TablaClientes.[cli-cli])" & _
                             " left join Abonados on FacturasPDFClientesVarios.empresa=Abonados.empresa and FacturasPDFClientesVarios.Cliente=Abonados.CodAbonado" & _
                             " left join Usuarios as UsuarioG on FacturasPDFClientesVarios.empresa=UsuarioG.empresa and FacturasPDFClientesVarios.GestorGenerado=UsuarioG.CodUsuario)" & _
                             " left join Usuarios as UsuarioE on FacturasPDFClientesVarios.empresa=UsuarioE.Empresa and FacturasPDFClientesVarios.GestorEnviado=UsuarioE.CodUsuario" & _
                             " where " & vFiltrosnom & " ", db)
        dadatos = New SqlDataAdapter(cmd)
        dtdatos = New DataTable

        dadatos.Fill(dtdatos)
        gridDatos.SetDataBinding(dtdatos, "", True)
        ' This leaves before the label, so the success path never shows the error box.
        Exit Sub
err:
        MessageBox.Show(Err.Description, "Welnerio")
        Exit Sub
    End Sub

    ''' <summary>
    ''' FilaSeleccionada is a row index into dtdatos. Clearing the selection first leaves exactly
    ''' one row selected, and Bookmark makes that row the grid's current row.
    ''' </summary>
    Private Sub Siguiente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Siguiente.Click
        On Error GoTo err
        If dtdatos.Rows.Count = 0 Then Exit Sub
        ' The last row has index Count - 1, so with 5 rows the button stops at index 4.
        If FilaSeleccionada = dtdatos.Rows.Count - 1 Then
            MsgBox("No hay mas registros")
            Exit Sub
        End If
        FilaSeleccionada = FilaSeleccionada + 1
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(FilaSeleccionada)
        gridDatos.Bookmark = FilaSeleccionada
        Exit Sub
err:
        MessageBox.Show(Err.Description, "Welnerio")
        ' Resume Next continues at the statement after the one that failed, so the remaining
        ' selection steps are still attempted.
        Resume Next
    End Sub

    Private Sub Anterior_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Anterior.Click
        On Error GoTo err
        If dtdatos.Rows.Count = 0 Then Exit Sub
        ' Index 0 is the first row, so going back from it is refused.
        If FilaSeleccionada = 0 Then
            MsgBox("No hay mas registros")
            Exit Sub
        End If
        FilaSeleccionada = FilaSeleccionada - 1
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(FilaSeleccionada)
        gridDatos.Bookmark = FilaSeleccionada
        Exit Sub
err:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Jumps straight to index 0 without any bounds message; an empty table exits early.
    ''' </summary>
    Private Sub Primero_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Primero.Click
        On Error GoTo err
        If dtdatos.Rows.Count = 0 Then Exit Sub
        FilaSeleccionada = 0
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(FilaSeleccionada)
        gridDatos.Bookmark = FilaSeleccionada
        Exit Sub
err:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Ultimo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ultimo.Click
        On Error GoTo err
        If dtdatos.Rows.Count = 0 Then Exit Sub
        ' With 5 rows this selects index 4.
        FilaSeleccionada = dtdatos.Rows.Count - 1
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(FilaSeleccionada)
        gridDatos.Bookmark = FilaSeleccionada
        Exit Sub
err:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub


    ''' <summary>
    ''' Closes the form; the error handler only reports a failure during closing.
    ''' </summary>
    Private Sub Salir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Salir.Click
        On Error GoTo err
        Me.Close()
        Exit Sub
err:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Grid columns at positions 5, 6 and 7 are shown as day/month/year. A value with a time part,
    ''' for example, displays only its date.
    ''' </summary>
    Private Sub gridDatos_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles gridDatos.FormatText
        On Error GoTo err
        If e.ColIndex = 5 Or e.ColIndex = 6 Or e.ColIndex = 7 Then
            ' Empty cells keep their text. If a value cannot be parsed as a date, the message
            ' appears and Resume Next leaves the raw value in place.
            If e.Value <> "" Then
                e.Value = Format(DateTime.Parse(e.Value), "dd/MM/yyyy")
            End If
        End If
        Exit Sub
err:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

End Class

' Manages per-company SMTP mail settings that are kept in SQL Server tables, one table per variant
' (B, C, Mas, Indiv, plus an unsuffixed one), along with a send log table, a company flag lookup
' and an Excel export of the grid. The CrearTabla* methods create each table and add a primary key
' on the company column; Indiv's key also includes a Tipo column. For each variant, a Cargar
' method fills a form-level DataTable through a SqlDataAdapter, a Mostrar method copies its first
' row into the panel's controls, and a Guardar method writes the controls back and pushes the
' change through the same adapter. Because Mostrar and Guardar use the adapter and table fields
' that Cargar assigns, Cargar must run first. The Config buttons center and toggle each settings
' panel, and its OK and Cancel buttons hide it again.
Imports ClosedXML.Excel
Imports System.Drawing
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Net.Mail
Partial Public Class frmControlFactuTelsaNorVarios
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Builds the B settings table in two separate statements, CREATE then ALTER, so that the key
    ''' constraint has an explicit name. If the table already exists, the CREATE throws, the catch
    ''' shows the message, and the ALTER step never runs.
    ''' </summary>
    Private Sub CrearTablaB()
        Try
            ' One command object is created with empty text and reused for both statements by
            ' changing CommandText.
            Dim cmdCrear As New SqlClient.SqlCommand("", db)
            Dim strNuevaTabla As String = ""
            strNuevaTabla = "CREATE TABLE [dbo].[ConfiguracionEmailPropioB](" + _
        "[Empresa] [int] NOT NULL," + _
        "[NombreMostrar] [nvarchar](100) NULL," + _
        "[DireccionEmail] [nvarchar](100) NULL," + _
        "[Usuario] [nvarchar](100) NULL," + _
        "[Password] [nvarchar](100) NULL," + _
        "[SMTP] [nvarchar](100) NULL," + _
        "[Puerto] [int] NULL," + _
        "[SSL] [int] NULL," + _
        "[Asunto] [nvarchar](100) NULL," + _
        "[CCO] [nvarchar](100) NULL," + _
        "[Firma] [nvarchar](4000) NULL);"

            cmdCrear.CommandText = strNuevaTabla
            ' Opens the shared connection only when it is not already open, and leaves it open
            ' afterwards for later callers.
            If db.State <> ConnectionState.Open Then db.Open()
            cmdCrear.ExecuteNonQuery()

            ' The key on Empresa allows only one settings row per company, which is why the load
            ' and save code only ever work on Rows(0).
            strNuevaTabla = "ALTER TABLE [ConfiguracionEmailPropioB] ADD CONSTRAINT [PK_ConfiguracionEmailPropioB] PRIMARY KEY CLUSTERED " + _
            "([Empresa]);"
            cmdCrear.CommandText = strNuevaTabla
            If db.State <> ConnectionState.Open Then db.Open()
            cmdCrear.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Same two-step creation as CrearTablaB, for the Mas settings table, with identical columns.
    ''' </summary>
    Private Sub CrearTablaMas()
        Try
            Dim cmdCrear As New SqlClient.SqlCommand("", db)
            Dim strNuevaTabla As String = ""
            strNuevaTabla = "CREATE TABLE [dbo].[ConfiguracionEmailPropioMas](" + _
        "[Empresa] [int] NOT NULL," + _
        "[NombreMostrar] [nvarchar](100) NULL," + _
        "[DireccionEmail] [nvarchar](100) NULL," + _
        "[Usuario] [nvarchar](100) NULL," + _
        "[Password] [nvarchar](100) NULL," + _
        "[SMTP] [nvarchar](100) NULL," + _
        "[Puerto] [int] NULL," + _
        "[SSL] [int] NULL," + _
        "[Asunto] [nvarchar](100) NULL," + _
        "[CCO] [nvarchar](100) NULL," + _
        "[Firma] [nvarchar](4000) NULL);"

            cmdCrear.CommandText = strNuevaTabla
            If db.State <> ConnectionState.Open Then db.Open()
            cmdCrear.ExecuteNonQuery()

            strNuevaTabla = "ALTER TABLE [ConfiguracionEmailPropioMas] ADD CONSTRAINT [PK_ConfiguracionEmailPropioMas] PRIMARY KEY CLUSTERED " + _
            "([Empresa]);"
            cmdCrear.CommandText = strNuevaTabla
            If db.State <> ConnectionState.Open Then db.Open()
            cmdCrear.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Same pattern as the other settings tables, plus a non-null one-character Tipo column, so
    ''' that one company can hold several settings rows.
    ''' </summary>
    Private Sub CrearTablaIndiv()
        Try
            Dim cmdCrear As New SqlClient.SqlCommand("", db)
            Dim strNuevaTabla As String = ""
            strNuevaTabla = "CREATE TABLE [dbo].[ConfiguracionEmailPropioIndiv](" + _
        "[Empresa] [int] NOT NULL," +
        "Tipo nvarchar(1) not null," +
        "[NombreMostrar] [nvarchar](100) NULL," + _
        "[DireccionEmail] [nvarchar](100) NULL," + _
        "[Usuario] [nvarchar](100) NULL," + _
        "[Password] [nvarchar](100) NULL," + _
        "[SMTP] [nvarchar](100) NULL," + _
        "[Puerto] [int] NULL," + _
        "[SSL] [int] NULL," + _
        "[Asunto] [nvarchar](100) NULL," + _
        "[CCO] [nvarchar](100) NULL," + _
        "[Firma] [nvarchar](4000) NULL);"

            cmdCrear.CommandText = strNuevaTabla
            If db.State <> ConnectionState.Open Then db.Open()
            cmdCrear.ExecuteNonQuery()

            ' The composite key (Empresa, Tipo) allows one row per company per Tipo value, which
            ' is why the Indiv OK button insists that cbTipo is filled.
            strNuevaTabla = "ALTER TABLE [ConfiguracionEmailPropioIndiv] ADD CONSTRAINT [PK_ConfiguracionEmailPropioIndiv] PRIMARY KEY CLUSTERED " + _
            "([Empresa],Tipo);"
            cmdCrear.CommandText = strNuevaTabla
            If db.State <> ConnectionState.Open Then db.Open()
            cmdCrear.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Loads the B settings for CodigoEmpresa into form-level fields that MostrarDatosEmailB and
    ''' GuardarDatosEmailB later reuse.
    ''' </summary>
    Private Sub CargarDatosEmailB()

        Try

            ' The parameterised filter returns zero rows or one row, because Empresa is the
            ' table's primary key.
            cmdDatosEmailB = New SqlClient.SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIOB WHERE EMPRESA=@EMPRESA", db)
            cmdDatosEmailB.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa

            daDatosEmailB = New SqlClient.SqlDataAdapter(cmdDatosEmailB)
            ' The command builder generates the INSERT and UPDATE statements from the SELECT's
            ' schema, and it can only build the update because the result includes the primary key
            ' column.
            cbDatosEmailB = New SqlClient.SqlCommandBuilder(daDatosEmailB)
            daDatosEmailB.UpdateCommand = cbDatosEmailB.GetUpdateCommand
            daDatosEmailB.InsertCommand = cbDatosEmailB.GetInsertCommand
            ' Creates a fresh DataTable on every load, so any unsaved edits held in the previous
            ' table are discarded.
            dtDatosEmailB = New DataTable
            daDatosEmailB.Fill(dtDatosEmailB)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same load pattern as CargarDatosEmailB, against the Mas table, filling the Mas fields.
    ''' </summary>
    Private Sub CargarDatosEmailMas()

        Try

            cmdDatosEmailMas = New SqlClient.SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIOMas WHERE EMPRESA=@EMPRESA", db)
            cmdDatosEmailMas.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa

            daDatosEmailMas = New SqlClient.SqlDataAdapter(cmdDatosEmailMas)
            cbDatosEmailMas = New SqlClient.SqlCommandBuilder(daDatosEmailMas)
            daDatosEmailMas.UpdateCommand = cbDatosEmailMas.GetUpdateCommand
            daDatosEmailMas.InsertCommand = cbDatosEmailMas.GetInsertCommand
            dtDatosEmailMas = New DataTable
            daDatosEmailMas.Fill(dtDatosEmailMas)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the loaded B row into the panel controls; DBNull columns become empty text through
    ''' ToString.
    ''' </summary>
    Private Sub MostrarDatosEmailB()
        Try
            ' When no row exists for the company, the controls keep whatever text they already
            ' had.
            If dtDatosEmailB.Rows.Count = 0 Then Exit Sub
            txtNombreMostrarB.Text = dtDatosEmailB.Rows(0)("NombreMostrar").ToString
            txtDireccionB.Text = dtDatosEmailB.Rows(0)("DireccionEmail").ToString
            txtUsuarioB.Text = dtDatosEmailB.Rows(0)("Usuario").ToString
            txtPasswordB.Text = dtDatosEmailB.Rows(0)("Password").ToString
            txtSMTPB.Text = dtDatosEmailB.Rows(0)("SMTP").ToString
            txtPuertoSMTPB.Text = dtDatosEmailB.Rows(0)("Puerto").ToString
            ' A stored SSL of 1 checks the box and any other value clears it, matching the 1/0
            ' that GuardarDatosEmailB writes.
            chkSSLB.Checked = IIf(dtDatosEmailB.Rows(0)("SSL") = 1, True, False)
            txtAsuntoB.Text = dtDatosEmailB.Rows(0)("Asunto").ToString
            txtCCOB.Text = dtDatosEmailB.Rows(0)("CCO").ToString
            txtFirmaB.Text = dtDatosEmailB.Rows(0)("Firma").ToString

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same as MostrarDatosEmailB, for the Mas table and controls.
    ''' </summary>
    Private Sub MostrarDatosEmailMas()
        Try
            If dtDatosEmailMas.Rows.Count = 0 Then Exit Sub
            txtNombreMostrarMas.Text = dtDatosEmailMas.Rows(0)("NombreMostrar").ToString
            txtDireccionMas.Text = dtDatosEmailMas.Rows(0)("DireccionEmail").ToString
            txtUsuarioMas.Text = dtDatosEmailMas.Rows(0)("Usuario").ToString
            txtPasswordMas.Text = dtDatosEmailMas.Rows(0)("Password").ToString
            txtSMTPMas.Text = dtDatosEmailMas.Rows(0)("SMTP").ToString
            txtPuertoSMTPMas.Text = dtDatosEmailMas.Rows(0)("Puerto").ToString
            chkSSLMas.Checked = IIf(dtDatosEmailMas.Rows(0)("SSL") = 1, True, False)
            txtAsuntoMas.Text = dtDatosEmailMas.Rows(0)("Asunto").ToString
            txtCCOMas.Text = dtDatosEmailMas.Rows(0)("CCO").ToString
            txtFirmaMas.Text = dtDatosEmailMas.Rows(0)("Firma").ToString

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    ''' <summary>
    ''' Centers the panel on the form's outer size before toggling it. For example, a width of 801
    ''' and a panel width of 300 give 400.5 - 150 = 250.5, which the implicit Integer conversion
    ''' rounds to even, giving 250.
    ''' </summary>
    Private Sub btnConfigMailB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfigMailB.Click

        PanelCuentaCorreoB.Location = New Point((Me.Width / 2) - (PanelCuentaCorreoB.Width / 2), (Me.Height / 2) - (PanelCuentaCorreoB.Height / 2))

        PanelCuentaCorreoB.BringToFront()
        ' Toggles visibility, so a second click on the same button hides the panel.
        PanelCuentaCorreoB.Visible = Not PanelCuentaCorreoB.Visible

    End Sub
    Private Sub btnConfigMailC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfigMailC.Click

        PanelCuentaCorreoC.Location = New Point((Me.Width / 2) - (PanelCuentaCorreoC.Width / 2), (Me.Height / 2) - (PanelCuentaCorreoC.Height / 2))

        PanelCuentaCorreoC.BringToFront()
        PanelCuentaCorreoC.Visible = Not PanelCuentaCorreoC.Visible

    End Sub

    ''' <summary>
    ''' GuardarDatosEmailB handles its own exceptions and does not rethrow, so the panel is hidden
    ''' here even when the save reported an error.
    ''' </summary>
    Private Sub btnOKMailB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOKMailB.Click
        Try
            GuardarDatosEmailB()
            PanelCuentaCorreoB.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Hides the panel without reverting the controls, so edited text stays visible until the
    ''' settings are shown again.
    ''' </summary>
    Private Sub btnCancelMAilB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelMAilB.Click
        PanelCuentaCorreoB.Visible = False
    End Sub
    Private Sub btnGuardarEmailC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGuardarEmailC.Click
        Try
            GuardarDatosEmailC()

            PanelCuentaCorreoC.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub btnCancelEmailC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelEmailC.Click
        PanelCuentaCorreoC.Visible = False

    End Sub

    ''' <summary>
    ''' Returns the TresReport value from the empresa row of the current company, or 0 when there is
    ''' no row or the column is NULL.
    ''' </summary>
    Function TresReport() As Long
        ' Uses unstructured error handling: any failure shows its description and execution
        ' carries on with the following statement. For example, if Fill fails, the next check sees
        ' an empty table and the function returns 0.
        On Error GoTo ErrFactuWeb
        Dim dtEmpresas As New DataTable
        Dim cmdr As New SqlClient.SqlCommand("Select TresReport from empresa where codigoempresa=@EMPRESA", db)
        cmdr.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        Dim da As New SqlClient.SqlDataAdapter(cmdr)
        da.Fill(dtEmpresas)
        If dtEmpresas.Rows.Count <> 0 Then
            If dtEmpresas.Rows(0)("TresReport") IsNot DBNull.Value Then
                TresReport = dtEmpresas.Rows(0)("TresReport")
            Else
                TresReport = 0
            End If
        Else
            TresReport = 0
        End If
        ' Stops normal flow before it can fall into the error handler label.
        Exit Function
ErrFactuWeb:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Creates the C settings table using the same two steps and the same columns as the B table.
    ''' </summary>
    Private Sub CrearTablaC()
        Try
            Dim cmdCrear As New SqlClient.SqlCommand("", db)
            Dim strNuevaTabla As String = ""
            strNuevaTabla = "CREATE TABLE [dbo].[ConfiguracionEmailPropioC](" + _
        "[Empresa] [int] NOT NULL," + _
        "[NombreMostrar] [nvarchar](100) NULL," + _
        "[DireccionEmail] [nvarchar](100) NULL," + _
        "[Usuario] [nvarchar](100) NULL," + _
        "[Password] [nvarchar](100) NULL," + _
        "[SMTP] [nvarchar](100) NULL," + _
        "[Puerto] [int] NULL," + _
        "[SSL] [int] NULL," + _
        "[Asunto] [nvarchar](100) NULL," + _
        "[CCO] [nvarchar](100) NULL," + _
        "[Firma] [nvarchar](4000) NULL);"

            cmdCrear.CommandText = strNuevaTabla
            If db.State <> ConnectionState.Open Then db.Open()
            cmdCrear.ExecuteNonQuery()

            strNuevaTabla = "ALTER TABLE [ConfiguracionEmailPropioC] ADD CONSTRAINT [PK_ConfiguracionEmailPropioC] PRIMARY KEY CLUSTERED " + _
            "([Empresa]);"
            cmdCrear.CommandText = strNuevaTabla
            If db.State <> ConnectionState.Open Then db.Open()
            cmdCrear.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Loads the C settings for the current company, with the same adapter and command builder
    ''' setup as the B variant.
    ''' </summary>
    Private Sub CargarDatosEmailC()

        Try

            cmdDatosEmailC = New SqlClient.SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIOC WHERE EMPRESA=@EMPRESA", db)
            cmdDatosEmailC.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa

            daDatosEmailC = New SqlClient.SqlDataAdapter(cmdDatosEmailC)
            cbDatosEmailC = New SqlClient.SqlCommandBuilder(daDatosEmailC)
            daDatosEmailC.UpdateCommand = cbDatosEmailC.GetUpdateCommand
            daDatosEmailC.InsertCommand = cbDatosEmailC.GetInsertCommand
            dtDatosEmailC = New DataTable
            daDatosEmailC.Fill(dtDatosEmailC)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the loaded C row into the C panel controls; an empty table leaves the controls
    ''' unchanged.
    ''' </summary>
    Private Sub MostrarDatosEmailC()
        Try
            If dtDatosEmailC.Rows.Count = 0 Then Exit Sub
            txtNombreMostrarC.Text = dtDatosEmailC.Rows(0)("NombreMostrar").ToString
            txtDireccionC.Text = dtDatosEmailC.Rows(0)("DireccionEmail").ToString
            txtUsuarioC.Text = dtDatosEmailC.Rows(0)("Usuario").ToString
            txtPasswordC.Text = dtDatosEmailC.Rows(0)("Password").ToString
            txtSMTPc.Text = dtDatosEmailC.Rows(0)("SMTP").ToString
            txtPuertoSMTPc.Text = dtDatosEmailC.Rows(0)("Puerto").ToString
            chkSSLc.Checked = IIf(dtDatosEmailC.Rows(0)("SSL") = 1, True, False)
            txtAsuntoC.Text = dtDatosEmailC.Rows(0)("Asunto").ToString
            txtCCOc.Text = dtDatosEmailC.Rows(0)("CCO").ToString
            txtFirmaC.Text = dtDatosEmailC.Rows(0)("Firma").ToString

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Creates the unsuffixed settings table using the same structure and key as the B and C
    ''' tables.
    ''' </summary>
    Private Sub CrearTabla()
        Try
            Dim cmdCrear As New SqlClient.SqlCommand("", db)
            Dim strNuevaTabla As String = ""
            strNuevaTabla = "CREATE TABLE [dbo].[ConfiguracionEmailPropio](" + _
        "[Empresa] [int] NOT NULL," + _
        "[NombreMostrar] [nvarchar](100) NULL," + _
        "[DireccionEmail] [nvarchar](100) NULL," + _
        "[Usuario] [nvarchar](100) NULL," + _
        "[Password] [nvarchar](100) NULL," + _
        "[SMTP] [nvarchar](100) NULL," + _
        "[Puerto] [int] NULL," + _
        "[SSL] [int] NULL," + _
        "[Asunto] [nvarchar](100) NULL," + _
        "[CCO] [nvarchar](100) NULL," + _
        "[Firma] [nvarchar](4000) NULL);"

            cmdCrear.CommandText = strNuevaTabla
            If db.State <> ConnectionState.Open Then db.Open()
            cmdCrear.ExecuteNonQuery()

            strNuevaTabla = "ALTER TABLE [ConfiguracionEmailPropio] ADD CONSTRAINT [PK_ConfiguracionEmailPropio] PRIMARY KEY CLUSTERED " + _
            "([Empresa]);"
            cmdCrear.CommandText = strNuevaTabla
            If db.State <> ConnectionState.Open Then db.Open()
            cmdCrear.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Creates the send log table, where each row records the source and destination addresses, the
    ''' attachment, the invoice and the subscriber for one email.
    ''' </summary>
    Private Sub CrearTabla2()
        Try
            Dim cmdCrear As New SqlClient.SqlCommand("", db)
            Dim strNuevaTabla As String = ""
            strNuevaTabla = "CREATE TABLE [dbo].[LogEnvioEmailPDF]( " +
        "[Empresa] [int] NOT NULL, " +
        "[Usuario] [int] NOT NULL, " +
        "[Fecha] [datetime] NOT NULL, " +
        "[EmailOrigen] [nvarchar](100) NULL, " +
        "[EmailDestino] [nvarchar](100) NULL, " +
        "[DatoAdjunto] [nvarchar](200) NULL, " +
        "[Factura] [nvarchar](20) NULL, " +
        "[CodAbonado] [bigint] NULL, " +
        "[NombreAbonado] [nvarchar](100) NULL, " +
        "[CCO] [nvarchar](100) NULL);"

            cmdCrear.CommandText = strNuevaTabla
            If db.State <> ConnectionState.Open Then db.Open()
            cmdCrear.ExecuteNonQuery()

            ' The key (Empresa, Usuario, Fecha) rejects a second log row that has the same
            ' company, user and timestamp.
            strNuevaTabla = "ALTER TABLE [LogEnvioEmailPDF] ADD CONSTRAINT [PK_LogEnvioEmailPDF] PRIMARY KEY CLUSTERED " +
            "([Empresa],[Usuario],[Fecha]);"
            cmdCrear.CommandText = strNuevaTabla
            If db.State <> ConnectionState.Open Then db.Open()
            cmdCrear.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Writes the B panel into the loaded table and saves it. This depends on CargarDatosEmailB
    ''' having set dtDatosEmailB and daDatosEmailB; otherwise the null reference is caught and
    ''' shown.
    ''' </summary>
    Private Sub GuardarDatosEmailB()
        Try

            ' With no stored row, a new row carrying the company key is added, so Update sends an
            ' INSERT; otherwise Rows(0) is modified and Update sends an UPDATE.
            If dtDatosEmailB.Rows.Count = 0 Then
                Dim drNew As DataRow = dtDatosEmailB.NewRow
                drNew("Empresa") = CodigoEmpresa
                dtDatosEmailB.Rows.Add(drNew)
            End If

            dtDatosEmailB.Rows(0)("NombreMostrar") = txtNombreMostrarB.Text
            dtDatosEmailB.Rows(0)("DireccionEmail") = txtDireccionB.Text
            dtDatosEmailB.Rows(0)("Usuario") = txtUsuarioB.Text
            dtDatosEmailB.Rows(0)("Password") = txtPasswordB.Text
            dtDatosEmailB.Rows(0)("SMTP") = txtSMTPB.Text
            ' The port text is converted to the int column on assignment. Text that is not a whole
            ' number throws, the catch shows the message, and Update is never reached.
            dtDatosEmailB.Rows(0)("Puerto") = txtPuertoSMTPB.Text
            ' The checkbox is stored as 1 or 0, which MostrarDatosEmailB reads back.
            dtDatosEmailB.Rows(0)("SSL") = IIf(chkSSLB.Checked = True, 1, 0)
            dtDatosEmailB.Rows(0)("Asunto") = txtAsuntoB.Text
            dtDatosEmailB.Rows(0)("CCO") = txtCCOB.Text
            dtDatosEmailB.Rows(0)("Firma") = txtFirmaB.Text

            ' After a successful update the adapter accepts the row's changes, so a later save in
            ' the same session becomes an UPDATE rather than a second INSERT.
            daDatosEmailB.Update(dtDatosEmailB)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same save logic as GuardarDatosEmailB, using the C table, adapter and controls.
    ''' </summary>
    Private Sub GuardarDatosEmailC()
        Try

            If dtDatosEmailC.Rows.Count = 0 Then
                Dim drNew As DataRow = dtDatosEmailC.NewRow
                drNew("Empresa") = CodigoEmpresa
                dtDatosEmailC.Rows.Add(drNew)
            End If

            dtDatosEmailC.Rows(0)("NombreMostrar") = txtNombreMostrarC.Text
            dtDatosEmailC.Rows(0)("DireccionEmail") = txtDireccionC.Text
            dtDatosEmailC.Rows(0)("Usuario") = txtUsuarioC.Text
            dtDatosEmailC.Rows(0)("Password") = txtPasswordC.Text
            dtDatosEmailC.Rows(0)("SMTP") = txtSMTPc.Text
            dtDatosEmailC.Rows(0)("Puerto") = txtPuertoSMTPc.Text
            dtDatosEmailC.Rows(0)("SSL") = IIf(chkSSLc.Checked = True, 1, 0)
            dtDatosEmailC.Rows(0)("Asunto") = txtAsuntoC.Text
            dtDatosEmailC.Rows(0)("CCO") = txtCCOc.Text
            dtDatosEmailC.Rows(0)("Firma") = txtFirmaC.Text

            daDatosEmailC.Update(dtDatosEmailC)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    Private Sub filtroTodas_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles filtroTodas.CheckedChanged

    End Sub


    ''' <summary>
    ''' Exports the grid's bound data to an .xlsx file in the application path, naming it with a
    ''' timestamp in yyyyMMdd_HHmmss form.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcel.Click


        Try

            ' Date.Parse(Now) round-trips the current time through a string, and the format keeps
            ' only whole seconds, so two exports within the same second get the same file name.
            ExcelDataTable(gridDatos.DataSource, AppPath(True) & "ListadoEmailFacturasVarios_" & Format(Date.Parse(Now), "yyyyMMdd_HHmmss") & ".xlsx", True)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Toggles the colour legend panel and raises it above the other controls.
    ''' </summary>
    Private Sub btnInfoColores_Click_(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfoColores.Click

        PanelInfoColores.Visible = Not PanelInfoColores.Visible
        PanelInfoColores.BringToFront()

    End Sub

    ''' <summary>
    ''' Centers and toggles the Mas settings panel, using the same arithmetic as
    ''' btnConfigMailB_Click.
    ''' </summary>
    Private Sub btnConfigMailMas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnConfigMailMas.Click

        PanelCuentaCorreoMas.Location = New Point((Me.Width / 2) - (PanelCuentaCorreoMas.Width / 2), (Me.Height / 2) - (PanelCuentaCorreoMas.Height / 2))

        PanelCuentaCorreoMas.BringToFront()
        PanelCuentaCorreoMas.Visible = Not PanelCuentaCorreoMas.Visible

    End Sub

    ''' <summary>
    ''' Saves the Mas settings, then hides the panel.
    ''' </summary>
    Private Sub btnOKMailMas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOKMailMas.Click
        Try
            GuardarDatosEmailMas()
            PanelCuentaCorreoMas.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Hides the Mas panel without saving or reverting the controls.
    ''' </summary>
    Private Sub btnCancelMAilMas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelMAilMas.Click
        PanelCuentaCorreoMas.Visible = False
    End Sub


    ''' <summary>
    ''' Centers and toggles the Indiv settings panel, using the same arithmetic as the other Config
    ''' buttons.
    ''' </summary>
    Private Sub btnConfigMailIndiv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnConfigMailIndiv.Click

        PanelCuentaCorreoIndiv.Location = New Point((Me.Width / 2) - (PanelCuentaCorreoIndiv.Width / 2), (Me.Height / 2) - (PanelCuentaCorreoIndiv.Height / 2))

        PanelCuentaCorreoIndiv.BringToFront()
        PanelCuentaCorreoIndiv.Visible = Not PanelCuentaCorreoIndiv.Visible

    End Sub


    ''' <summary>
    ''' Hides the Indiv panel without saving or reverting the controls.
    ''' </summary>
    Private Sub btnCancelMAilIndiv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelMAilIndiv.Click
        PanelCuentaCorreoIndiv.Visible = False
    End Sub

    ''' <summary>
    ''' A Tipo is required before saving, because the Indiv table's key includes Tipo alongside the
    ''' company.
    ''' </summary>
    Private Sub btnOKMailIndiv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOKMailIndiv.Click
        Try
            If cbTipo.Text = "" Then
                MessageBox.Show("Debe seleccionar Tipo de Report")
                Exit Sub
            End If
            GuardarDatosEmailIndiv()
            PanelCuentaCorreoIndiv.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Each Tipo selection loads and then shows its settings, in the same load-before-show order
    ''' the other variants need.
    ''' </summary>
    Private Sub cbTipo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTipo.SelectedIndexChanged
        CargarDatosEmailIndiv()
        MostrarDatosEmailIndiv()
    End Sub

End Class

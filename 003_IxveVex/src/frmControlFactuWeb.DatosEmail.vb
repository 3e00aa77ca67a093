' Keeps per-company email sending settings in several parallel SQL Server tables and moves them
' between those tables and the form's text boxes. On load the form checks each table with
' Existetabla and creates any that is missing. For each set it then calls a Cargar method, which
' fills a DataTable through a SqlDataAdapter with builder-generated insert and update commands,
' and the matching Mostrar method, which copies row 0 into the controls. The Guardar methods go
' the other way: they write the controls back into row 0, add a row keyed by CodigoEmpresa when
' none exists, and push the row through the same adapter. On load, the B, C, Mas and Indiv sets
' are handled only when VariosTipoReport returns nonzero, and the Indiv rows are further filtered
' by the letter picked in cbTipo.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Imports VB = Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class frmControlFactuWeb
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates ConfiguracionEmailPropioC with the columns that MostrarDatosEmailC and
    ''' GuardarDatosEmailC-style code read and write, then in a second statement makes Empresa its
    ''' clustered primary key. The key limits the table to one row per company, which matches the
    ''' Rows(0) access in MostrarDatosEmailC. It also gives SqlCommandBuilder the key information it
    ''' needs to generate the update command in CargarDatosEmailC.
    ''' </summary>
    Private Sub CrearTablaC()
        Try
            Dim cmd As New SqlCommand("", db)
            Dim sSQL As String = ""
            sSQL = "CREATE TABLE [dbo].[ConfiguracionEmailPropioC](" &
            "[Empresa] [int] NOT NULL," &
            "[NombreMostrar] [nvarchar](100) NULL," &
            "[DireccionEmail] [nvarchar](100) NULL," &
            "[Usuario] [nvarchar](100) NULL," &
            "[Password] [nvarchar](100) NULL," &
            "[SMTP] [nvarchar](100) NULL," &
            "[Puerto] [int] NULL," &
            "[SSL] [int] NULL," &
            "[Asunto] [nvarchar](100) NULL," &
            "[CCO] [nvarchar](100) NULL," &
            "[Firma] [nvarchar](4000) NULL);"
            cmd.CommandText = sSQL
            If db.State <> ConnectionState.Open Then db.Open()
            cmd.ExecuteNonQuery()
            ' CLAVE PRIMARIA
            sSQL = "ALTER TABLE [ConfiguracionEmailPropioC] ADD " &
            "CONSTRAINT [PK_ConfiguracionEmailPropioC] PRIMARY KEY CLUSTERED " &
            "([Empresa]);"
            ' This runs only if the CREATE succeeded; if that statement threw, for instance
            ' because the table already exists, control jumps to the catch and no key is added.
            cmd.CommandText = sSQL
            If db.State <> ConnectionState.Open Then db.Open()
            cmd.ExecuteNonQuery()

        Catch ex As System.Exception
            ' Any failure is shown in a message box and swallowed, so Load goes on to
            ' CargarDatosEmailC even when the table could not be created.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when at least one table with the given name appears in
    ''' Information_Schema.Tables, in any schema; for example a count of 1 gives True and a count of
    ''' 0 gives False.
    ''' </summary>
    Function Existetabla(NombreTabla As String) As Boolean
        On Error GoTo err_

        Dim retorno As Boolean = False

        Dim cmdexiste As New SqlCommand
        cmdexiste.Connection = db

        cmdexiste.CommandText = "SELECT count(*) from Information_Schema.Tables where table_name= @NombreTabla"
        ' A Nothing name is sent as an empty string; the 128-character size matches the maximum
        ' length of a SQL Server object name.
        cmdexiste.Parameters.Add("@NombreTabla", SqlDbType.NVarChar, 128).Value = If(NombreTabla, "")

        If db.State <> ConnectionState.Open Then db.Open()
        ' ExecuteScalar returns the COUNT as an Object, which is converted implicitly to Integer
        ' here.
        Dim i As Integer = cmdexiste.ExecuteScalar

        If i <> 0 Then retorno = True Else retorno = False
        Existetabla = retorno
        Exit Function
err_:
        ' On any error the message is shown and the function ends without assigning its result, so
        ' it returns False and Load will then call the matching create method.
        MessageBox.Show(Err.Description, "Welnerio")
    End Function

    ''' <summary>
    ''' Prepares the form in a fixed order: the NombreNIF flag, the optional setting sets, the base
    ''' tables, the company's FACTURA3MODELOS flag, the base email settings, and finally
    ''' MostrarDatos with a fresh dtDatos.
    ''' </summary>
    Private Sub frmControlFactuWeb_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Because the handler ends in Resume Next, each failing statement is reported in a message
        ' box and execution continues with the next statement, so one failed step does not stop
        ' the rest of the setup.
        On Error GoTo err
        ' NombreNIF is reset on every load and becomes True only when CoD is "c" or "C" and
        ' NombreNIFparaPDF returns a nonzero value.
        NombreNIF = False
        If CoD.ToUpper = "C" Then
            Dim ParamNIfNombre As Long = NombreNIFparaPDF()
            If ParamNIfNombre <> 0 Then
                NombreNIF = True
            End If
        End If


        Dim mivar As Long = VariosTipoReport()
        ' Any nonzero value from VariosTipoReport turns on all four extra sets. For each set the
        ' table is created first if missing, because the Cargar methods select from it and would
        ' fail otherwise.
        If mivar <> 0 Then
            parametroReportB = True
            If Existetabla("ConfiguracionEmailPropioB") = False Then
                CrearTablaB()
            End If
            CargarDatosEmailB()
            MostrarDatosEmailB()
            btnConfigMailB.Visible = True
            btnInfoColores.Visible = True
            parametroReportC = True

            If Existetabla("ConfiguracionEmailPropioC") = False Then
                CrearTablaC()
            End If
            CargarDatosEmailC()
            MostrarDatosEmailC()
            btnConfigMailC.Visible = True

            parametroReportMas = True

            If Existetabla("ConfiguracionEmailPropioMas") = False Then
                CrearTablaMas()
            End If
            CargarDatosEmailMas()
            MostrarDatosEmailMas()
            btnConfigMailMas.Visible = True
            parametroReportIndiv = True

            ' Only the table is ensured here; the Indiv rows are read by CargarDatosEmailIndiv,
            ' which also filters by the cbTipo selection.
            If Existetabla("ConfiguracionEmailPropioIndiv") = False Then
                CrearTablaIndiv()
            End If

            btnConfigMailIndiv.Visible = True
            btnInfoColores.Visible = True
        Else
            parametroReportB = False
            parametroReportC = False
            parametroReportMas = False
            parametroReportIndiv = False
            btnConfigMailC.Visible = False

        End If

        ' The base table and LogEnvioEmailPDF are checked for every company, whatever
        ' VariosTipoReport returned; the base table must exist before CargarDatosEmail selects
        ' from it.
        If Existetabla("ConfiguracionEmailPropio") = False Then
            CrearTabla()
        End If
        If Existetabla("LogEnvioEmailPDF") = False Then
            CrearTabla2()
        End If

        ' ISNULL turns a NULL flag into 0. Only a stored value of 1 sets parametro3modelos, so
        ' NULL, 0, 2 or a missing EMPRESA row all give False. With no row, ExecuteScalar returns
        ' Nothing, which converts to 0.
        Dim cmdControl As New SqlCommand("SELECT ISNULL(FACTURA3MODELOS,0) AS RESULTADO FROM EMPRESA WHERE CODIGOEMPRESA=@EMPRESA", db)
        cmdControl.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        If db.State <> ConnectionState.Open Then db.Open()
        Dim resu As Integer = cmdControl.ExecuteScalar
        If resu = 1 Then
            parametro3modelos = True
        Else
            parametro3modelos = False
        End If

        CargarDatosEmail()
        MostrarDatosEmail()

        Me.WindowState = FormWindowState.Maximized

        dtDatos = New DataTable
        MostrarDatos()

        Exit Sub
err:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Builds the adapter for the base settings: the SELECT filtered by CodigoEmpresa, plus INSERT
    ''' and UPDATE commands generated by SqlCommandBuilder. It then fills dtDatosEmail, of which the
    ''' Mostrar and Guardar methods use only row 0. The command, adapter, builder and table live in
    ''' class fields so that GuardarDatosEmail can later save through this same adapter.
    ''' </summary>
    Private Sub CargarDatosEmail()

        Try
            cmdDatosEmail = New SqlClient.SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIO WHERE EMPRESA=@EMPRESA", db)
            cmdDatosEmail.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            daDatosEmail = New SqlClient.SqlDataAdapter(cmdDatosEmail)
            cbDatosEmail = New SqlClient.SqlCommandBuilder(daDatosEmail)
            ' GetUpdateCommand reads the SELECT's schema and throws when it returns no key column.
            ' In that case the catch shows the message, and the lines below that create and fill
            ' dtDatosEmail are skipped.
            daDatosEmail.UpdateCommand = cbDatosEmail.GetUpdateCommand()
            daDatosEmail.InsertCommand = cbDatosEmail.GetInsertCommand()
            dtDatosEmail = New DataTable
            daDatosEmail.Fill(dtDatosEmail)

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try


    End Sub

    ''' <summary>
    ''' Same pattern as CargarDatosEmail, against CONFIGURACIONEMAILPROPIOB; its fields are the ones
    ''' GuardarDatosEmailB saves through.
    ''' </summary>
    Private Sub CargarDatosEmailB()

        Try
            cmdDatosEmailB = New SqlClient.SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIOB WHERE EMPRESA=@EMPRESA", db)
            cmdDatosEmailB.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            daDatosEmailB = New SqlClient.SqlDataAdapter(cmdDatosEmailB)
            cbDatosEmailB = New SqlClient.SqlCommandBuilder(daDatosEmailB)
            daDatosEmailB.UpdateCommand = cbDatosEmailB.GetUpdateCommand()
            daDatosEmailB.InsertCommand = cbDatosEmailB.GetInsertCommand()
            dtDatosEmailB = New DataTable
            daDatosEmailB.Fill(dtDatosEmailB)

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try


    End Sub
    ''' <summary>
    ''' Same pattern for the C table; the update command depends on the primary key that CrearTablaC
    ''' adds.
    ''' </summary>
    Private Sub CargarDatosEmailC()

        Try
            cmdDatosEmailC = New SqlClient.SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIOC WHERE EMPRESA=@EMPRESA", db)
            cmdDatosEmailC.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            daDatosEmailC = New SqlClient.SqlDataAdapter(cmdDatosEmailC)
            cbDatosEmailC = New SqlClient.SqlCommandBuilder(daDatosEmailC)
            daDatosEmailC.UpdateCommand = cbDatosEmailC.GetUpdateCommand()
            daDatosEmailC.InsertCommand = cbDatosEmailC.GetInsertCommand()
            dtDatosEmailC = New DataTable
            daDatosEmailC.Fill(dtDatosEmailC)

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the Mas table, feeding MostrarDatosEmailMas and GuardarDatosEmailMas.
    ''' </summary>
    Private Sub CargarDatosEmailMas()

        Try
            cmdDatosEmailMas = New SqlClient.SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIOMas WHERE EMPRESA=@EMPRESA", db)
            cmdDatosEmailMas.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            daDatosEmailMas = New SqlClient.SqlDataAdapter(cmdDatosEmailMas)
            cbDatosEmailMas = New SqlClient.SqlCommandBuilder(daDatosEmailMas)
            daDatosEmailMas.UpdateCommand = cbDatosEmailMas.GetUpdateCommand()
            daDatosEmailMas.InsertCommand = cbDatosEmailMas.GetInsertCommand()
            dtDatosEmailMas = New DataTable
            daDatosEmailMas.Fill(dtDatosEmailMas)

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Loads the Indiv settings for the company and the tipo letter chosen in cbTipo, using the
    ''' same adapter and builder pattern as the other Cargar methods.
    ''' </summary>
    Private Sub CargarDatosEmailIndiv()

        Try
            ' The Indiv set holds one row per company and tipo. Errors in this method are
            ' shown, and dtDatosEmailIndiv is then set to Nothing.
            cmdDatosEmailIndiv = New SqlClient.SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIOIndiv WHERE EMPRESA=@EMPRESA and Tipo=@Tipo", db)
            cmdDatosEmailIndiv.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            Dim mitipo As String = "A"

            ' Maps the selected index to a letter, so index 0 gives "A", 2 gives "C" and 21 gives
            ' "V". No selection (-1) or an index above 21 keeps the default "A".
            ' GuardarDatosEmailIndiv repeats this same mapping, so the two must be changed
            ' together.
            Select Case cbTipo.SelectedIndex
                Case 0
                    mitipo = "A"
                Case 1
                    mitipo = "B"
                Case 2
                    mitipo = "C"
                Case 3
                    mitipo = "D"
                Case 4
                    mitipo = "E"
                Case 5
                    mitipo = "F"
                Case 6
                    mitipo = "G"
                Case 7
                    mitipo = "H"
                Case 8
                    mitipo = "I"
                Case 9
                    mitipo = "J"
                Case 10
                    mitipo = "K"
                Case 11
                    mitipo = "L"
                Case 12
                    mitipo = "M"
                Case 13
                    mitipo = "N"
                Case 14
                    mitipo = "O"
                Case 15
                    mitipo = "P"
                Case 16
                    mitipo = "Q"
                Case 17
                    mitipo = "R"
                Case 18
                    mitipo = "S"
                Case 19
                    mitipo = "T"
                Case 20
                    mitipo = "U"
                Case 21
                    mitipo = "V"
            End Select

            cmdDatosEmailIndiv.Parameters.Add("@Tipo", SqlDbType.NVarChar).Value = mitipo.Trim

            daDatosEmailIndiv = New SqlClient.SqlDataAdapter(cmdDatosEmailIndiv)
            cbDatosEmailIndiv = New SqlClient.SqlCommandBuilder(daDatosEmailIndiv)
            daDatosEmailIndiv.UpdateCommand = cbDatosEmailIndiv.GetUpdateCommand()
            daDatosEmailIndiv.InsertCommand = cbDatosEmailIndiv.GetInsertCommand()
            dtDatosEmailIndiv = New DataTable
            daDatosEmailIndiv.Fill(dtDatosEmailIndiv)

        Catch ex As System.Exception
            dtDatosEmailIndiv = Nothing
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Copies row 0 of dtDatosEmail into the base controls, and ToString turns DBNull columns into
    ''' empty text. With no row the controls are left untouched.
    ''' </summary>
    Private Sub MostrarDatosEmail()
        Try
            ' The inner Try covers the case where dtDatosEmail is Nothing, for example when
            ' CargarDatosEmail failed before creating it. The method then quits without a message,
            ' while errors further down are shown by the outer catch.
            Try
                If dtDatosEmail.Rows.Count = 0 Then
                    Exit Sub
                End If
            Catch ex As System.Exception

                Exit Sub
            End Try
            txtNombreMostrar.Text = dtDatosEmail.Rows(0)("NombreMostrar").ToString
            txtDireccion.Text = dtDatosEmail.Rows(0)("DireccionEmail").ToString
            txtUsuario.Text = dtDatosEmail.Rows(0)("Usuario").ToString
            txtPassword.Text = dtDatosEmail.Rows(0)("Password").ToString
            txtSMTP.Text = dtDatosEmail.Rows(0)("SMTP").ToString
            txtPuertoSMTP.Text = dtDatosEmail.Rows(0)("Puerto").ToString
            ' SSL is stored as an int, and only the value 1 ticks the box; a stored 0 leaves it
            ' unchecked.
            chkSSL.Checked = IIf(dtDatosEmail.Rows(0)("SSL") = 1, True, False)
            txtAsunto.Text = dtDatosEmail.Rows(0)("Asunto").ToString
            txtCCO.Text = dtDatosEmail.Rows(0)("CCO").ToString
            txtFirma.Text = dtDatosEmail.Rows(0)("Firma").ToString
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the base controls into row 0 and saves them. When the company has no row yet, a new
    ''' row with Empresa = CodigoEmpresa is added, so Update runs the generated INSERT; otherwise
    ''' the row is marked modified and Update runs the UPDATE. It needs CargarDatosEmail to have run
    ''' first, since it uses dtDatosEmail and daDatosEmail.
    ''' </summary>
    Private Sub GuardarDatosEmail()
        Try
            If dtDatosEmail.Rows.Count = 0 Then
                Dim drN As DataRow = dtDatosEmail.NewRow
                drN("Empresa") = CodigoEmpresa
                dtDatosEmail.Rows.Add(drN)
            End If
            dtDatosEmail.Rows(0)("NombreMostrar") = txtNombreMostrar.Text
            dtDatosEmail.Rows(0)("DireccionEmail") = txtDireccion.Text
            dtDatosEmail.Rows(0)("Usuario") = txtUsuario.Text
            dtDatosEmail.Rows(0)("Password") = txtPassword.Text
            dtDatosEmail.Rows(0)("SMTP") = txtSMTP.Text
            ' Puerto is an int column, so the text is converted when stored: "587" becomes 587.
            ' Empty or non-numeric text throws instead, the catch shows the message, and Update is
            ' never reached.
            dtDatosEmail.Rows(0)("Puerto") = txtPuertoSMTP.Text
            ' The check box is stored back as 1 or 0, the same encoding that MostrarDatosEmail
            ' reads.
            dtDatosEmail.Rows(0)("SSL") = IIf(chkSSL.Checked = True, 1, 0)
            dtDatosEmail.Rows(0)("Asunto") = txtAsunto.Text
            dtDatosEmail.Rows(0)("CCO") = txtCCO.Text
            dtDatosEmail.Rows(0)("Firma") = txtFirma.Text


            daDatosEmail.Update(dtDatosEmail)
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    ''' <summary>
    ''' Mirrors MostrarDatosEmail for the B set, but with no separate guard; if dtDatosEmailB is
    ''' Nothing, the resulting exception is shown by the catch.
    ''' </summary>
    Private Sub MostrarDatosEmailB()
        Try
            If dtDatosEmailB.Rows.Count = 0 Then
                Exit Sub
            End If
            txtNombreMostrarB.Text = dtDatosEmailB.Rows(0)("NombreMostrar").ToString
            txtDireccionB.Text = dtDatosEmailB.Rows(0)("DireccionEmail").ToString
            txtUsuarioB.Text = dtDatosEmailB.Rows(0)("Usuario").ToString
            txtPasswordB.Text = dtDatosEmailB.Rows(0)("Password").ToString
            txtSMTPB.Text = dtDatosEmailB.Rows(0)("SMTP").ToString
            txtPuertoSMTPB.Text = dtDatosEmailB.Rows(0)("Puerto").ToString
            chkSSLB.Checked = IIf(dtDatosEmailB.Rows(0)("SSL") = 1, True, False)
            txtAsuntoB.Text = dtDatosEmailB.Rows(0)("Asunto").ToString
            txtCCOB.Text = dtDatosEmailB.Rows(0)("CCO").ToString
            txtFirmaB.Text = dtDatosEmailB.Rows(0)("Firma").ToString
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors MostrarDatosEmail for the Mas set, with the same behaviour as the B version.
    ''' </summary>
    Private Sub MostrarDatosEmailMas()
        Try
            If dtDatosEmailMas.Rows.Count = 0 Then
                Exit Sub
            End If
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
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other Mostrar methods, this one clears every Indiv control when no row matches,
    ''' so values shown for a previously loaded tipo do not stay on screen.
    ''' </summary>
    Private Sub MostrarDatosEmailIndiv()
        Try
            ' Any exception, including the NullReferenceException raised when
            ' CargarDatosEmailIndiv left dtDatosEmailIndiv as Nothing, ends the method through the
            ' empty catch without a message and leaves the controls as they were.
            If dtDatosEmailIndiv.Rows.Count = 0 Then
                txtNombreMostrarIndiv.Text = ""
                txtDireccionIndiv.Text = ""
                txtUsuarioIndiv.Text = ""
                txtPasswordIndiv.Text = ""
                txtSMTPIndiv.Text = ""
                txtPuertoSMTPIndiv.Text = ""
                chkSSLIndiv.Checked = False
                txtAsuntoIndiv.Text = ""
                txtCCOIndiv.Text = ""
                txtFirmaIndiv.Text = ""

                Exit Sub
            End If
            txtNombreMostrarIndiv.Text = dtDatosEmailIndiv.Rows(0)("NombreMostrar").ToString
            txtDireccionIndiv.Text = dtDatosEmailIndiv.Rows(0)("DireccionEmail").ToString
            txtUsuarioIndiv.Text = dtDatosEmailIndiv.Rows(0)("Usuario").ToString
            txtPasswordIndiv.Text = dtDatosEmailIndiv.Rows(0)("Password").ToString
            txtSMTPIndiv.Text = dtDatosEmailIndiv.Rows(0)("SMTP").ToString
            txtPuertoSMTPIndiv.Text = dtDatosEmailIndiv.Rows(0)("Puerto").ToString
            chkSSLIndiv.Checked = IIf(dtDatosEmailIndiv.Rows(0)("SSL") = 1, True, False)
            txtAsuntoIndiv.Text = dtDatosEmailIndiv.Rows(0)("Asunto").ToString
            txtCCOIndiv.Text = dtDatosEmailIndiv.Rows(0)("CCO").ToString
            txtFirmaIndiv.Text = dtDatosEmailIndiv.Rows(0)("Firma").ToString
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirrors MostrarDatosEmail for the C set; errors, including a Nothing table, are shown by the
    ''' catch.
    ''' </summary>
    Private Sub MostrarDatosEmailC()
        Try
            If dtDatosEmailC.Rows.Count = 0 Then
                Exit Sub
            End If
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
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same save logic as GuardarDatosEmail for the B set, so the same port conversion rule applies
    ''' to txtPuertoSMTPB.
    ''' </summary>
    Private Sub GuardarDatosEmailB()
        Try
            If dtDatosEmailB.Rows.Count = 0 Then
                Dim drNb As DataRow = dtDatosEmailB.NewRow
                drNb("Empresa") = CodigoEmpresa
                dtDatosEmailB.Rows.Add(drNb)
            End If
            dtDatosEmailB.Rows(0)("NombreMostrar") = txtNombreMostrarB.Text
            dtDatosEmailB.Rows(0)("DireccionEmail") = txtDireccionB.Text
            dtDatosEmailB.Rows(0)("Usuario") = txtUsuarioB.Text
            dtDatosEmailB.Rows(0)("Password") = txtPasswordB.Text
            dtDatosEmailB.Rows(0)("SMTP") = txtSMTPB.Text
            dtDatosEmailB.Rows(0)("Puerto") = txtPuertoSMTPB.Text
            dtDatosEmailB.Rows(0)("SSL") = IIf(chkSSLB.Checked = True, 1, 0)
            dtDatosEmailB.Rows(0)("Asunto") = txtAsuntoB.Text
            dtDatosEmailB.Rows(0)("CCO") = txtCCOB.Text
            dtDatosEmailB.Rows(0)("Firma") = txtFirmaB.Text
            daDatosEmailB.Update(dtDatosEmailB)
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same save logic as GuardarDatosEmail for the Mas set, through the adapter built in
    ''' CargarDatosEmailMas.
    ''' </summary>
    Private Sub GuardarDatosEmailMas()
        Try
            If dtDatosEmailMas.Rows.Count = 0 Then
                Dim drNb As DataRow = dtDatosEmailMas.NewRow
                drNb("Empresa") = CodigoEmpresa
                dtDatosEmailMas.Rows.Add(drNb)
            End If
            dtDatosEmailMas.Rows(0)("NombreMostrar") = txtNombreMostrarMas.Text
            dtDatosEmailMas.Rows(0)("DireccionEmail") = txtDireccionMas.Text
            dtDatosEmailMas.Rows(0)("Usuario") = txtUsuarioMas.Text
            dtDatosEmailMas.Rows(0)("Password") = txtPasswordMas.Text
            dtDatosEmailMas.Rows(0)("SMTP") = txtSMTPMas.Text
            dtDatosEmailMas.Rows(0)("Puerto") = txtPuertoSMTPMas.Text
            dtDatosEmailMas.Rows(0)("SSL") = IIf(chkSSLMas.Checked = True, 1, 0)
            dtDatosEmailMas.Rows(0)("Asunto") = txtAsuntoMas.Text
            dtDatosEmailMas.Rows(0)("CCO") = txtCCOMas.Text
            dtDatosEmailMas.Rows(0)("Firma") = txtFirmaMas.Text
            daDatosEmailMas.Update(dtDatosEmailMas)
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Saves the Indiv row for the selected tipo. A new row gets Empresa here and Tipo below, from
    ''' the same index-to-letter mapping that CargarDatosEmailIndiv uses; the letter is written
    ''' again on every save.
    ''' </summary>
    Private Sub GuardarDatosEmailIndiv()
        Try
            ' If dtDatosEmailIndiv is Nothing, this line throws and the exception goes to the
            ' caller through the Throw below.
            If dtDatosEmailIndiv.Rows.Count = 0 Then
                Dim drNb As DataRow = dtDatosEmailIndiv.NewRow
                drNb("Empresa") = CodigoEmpresa
                dtDatosEmailIndiv.Rows.Add(drNb)
            End If
            Dim mitipo As String = "A"

            Select Case cbTipo.SelectedIndex
                Case 0
                    mitipo = "A"
                Case 1
                    mitipo = "B"
                Case 2
                    mitipo = "C"
                Case 3
                    mitipo = "D"
                Case 4
                    mitipo = "E"
                Case 5
                    mitipo = "F"
                Case 6
                    mitipo = "G"
                Case 7
                    mitipo = "H"
                Case 8
                    mitipo = "I"
                Case 9
                    mitipo = "J"
                Case 10
                    mitipo = "K"
                Case 11
                    mitipo = "L"
                Case 12
                    mitipo = "M"
                Case 13
                    mitipo = "N"
                Case 14
                    mitipo = "O"
                Case 15
                    mitipo = "P"
                Case 16
                    mitipo = "Q"
                Case 17
                    mitipo = "R"
                Case 18
                    mitipo = "S"
                Case 19
                    mitipo = "T"
                Case 20
                    mitipo = "U"
                Case 21
                    mitipo = "V"
            End Select

            dtDatosEmailIndiv.Rows(0)("Tipo") = mitipo
            dtDatosEmailIndiv.Rows(0)("NombreMostrar") = txtNombreMostrarIndiv.Text
            dtDatosEmailIndiv.Rows(0)("DireccionEmail") = txtDireccionIndiv.Text
            dtDatosEmailIndiv.Rows(0)("Usuario") = txtUsuarioIndiv.Text
            dtDatosEmailIndiv.Rows(0)("Password") = txtPasswordIndiv.Text
            dtDatosEmailIndiv.Rows(0)("SMTP") = txtSMTPIndiv.Text
            ' A blank port is skipped because the int column would reject an empty string. A new
            ' row then keeps DBNull, and an existing row keeps its stored port.
            If txtPuertoSMTPIndiv.Text <> "" Then
                dtDatosEmailIndiv.Rows(0)("Puerto") = txtPuertoSMTPIndiv.Text
            End If

            dtDatosEmailIndiv.Rows(0)("SSL") = IIf(chkSSLIndiv.Checked = True, 1, 0)
            dtDatosEmailIndiv.Rows(0)("Asunto") = txtAsuntoIndiv.Text
            dtDatosEmailIndiv.Rows(0)("CCO") = txtCCOIndiv.Text
            dtDatosEmailIndiv.Rows(0)("Firma") = txtFirmaIndiv.Text
            daDatosEmailIndiv.Update(dtDatosEmailIndiv)
        Catch ex As System.Exception
            ' Unlike the other Guardar methods, errors are not shown here but rethrown unchanged,
            ' so the caller has to catch them.
            Throw
        End Try
    End Sub
End Class

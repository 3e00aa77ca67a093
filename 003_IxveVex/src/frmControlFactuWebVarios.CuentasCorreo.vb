' Reads report selector values for the current company from the empresa table, and manages the
' sender mail account settings kept in several tables that all share one schema and hold one row
' per company. Each settings table has a create step (CREATE TABLE, then a primary key on
' Empresa), a load step that fills a DataTable through an adapter whose INSERT and UPDATE commands
' come from a SqlCommandBuilder, and a display step that copies row 0 into the panel's controls.
' For B and C, a save step copies the controls back into row 0 and calls Update. The load step
' must run before display or save, because those two use the table and adapter fields it assigns.
' The button handlers centre and toggle the floating panels, and the Excel handler exports
' whatever the grid is bound to.
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports ClosedXML
Imports ClosedXML.Excel
Imports System.Net.Mail
Imports System.Drawing.Printing
Partial Public Class frmControlFactuWebVarios
    Inherits System.Windows.Forms.Form


#Region "Crystal Reports para FacturasWeb           "
    ''' <summary>
    ''' Returns the DosReport value of the company in CodigoEmpresa, converted from Object to Long,
    ''' or 0 when the company has no row or the column is DBNull. If Fill throws, the handler shows
    ''' the message and Resume Next carries on at the If. The table is still empty, so the function
    ''' returns 0.
    ''' </summary>
    Public Function DosReport() As Long
        On Error GoTo falloDosReport
        Dim f As New DataTable
        ' The company code is passed as a parameter and is never concatenated into the SQL text.
        ' AddWithValue takes the parameter type from the runtime type of CodigoEmpresa.
        Dim cmdDos As New SqlClient.SqlCommand("Select DosReport from empresa where codigoempresa=@codigoempresa", db)
        cmdDos.Parameters.AddWithValue("@codigoempresa", CodigoEmpresa)
        Dim da As New SqlClient.SqlDataAdapter(cmdDos)
        da.Fill(f)
        If f.Rows.Count <> 0 Then
            If f.Rows(0).Item("DosReport") IsNot System.DBNull.Value Then
                Return f.Rows(0).Item("DosReport")
            Else
                Return 0
            End If
        Else
            Return 0
        End If
        Exit Function
falloDosReport:
        MsgBox(Err.Description)
        Resume Next
        Exit Function
    End Function
    ''' <summary>
    ''' Follows the same pattern as DosReport, reading the VariosTipoReport column instead. A
    ''' missing row, a DBNull value or a failed Fill all end with 0 returned.
    ''' </summary>
    Public Function VariosTipoReport() As Long
        On Error GoTo falloVariosTipoReport
        Dim f As New DataTable
            Dim cmdVTR As New SqlClient.SqlCommand("Select VariosTipoReport from empresa where codigoempresa=@codigoempresa", db)
            cmdVTR.Parameters.AddWithValue("@codigoempresa", CodigoEmpresa)
            Dim da As New SqlClient.SqlDataAdapter(cmdVTR)
            da.Fill(f)
            If f.Rows.Count <> 0 Then
                If f.Rows(0).Item("VariosTipoReport") IsNot System.DBNull.Value Then
                    Return f.Rows(0).Item("VariosTipoReport")
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Exit Function
falloVariosTipoReport:
        MsgBox(Err.Description)
        Resume Next
        Exit Function

    End Function
#End Region

#Region "Email Propio"
    ''' <summary>
    ''' Creates the B settings table with eleven columns, all nullable except Empresa. If the table
    ''' already exists, CREATE TABLE throws, the catch shows the message, and the ALTER step is
    ''' skipped. The connection is opened only when it is not already open, and it is left open
    ''' afterwards.
    ''' </summary>
    Private Sub CrearTablaB()
        Try
            Dim Cmd As New SqlClient.SqlCommand("", db)
            Dim strSQL As String = ""
            strSQL = "CREATE TABLE [dbo].[ConfiguracionEmailPropioB](" & _
                           "[Empresa] [int] NOT NULL," & _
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
            Cmd.CommandText = strSQL
            If db.State <> ConnectionState.Open Then db.Open()
            Cmd.ExecuteNonQuery()

            ' The primary key on Empresa limits each company to one settings row, which the load,
            ' display and save steps rely on when they read only Rows(0). SqlCommandBuilder also
            ' needs this key to generate the UPDATE command used at load time.
            strSQL = "ALTER TABLE [ConfiguracionEmailPropioB] ADD" & _
            " CONSTRAINT [PK_ConfiguracionEmailPropioB] PRIMARY KEY CLUSTERED " & _
            "([Empresa]);"
            Cmd.CommandText = strSQL
            If db.State <> ConnectionState.Open Then db.Open()
            Cmd.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Creates the Mas settings table, using the same columns and key layout as the B table and
    ''' only a different table name.
    ''' </summary>
    Private Sub CrearTablaMas()
        Try
            Dim Cmd As New SqlClient.SqlCommand("", db)
            Dim strSQL As String = ""
            strSQL = "CREATE TABLE [dbo].[ConfiguracionEmailPropioMas](" & _
                           "[Empresa] [int] NOT NULL," & _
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
            Cmd.CommandText = strSQL
            If db.State <> ConnectionState.Open Then db.Open()
            Cmd.ExecuteNonQuery()

            strSQL = "ALTER TABLE [ConfiguracionEmailPropioMas] ADD" & _
            " CONSTRAINT [PK_ConfiguracionEmailPropioMas] PRIMARY KEY CLUSTERED " & _
            "([Empresa]);"
            Cmd.CommandText = strSQL
            If db.State <> ConnectionState.Open Then db.Open()
            Cmd.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub CargarDatosEmailB()
        Try
            cmdDatosEmailB = New SqlClient.SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIOB WHERE EMPRESA=@EMPRESA", db)
            cmdDatosEmailB.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            daDatosEmailB = New SqlClient.SqlDataAdapter(cmdDatosEmailB)
            ' The builder derives INSERT and UPDATE statements from the SELECT * schema and its
            ' key column. Assigning them to the adapter here is what lets GuardarDatosEmailB call
            ' Update without building any SQL itself.
            cbDatosEmailB = New SqlClient.SqlCommandBuilder(daDatosEmailB)
            daDatosEmailB.UpdateCommand = cbDatosEmailB.GetUpdateCommand
            daDatosEmailB.InsertCommand = cbDatosEmailB.GetInsertCommand
            dtDatosEmailB = New DataTable
            daDatosEmailB.Fill(dtDatosEmailB)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Loads the Mas settings row in the same way as the B loader, storing the command, adapter,
    ''' builder and table in the Mas fields.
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
    ''' Loads the per-type settings row, filtered by both company and a one-letter Tipo taken from
    ''' the position selected in cbTipo.
    ''' </summary>
    Private Sub CargarDatosEmailIndiv()
        Try
            cmdDatosEmailIndiv = New SqlClient.SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIOIndiv WHERE EMPRESA=@EMPRESA and Tipo=@Tipo", db)
            cmdDatosEmailIndiv.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            Dim letra As String = "A"
            ' Positions 0 to 21 map in order onto the letters A to V. For example, index 3 selects
            ' "D". Any other index, such as -1 when nothing is selected, keeps the default "A".
            Select Case cbTipo.SelectedIndex
                Case 0
                    letra = "A"
                Case 1
                    letra = "B"
                Case 2
                    letra = "C"
                Case 3
                    letra = "D"
                Case 4
                    letra = "E"
                Case 5
                    letra = "F"
                Case 6
                    letra = "G"
                Case 7
                    letra = "H"
                Case 8
                    letra = "I"
                Case 9
                    letra = "J"
                Case 10
                    letra = "K"
                Case 11
                    letra = "L"
                Case 12
                    letra = "M"
                Case 13
                    letra = "N"
                Case 14
                    letra = "O"
                Case 15
                    letra = "P"
                Case 16
                    letra = "Q"
                Case 17
                    letra = "R"
                Case 18
                    letra = "S"
                Case 19
                    letra = "T"
                Case 20
                    letra = "U"
                Case 21
                    letra = "V"
            End Select
            cmdDatosEmailIndiv.Parameters.Add("@Tipo", SqlDbType.NVarChar).Value = letra.Trim
            daDatosEmailIndiv = New SqlClient.SqlDataAdapter(cmdDatosEmailIndiv)
            cbDatosEmailIndiv = New SqlClient.SqlCommandBuilder(daDatosEmailIndiv)
            daDatosEmailIndiv.UpdateCommand = cbDatosEmailIndiv.GetUpdateCommand
            daDatosEmailIndiv.InsertCommand = cbDatosEmailIndiv.GetInsertCommand
            dtDatosEmailIndiv = New DataTable
            daDatosEmailIndiv.Fill(dtDatosEmailIndiv)
        Catch ex As Exception
            ' Setting the table to Nothing on failure stops rows of a previously selected type
            ' from staying loaded. MostrarDatosEmailIndiv then throws on the null table, and its
            ' own catch shows that error.
            dtDatosEmailIndiv = Nothing
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Copies row 0 of the B table into the B panel controls. When there is no row, the controls
    ''' keep their current text. ToString turns DBNull columns into empty strings.
    ''' </summary>
    Private Sub MostrarDatosEmailB()
        Try
            If dtDatosEmailB.Rows.Count = 0 Then Exit Sub
            txtNombreMostrarB.Text = dtDatosEmailB.Rows(0).Item("NombreMostrar").ToString
            txtDireccionB.Text = dtDatosEmailB.Rows(0).Item("DireccionEmail").ToString
            txtUsuarioB.Text = dtDatosEmailB.Rows(0).Item("Usuario").ToString
            txtPasswordB.Text = dtDatosEmailB.Rows(0).Item("Password").ToString
            txtSMTPB.Text = dtDatosEmailB.Rows(0).Item("SMTP").ToString
            txtPuertoSMTPB.Text = dtDatosEmailB.Rows(0).Item("Puerto").ToString
            ' The box is ticked only when the stored SSL value equals 1, which matches the 1/0
            ' that the save step writes.
            chkSSLB.Checked = IIf(dtDatosEmailB.Rows(0).Item("SSL") = 1, True, False)
            txtAsuntoB.Text = dtDatosEmailB.Rows(0).Item("Asunto").ToString
            txtCCOB.Text = dtDatosEmailB.Rows(0).Item("CCO").ToString
            txtFirmaB.Text = dtDatosEmailB.Rows(0).Item("Firma").ToString
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Copies row 0 of the Mas table into the Mas panel controls, using the same rules as
    ''' MostrarDatosEmailB.
    ''' </summary>
    Private Sub MostrarDatosEmailMas()
        Try
            If dtDatosEmailMas.Rows.Count = 0 Then Exit Sub
            txtNombreMostrarMas.Text = dtDatosEmailMas.Rows(0).Item("NombreMostrar").ToString
            txtDireccionMas.Text = dtDatosEmailMas.Rows(0).Item("DireccionEmail").ToString
            txtUsuarioMas.Text = dtDatosEmailMas.Rows(0).Item("Usuario").ToString
            txtPasswordMas.Text = dtDatosEmailMas.Rows(0).Item("Password").ToString
            txtSMTPMas.Text = dtDatosEmailMas.Rows(0).Item("SMTP").ToString
            txtPuertoSMTPMas.Text = dtDatosEmailMas.Rows(0).Item("Puerto").ToString
            chkSSLMas.Checked = IIf(dtDatosEmailMas.Rows(0).Item("SSL") = 1, True, False)
            txtAsuntoMas.Text = dtDatosEmailMas.Rows(0).Item("Asunto").ToString
            txtCCOMas.Text = dtDatosEmailMas.Rows(0).Item("CCO").ToString
            txtFirmaMas.Text = dtDatosEmailMas.Rows(0).Item("Firma").ToString
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the B, Mas and C displays, this one clears every control when no row exists. The same
    ''' controls are reused each time the type changes, so without the clear a type that has no row
    ''' would show the previous type's values.
    ''' </summary>
    Private Sub MostrarDatosEmailIndiv()
        Try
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
            txtNombreMostrarIndiv.Text = dtDatosEmailIndiv.Rows(0).Item("NombreMostrar").ToString
            txtDireccionIndiv.Text = dtDatosEmailIndiv.Rows(0).Item("DireccionEmail").ToString
            txtUsuarioIndiv.Text = dtDatosEmailIndiv.Rows(0).Item("Usuario").ToString
            txtPasswordIndiv.Text = dtDatosEmailIndiv.Rows(0).Item("Password").ToString
            txtSMTPIndiv.Text = dtDatosEmailIndiv.Rows(0).Item("SMTP").ToString
            txtPuertoSMTPIndiv.Text = dtDatosEmailIndiv.Rows(0).Item("Puerto").ToString
            chkSSLIndiv.Checked = IIf(dtDatosEmailIndiv.Rows(0).Item("SSL") = 1, True, False)
            txtAsuntoIndiv.Text = dtDatosEmailIndiv.Rows(0).Item("Asunto").ToString
            txtCCOIndiv.Text = dtDatosEmailIndiv.Rows(0).Item("CCO").ToString
            txtFirmaIndiv.Text = dtDatosEmailIndiv.Rows(0).Item("Firma").ToString
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Centres the B panel on the form, brings it to the front and toggles its visibility, so a
    ''' second click hides it. For example, a form 801 wide and a panel 301 wide give 400.5 - 150.5
    ''' = 250 for X. Non-integral results are converted to Integer when the Point is built.
    ''' </summary>
    Private Sub btnConfigMailB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfigMailB.Click
        PanelCuentaCorreoB.Location = New Point((Me.Width / 2) - (PanelCuentaCorreoB.Width / 2), (Me.Height / 2) - (PanelCuentaCorreoB.Height / 2))
        PanelCuentaCorreoB.BringToFront()
        PanelCuentaCorreoB.Visible = Not PanelCuentaCorreoB.Visible
    End Sub
    ''' <summary>
    ''' Centres and toggles the C panel in the same way as the B button.
    ''' </summary>
    Private Sub btnConfigMailC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfigMailC.Click
        PanelCuentaCorreoC.Location = New Point((Me.Width / 2) - (PanelCuentaCorreoC.Width / 2), (Me.Height / 2) - (PanelCuentaCorreoC.Height / 2))
        PanelCuentaCorreoC.BringToFront()
        PanelCuentaCorreoC.Visible = Not PanelCuentaCorreoC.Visible
    End Sub
    ''' <summary>
    ''' GuardarDatosEmailB shows its own errors and returns normally, so the panel closes whether or
    ''' not the save reached the database.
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
    ''' Hides the panel without saving. Edited text stays in the controls until a display step
    ''' refills them.
    ''' </summary>
    Private Sub btnCancelMAilB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelMAilB.Click
        PanelCuentaCorreoB.Visible = False
    End Sub
    ''' <summary>
    ''' Saves the C settings and then closes the C panel. As with B, the save reports its own
    ''' errors, so the panel closes whether or not the save succeeded.
    ''' </summary>
    Private Sub btnGuardarEmailC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGuardarEmailC.Click
        Try
            GuardarDatosEmailC()
            PanelCuentaCorreoC.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Hides the C panel without saving, leaving any edited text in the controls.
    ''' </summary>
    Private Sub btnCancelEmailC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelEmailC.Click
        PanelCuentaCorreoC.Visible = False
    End Sub

    ''' <summary>
    ''' Same pattern as DosReport for the TresReport column: it returns the stored value, or 0 when
    ''' there is no row, the value is DBNull or Fill fails.
    ''' </summary>
    Public Function TresReport() As Long
        On Error GoTo falloTresReport
        Dim f As New DataTable
        Dim cmdTres As New SqlClient.SqlCommand("Select TresReport from empresa where codigoempresa=@codigoempresa", db)
        cmdTres.Parameters.AddWithValue("@codigoempresa", CodigoEmpresa)
        Dim da As New SqlClient.SqlDataAdapter(cmdTres)
        da.Fill(f)
        If f.Rows.Count <> 0 Then
            If f.Rows(0).Item("TresReport") IsNot System.DBNull.Value Then
                Return f.Rows(0).Item("TresReport")
            Else
                Return 0
            End If
        Else
            Return 0
        End If
        Exit Function
falloTresReport:
        MsgBox(Err.Description)
        Resume Next
        Exit Function
    End Function

    ''' <summary>
    ''' Creates the C settings table with the same schema and Empresa primary key as the B table. An
    ''' existing table makes CREATE throw, so the key step is skipped.
    ''' </summary>
    Private Sub CrearTablaC()
        Try
            Dim Cmd As New SqlClient.SqlCommand("", db)
            Dim strSQL As String = ""
            strSQL = "CREATE TABLE [dbo].[ConfiguracionEmailPropioC](" & _
                           "[Empresa] [int] NOT NULL," & _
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
            Cmd.CommandText = strSQL
            If db.State <> ConnectionState.Open Then db.Open()
            Cmd.ExecuteNonQuery()

            strSQL = "ALTER TABLE [ConfiguracionEmailPropioC] ADD" & _
            " CONSTRAINT [PK_ConfiguracionEmailPropioC] PRIMARY KEY CLUSTERED " & _
            "([Empresa]);"
            Cmd.CommandText = strSQL
            If db.State <> ConnectionState.Open Then db.Open()
            Cmd.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Loads the C settings row for CodigoEmpresa into the C fields. GuardarDatosEmailC needs the
    ''' adapter and the table assigned here.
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
    ''' Copies row 0 of the C table into the C panel controls. An empty table leaves the controls
    ''' unchanged.
    ''' </summary>
    Private Sub MostrarDatosEmailC()
        Try
            If dtDatosEmailC.Rows.Count = 0 Then Exit Sub
            txtNombreMostrarC.Text = dtDatosEmailC.Rows(0).Item("NombreMostrar").ToString
            txtDireccionC.Text = dtDatosEmailC.Rows(0).Item("DireccionEmail").ToString
            txtUsuarioC.Text = dtDatosEmailC.Rows(0).Item("Usuario").ToString
            txtPasswordC.Text = dtDatosEmailC.Rows(0).Item("Password").ToString
            txtSMTPc.Text = dtDatosEmailC.Rows(0).Item("SMTP").ToString
            txtPuertoSMTPc.Text = dtDatosEmailC.Rows(0).Item("Puerto").ToString
            chkSSLc.Checked = IIf(dtDatosEmailC.Rows(0).Item("SSL") = 1, True, False)
            txtAsuntoC.Text = dtDatosEmailC.Rows(0).Item("Asunto").ToString
            txtCCOc.Text = dtDatosEmailC.Rows(0).Item("CCO").ToString
            txtFirmaC.Text = dtDatosEmailC.Rows(0).Item("Firma").ToString
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Creates the unsuffixed settings table, with the same columns and Empresa key as the lettered
    ''' tables.
    ''' </summary>
    Private Sub CrearTabla()
        Try
            Dim Cmd As New SqlClient.SqlCommand("", db)
            Dim strSQL As String = ""
            strSQL = "CREATE TABLE [dbo].[ConfiguracionEmailPropio](" & _
                           "[Empresa] [int] NOT NULL," & _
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
            Cmd.CommandText = strSQL
            If db.State <> ConnectionState.Open Then db.Open()
            Cmd.ExecuteNonQuery()

            strSQL = "ALTER TABLE [ConfiguracionEmailPropio] ADD" & _
            " CONSTRAINT [PK_ConfiguracionEmailPropio] PRIMARY KEY CLUSTERED " & _
            "([Empresa]);"
            Cmd.CommandText = strSQL
            If db.State <> ConnectionState.Open Then db.Open()
            Cmd.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Creates the log table for sent PDF emails. Usuario is an int here, unlike the text Usuario
    ''' column in the settings tables.
    ''' </summary>
    Private Sub CrearTabla2()
        Try
            Dim Cmd As New SqlClient.SqlCommand("", db)
            Dim strSQL As String = ""
            strSQL = "CREATE TABLE [dbo].[LogEnvioEmailPDF](" &
                           " [Empresa] [int] NOT NULL," &
                           " [Usuario] [int] NOT NULL," &
                           " [Fecha] [datetime] NOT NULL," &
                           " [EmailOrigen] [nvarchar](100) NULL," &
                           " [EmailDestino] [nvarchar](100) NULL," &
                           " [DatoAdjunto] [nvarchar](200) NULL," &
                           " [Factura] [nvarchar](20) NULL," &
                           " [CodAbonado] [bigint] NULL," &
                           " [NombreAbonado] [nvarchar](100) NULL," &
                           " [CCO] [nvarchar](100) NULL);"
            Cmd.CommandText = strSQL
            If db.State <> ConnectionState.Open Then db.Open()
            Cmd.ExecuteNonQuery()

            ' The key is Empresa, Usuario and Fecha, so two log rows for the same company and user
            ' must differ in their datetime value. A second insert with an identical Fecha is
            ' rejected as a duplicate key.
            strSQL = "ALTER TABLE [LogEnvioEmailPDF] ADD" &
            " CONSTRAINT [PK_LogEnvioEmailPDF] PRIMARY KEY CLUSTERED " &
            "([Empresa],[Usuario],[Fecha]);"
            Cmd.CommandText = strSQL
            If db.State <> ConnectionState.Open Then db.Open()
            Cmd.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Writes the B panel back to the database. With no row loaded, a new row keyed by
    ''' CodigoEmpresa is added, and Update sends it through the INSERT command. Otherwise row 0 is
    ''' edited in place and goes out through the UPDATE command.
    ''' </summary>
    Private Sub GuardarDatosEmailB()
        Try
            If dtDatosEmailB.Rows.Count = 0 Then
                Dim rowEmail As DataRow = dtDatosEmailB.NewRow
                rowEmail("Empresa") = CodigoEmpresa
                dtDatosEmailB.Rows.Add(rowEmail)
            End If
            dtDatosEmailB.Rows(0).Item("NombreMostrar") = txtNombreMostrarB.Text
            dtDatosEmailB.Rows(0).Item("DireccionEmail") = txtDireccionB.Text
            dtDatosEmailB.Rows(0).Item("Usuario") = txtUsuarioB.Text
            dtDatosEmailB.Rows(0).Item("Password") = txtPasswordB.Text
            dtDatosEmailB.Rows(0).Item("SMTP") = txtSMTPB.Text
            ' The port text is converted into the int column when it is assigned. Text that is not
            ' an integer, including an empty box, throws at this point. The catch shows the
            ' message and Update is never reached.
            dtDatosEmailB.Rows(0).Item("Puerto") = txtPuertoSMTPB.Text
            ' SSL is stored as 1 or 0, not as a bit, which the display step's "= 1" test expects.
            dtDatosEmailB.Rows(0).Item("SSL") = IIf(chkSSLB.Checked = True, 1, 0)
            dtDatosEmailB.Rows(0).Item("Asunto") = txtAsuntoB.Text
            dtDatosEmailB.Rows(0).Item("CCO") = txtCCOB.Text
            dtDatosEmailB.Rows(0).Item("Firma") = txtFirmaB.Text
            ' Update sends only rows whose state has changed: an Added row becomes an INSERT and a
            ' Modified row becomes an UPDATE. Once it succeeds, the row is marked unchanged, so
            ' the next save of the same row is an UPDATE.
            daDatosEmailB.Update(dtDatosEmailB)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Saves the C panel in the same way as GuardarDatosEmailB. It inserts when no row is loaded
    ''' and otherwise updates row 0. A port that is not an integer stops the save before Update
    ''' runs.
    ''' </summary>
    Private Sub GuardarDatosEmailC()
        Try
            If dtDatosEmailC.Rows.Count = 0 Then
                Dim rowEmail As DataRow = dtDatosEmailC.NewRow
                rowEmail("Empresa") = CodigoEmpresa
                dtDatosEmailC.Rows.Add(rowEmail)
            End If
            dtDatosEmailC.Rows(0).Item("NombreMostrar") = txtNombreMostrarC.Text
            dtDatosEmailC.Rows(0).Item("DireccionEmail") = txtDireccionC.Text
            dtDatosEmailC.Rows(0).Item("Usuario") = txtUsuarioC.Text
            dtDatosEmailC.Rows(0).Item("Password") = txtPasswordC.Text
            dtDatosEmailC.Rows(0).Item("SMTP") = txtSMTPc.Text
            dtDatosEmailC.Rows(0).Item("Puerto") = txtPuertoSMTPc.Text
            dtDatosEmailC.Rows(0).Item("SSL") = IIf(chkSSLc.Checked = True, 1, 0)
            dtDatosEmailC.Rows(0).Item("Asunto") = txtAsuntoC.Text
            dtDatosEmailC.Rows(0).Item("CCO") = txtCCOc.Text
            dtDatosEmailC.Rows(0).Item("Firma") = txtFirmaC.Text
            daDatosEmailC.Update(dtDatosEmailC)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
#End Region

    Private Sub filtroTodas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles filtroTodas.CheckedChanged

    End Sub
    ''' <summary>
    ''' Exports the grid's bound data to an .xlsx file in the AppPath(True) folder. The file name
    ''' ends in a timestamp down to the second, so two exports within the same second produce the
    ''' same file name.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcel.Click
        Try
            ' Now is turned into a string by Date.Parse's argument conversion and then parsed back
            ' before formatting. Only the yyyyMMdd_HHmmss pattern reaches the file name.
            Datos.ExcelDataTable(gridDatos.DataSource, AppPath(True) & "ListadoEmailFacturasVarios_" & Format(Date.Parse(Now), "yyyyMMdd_HHmmss") & ".xlsx", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the colour legend panel and brings it in front of the other panels. It is brought to
    ''' the front even when the toggle has just hidden it.
    ''' </summary>
    Private Sub btnInfoColores_Click_(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfoColores.Click
        PanelInfoColores.Visible = Not PanelInfoColores.Visible
        PanelInfoColores.BringToFront()
    End Sub
End Class

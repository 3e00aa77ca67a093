' Loads, shows and saves the outgoing mail settings for the current company, and prepares a work
' table of sending errors. On load the form picks a report mode and makes sure each settings table
' exists. Each settings set then follows the same path: a Cargar method fills a DataTable through
' a SqlDataAdapter whose insert and update commands come from a SqlCommandBuilder. A Mostrar
' method copies row 0 of that table into the text boxes, and a Guardar method copies the boxes
' back into row 0 and pushes the change through the same adapter. The Cargar call must come first,
' because the other two share its adapter and table fields.
Imports System.Net.Mail
Imports ClosedXML.Excel
Imports IxveVex.Datos
Imports IxveVex.Funciones


Partial Public Class frmControlFactuTelsaNorVarios
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Uses a plain CREATE TABLE with no existence check, so calling it when the table already
    ''' exists raises an SQL error, which is shown in a message box and not passed to the caller.
    ''' </summary>
    Private Sub CrearTablaErroresEnvio()
        Try
            Dim cmddb As New SqlClient.SqlCommand("", db)
            Dim sSql As String = ""
            sSql = "CREATE TABLE [dbo].[TmpERroresenvio]( [Cliente] [int] NOT NULL, [Factura] [int] NOT NULL, [Incidencia]  [nvarchar](1000) NULL);"
            cmddb.CommandText = sSql
            ' Opens the shared connection only if it is not already open, and leaves it open for
            ' later commands.
            If db.State <> ConnectionState.Open Then db.Open()
            cmddb.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every row from the error table. Any failure, including a missing table, ends in a
    ''' message box.
    ''' </summary>
    Private Sub VaciarTablaErroresEnvio()
        Try
            Dim cmddb As New SqlClient.SqlCommand("", db)
            Dim sSql As String = ""
            sSql = "delete from [TmpERroresenvio] "
            cmddb.CommandText = sSql
            If db.State <> ConnectionState.Open Then db.Open()
            cmddb.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub frmControlFactuTelsaNorVarios_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try

            ' When VariosTipoReport is True, the B, C and Mas settings are each created if needed,
            ' loaded, shown and given a visible button. Indiv only gets its table and button here,
            ' because its data is loaded per selected cbTipo through CargarDatosEmailIndiv.
            If VariosTipoReport() Then
                'DatosB
                parametroReportB = True
                If Not Datos.ExisteTabla("ConfiguracionEmailPropioB") Then CrearTablaB()
                CargarDatosEmailB()
                MostrarDatosEmailB()
                btnConfigMailB.Visible = True
                btnInfoColores.Visible = True

                'DatosC
                parametroReportC = True
                If Not Datos.ExisteTabla("ConfiguracionEmailPropioC") Then CrearTablaC()
                CargarDatosEmailC()
                MostrarDatosEmailC()
                btnConfigMailC.Visible = True

                'DatosMas
                parametroReportMas = True
                If Not Datos.ExisteTabla("ConfiguracionEmailPropioMas") Then CrearTablaMas()
                CargarDatosEmailMas()
                MostrarDatosEmailMas()
                btnConfigMailMas.Visible = True

                'DatosIndiv
                parametroReportIndiv = True
                If Not Datos.ExisteTabla("ConfiguracionEmailPropioIndiv") Then CrearTablaIndiv()
                btnConfigMailIndiv.Visible = True
                btnInfoColores.Visible = True

            Else
                ' Clears all four report flags, but only the C button is hidden here. The other
                ' buttons keep the visibility they already had.
                parametroReportB = False
                parametroReportC = False
                parametroReportMas = False 'SEPARADO
                parametroReportIndiv = False

                btnConfigMailC.Visible = False
            End If



            ' The general settings table and the PDF email log table are checked in both branches.
            If Not Datos.ExisteTabla("ConfiguracionEmailPropio") Then


                CrearTabla()


            End If


            If Not Datos.ExisteTabla("LogEnvioEmailPDF") Then


                CrearTabla2()

            End If



            ' Loading must come before MostrarDatosEmail, which reads dtDatosEmail.
            CargarDatosEmail()
            MostrarDatosEmail()

            Me.WindowState = FormWindowState.Maximized
            ' Starts dtdatos as an empty table before MostrarDatos runs.
            dtdatos = New DataTable

            MostrarDatos()


        Catch ex As Exception
            ' Any exception skips every remaining step. For example, a failure before
            ' CargarDatosEmail leaves the settings unloaded and the form not maximized.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    ''' <summary>
    ''' Reads the current company's settings row. The command builder derives UPDATE and INSERT from
    ''' this SELECT, and that needs the table to return key column information; otherwise
    ''' GetUpdateCommand throws and the catch reports it.
    ''' </summary>
    Private Sub CargarDatosEmail()


        Try
            Dim sSQL As String = "SELECT * FROM CONFIGURACIONEMAILPROPIO WHERE EMPRESA=@EMPRESA"
            cmdDatosEmail = New SqlClient.SqlCommand(sSQL, db)
            cmdDatosEmail.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            daDatosEmail = New SqlClient.SqlDataAdapter(cmdDatosEmail)
            cbDatosEmail = New SqlClient.SqlCommandBuilder(daDatosEmail)
            daDatosEmail.UpdateCommand = cbDatosEmail.GetUpdateCommand()
            daDatosEmail.InsertCommand = cbDatosEmail.GetInsertCommand()

            ' Uses a fresh DataTable so that reloading does not merge old rows with new ones.
            dtDatosEmail = New DataTable
            daDatosEmail.Fill(dtDatosEmail)

        Catch ex As Exception
            ' If the failure happens before the new table is assigned, dtDatosEmail keeps its
            ' previous value (Nothing on the first load). MostrarDatosEmail then raises its own
            ' error.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Loads the settings row for the current company and for the one-letter type that matches the
    ''' cbTipo selection.
    ''' </summary>
    Private Sub CargarDatosEmailIndiv()


        Try
            Dim sSQL As String = "SELECT * FROM CONFIGURACIONEMAILPROPIOIndiv WHERE EMPRESA=@EMPRESA and Tipo=@Tipo"
            cmdDatosEmailIndiv = New SqlClient.SqlCommand(sSQL, db)
            cmdDatosEmailIndiv.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa

            ' Indexes 0 to 21 map in order to the letters A to V; for example, index 3 gives "D".
            ' No selection (-1) or an index above 21 keeps the default "A".
            Dim valorT As String = "A"
            Select Case cbTipo.SelectedIndex
                Case 0
                    valorT = "A"
                Case 1
                    valorT = "B"
                Case 2
                    valorT = "C"
                Case 3
                    valorT = "D"
                Case 4
                    valorT = "E"
                Case 5
                    valorT = "F"
                Case 6
                    valorT = "G"
                Case 7
                    valorT = "H"
                Case 8
                    valorT = "I"
                Case 9
                    valorT = "J"
                Case 10
                    valorT = "K"
                Case 11
                    valorT = "L"
                Case 12
                    valorT = "M"
                Case 13
                    valorT = "N"
                Case 14
                    valorT = "O"
                Case 15
                    valorT = "P"
                Case 16
                    valorT = "Q"
                Case 17
                    valorT = "R"
                Case 18
                    valorT = "S"
                Case 19
                    valorT = "T"
                Case 20
                    valorT = "U"
                Case 21
                    valorT = "V"
            End Select

            ' The NVarChar parameter has no explicit size, so its size is taken from the value.
            cmdDatosEmailIndiv.Parameters.Add("@Tipo", SqlDbType.NVarChar).Value = valorT.Trim
            daDatosEmailIndiv = New SqlClient.SqlDataAdapter(cmdDatosEmailIndiv)
            cbDatosEmailIndiv = New SqlClient.SqlCommandBuilder(daDatosEmailIndiv)
            daDatosEmailIndiv.UpdateCommand = cbDatosEmailIndiv.GetUpdateCommand()
            daDatosEmailIndiv.InsertCommand = cbDatosEmailIndiv.GetInsertCommand()

            dtDatosEmailIndiv = New DataTable
            daDatosEmailIndiv.Fill(dtDatosEmailIndiv)

        Catch ex As Exception
            ' Setting the table to Nothing makes a later Mostrar or Guardar call on Indiv fail
            ' with a null reference, which those methods catch or rethrow.
            dtDatosEmailIndiv = Nothing
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' An empty table leaves the text boxes as they are, unlike the Indiv version, which clears
    ''' them.
    ''' </summary>
    Private Sub MostrarDatosEmail()

        Try

            If dtDatosEmail.Rows.Count = 0 Then Exit Sub


            '//DATOS//
            txtNombreMostrar.Text = dtDatosEmail.Rows(0)("NombreMostrar").ToString
            txtDireccion.Text = dtDatosEmail.Rows(0)("DireccionEmail").ToString
            txtUsuario.Text = dtDatosEmail.Rows(0)("Usuario").ToString
            txtPassword.Text = dtDatosEmail.Rows(0)("Password").ToString
            txtSMTP.Text = dtDatosEmail.Rows(0)("SMTP").ToString
            txtPuertoSMTP.Text = dtDatosEmail.Rows(0)("Puerto").ToString
            ' This is a late-bound comparison with 1. A DBNull in SSL cannot be compared, so the
            ' catch would leave Asunto, CCO and Firma unfilled.
            chkSSL.Checked = IIf(dtDatosEmail.Rows(0)("SSL") = 1, True, False)
            txtAsunto.Text = dtDatosEmail.Rows(0)("Asunto").ToString
            txtCCO.Text = dtDatosEmail.Rows(0)("CCO").ToString
            txtFirma.Text = dtDatosEmail.Rows(0)("Firma").ToString



        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    Private Sub MostrarDatosEmailIndiv()

        Try

            ' Clears every box when the chosen type has no row, so values from the previously
            ' selected type do not stay on screen.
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

            '//DATOSIndiv//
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


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Writes the boxes into row 0. If no row exists, it first adds one carrying the company code,
    ''' so that Update issues an INSERT rather than an UPDATE. Only row 0 is ever written.
    ''' </summary>
    Private Sub GuardarDatosEmail()

        Try

            If dtDatosEmail.Rows.Count = 0 Then
                Dim nReg As DataRow = dtDatosEmail.NewRow
                nReg("Empresa") = CodigoEmpresa
                dtDatosEmail.Rows.Add(nReg)

            End If

            '//DATOS//
            dtDatosEmail.Rows(0)("NombreMostrar") = txtNombreMostrar.Text
            dtDatosEmail.Rows(0)("DireccionEmail") = txtDireccion.Text
            dtDatosEmail.Rows(0)("Usuario") = txtUsuario.Text
            dtDatosEmail.Rows(0)("Password") = txtPassword.Text
            dtDatosEmail.Rows(0)("SMTP") = txtSMTP.Text
            ' The port text is assigned as is, empty text included. The Indiv version skips an
            ' empty port.
            dtDatosEmail.Rows(0)("Puerto") = txtPuertoSMTP.Text
            dtDatosEmail.Rows(0)("SSL") = IIf(chkSSL.Checked, 1, 0)
            dtDatosEmail.Rows(0)("Asunto") = txtAsunto.Text
            dtDatosEmail.Rows(0)("CCO") = txtCCO.Text
            dtDatosEmail.Rows(0)("Firma") = txtFirma.Text

            ' Sends the pending insert or change using the commands built in CargarDatosEmail.
            ' Without that earlier call, daDatosEmail is not set and the catch shows the error.
            daDatosEmail.Update(dtDatosEmail)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Unlike the other methods, errors are rethrown to the caller instead of being shown here.
    ''' </summary>
    Private Sub GuardarDatosEmailIndiv()

        Try

            ' A new row gets only the company code here. Tipo is filled below for both new and
            ' existing rows.
            If dtDatosEmailIndiv.Rows.Count = 0 Then
                Dim nReg As DataRow = dtDatosEmailIndiv.NewRow
                nReg("Empresa") = CodigoEmpresa
                dtDatosEmailIndiv.Rows.Add(nReg)

            End If

            ' Uses the same index-to-letter mapping as CargarDatosEmailIndiv, so a row saved with
            ' index 3 as "D" is found again by the load for index 3.
            Dim valorT As String = "A"
            Select Case cbTipo.SelectedIndex
                Case 0
                    valorT = "A"
                Case 1
                    valorT = "B"
                Case 2
                    valorT = "C"
                Case 3
                    valorT = "D"
                Case 4
                    valorT = "E"
                Case 5
                    valorT = "F"
                Case 6
                    valorT = "G"
                Case 7
                    valorT = "H"
                Case 8
                    valorT = "I"
                Case 9
                    valorT = "J"
                Case 10
                    valorT = "K"
                Case 11
                    valorT = "L"
                Case 12
                    valorT = "M"
                Case 13
                    valorT = "N"
                Case 14
                    valorT = "O"
                Case 15
                    valorT = "P"
                Case 16
                    valorT = "Q"
                Case 17
                    valorT = "R"
                Case 18
                    valorT = "S"
                Case 19
                    valorT = "T"
                Case 20
                    valorT = "U"
                Case 21
                    valorT = "V"
            End Select
            ' Tipo is written even on a loaded row. If cbTipo changed after loading, that row is
            ' saved under the new letter.
            dtDatosEmailIndiv.Rows(0)("Tipo") = valorT

            '//DATOSIndiv//
            dtDatosEmailIndiv.Rows(0)("NombreMostrar") = txtNombreMostrarIndiv.Text
            dtDatosEmailIndiv.Rows(0)("DireccionEmail") = txtDireccionIndiv.Text

            dtDatosEmailIndiv.Rows(0)("Usuario") = txtUsuarioIndiv.Text
            dtDatosEmailIndiv.Rows(0)("Password") = txtPasswordIndiv.Text
            dtDatosEmailIndiv.Rows(0)("SMTP") = txtSMTPIndiv.Text
            ' An empty port box leaves the Puerto column unchanged instead of assigning an empty
            ' string. On a new row the column stays at its default.
            If txtPuertoSMTPIndiv.Text <> "" Then
                dtDatosEmailIndiv.Rows(0)("Puerto") = txtPuertoSMTPIndiv.Text
            End If
            dtDatosEmailIndiv.Rows(0)("SSL") = IIf(chkSSLIndiv.Checked, 1, 0)
            dtDatosEmailIndiv.Rows(0)("Asunto") = txtAsuntoIndiv.Text
            dtDatosEmailIndiv.Rows(0)("CCO") = txtCCOIndiv.Text
            dtDatosEmailIndiv.Rows(0)("Firma") = txtFirmaIndiv.Text

            ' Any failure here, such as a missing adapter or a rejected row, reaches the caller
            ' through the rethrow.
            daDatosEmailIndiv.Update(dtDatosEmailIndiv)

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors GuardarDatosEmail for the Mas settings. It relies on dtDatosEmailMas and
    ''' daDatosEmailMas, which this file loads at startup only when VariosTipoReport is True.
    ''' </summary>
    Private Sub GuardarDatosEmailMas()

        Try

            If dtDatosEmailMas.Rows.Count = 0 Then
                Dim nReg As DataRow = dtDatosEmailMas.NewRow
                nReg("Empresa") = CodigoEmpresa
                dtDatosEmailMas.Rows.Add(nReg)
            End If


            '//DATOSMas//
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

            ' Inserts the row if it was just added, otherwise updates it, using the adapter
            ' prepared by CargarDatosEmailMas.
            daDatosEmailMas.Update(dtDatosEmailMas)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

End Class

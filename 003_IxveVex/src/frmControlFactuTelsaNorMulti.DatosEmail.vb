' Loads, shows and saves the company's own e-mail sending settings: display name, address, user,
' password, SMTP server, port, SSL flag, subject, BCC and signature. On load it creates missing
' tables and reads each settings set into its own DataTable, using a SqlDataAdapter whose update
' and insert commands come from a SqlCommandBuilder. The Mostrar methods copy row 0 of a set into
' its controls. The Guardar methods copy the controls back, adding a company row if none exists,
' and push the change through that same adapter, so each Cargar must run before its matching
' Mostrar or Guardar. The Indiv set is also keyed by a type letter taken from cbTipo.
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports WinSCP
Imports Newtonsoft.Json
Imports C1.Win.C1TrueDBGrid
Imports SybeVio
Imports APIVerifactu

Partial Public Class frmControlFactuTelsaNorMulti
    Inherits System.Windows.Forms.Form

    Private Sub frmControlFactuTelsaNorMulti_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When a step fails, the handler shows the message and Resume Next continues with the
        ' following statement. A single failure, such as a table that cannot be created, therefore
        ' does not stop the rest of the form from loading.
        On Error GoTo error_Renamed
        ' NombreNIF is reset on every load and becomes True only when Datos.CoD is "C" in either
        ' case and NombreNIFparaPDF returns True.
        NombreNIF = False
        If Datos.CoD.ToUpper = "C" Then
            If NombreNIFparaPDF() Then
                NombreNIF = True
            End If
        End If
        ' When VariosTipoReport is True, the B, C and D sets each get their table created if
        ' missing, then loaded and shown. Otherwise their flags are cleared and their buttons
        ' hidden. btnInfoColores is only ever made visible here; the Else branch leaves its
        ' visibility unchanged.
        If VariosTipoReport() Then
            ParametroReportB = True
            If Not Existetabla("ConfiguracionEmailPropioB") Then
                CrearTablaB()
            End If
            CargarDatosEmailB()
            MostrarDatosEmailB()
            btnConfigMailB.Visible = True
            btnInfoColores.Visible = True

            ParametroReportC = True
            If Not Existetabla("ConfiguracionEmailPropioC") Then
                CrearTablaC()
            End If
            CargarDatosEmailC()
            MostrarDatosEmailC()
            btnConfigMailC.Visible = True
            btnInfoColores.Visible = True

            ParametroReportD = True
            If Not Existetabla("ConfiguracionEmailPropioD") Then
                CrearTablaD()
            End If
            CargarDatosEmailD()
            MostrarDatosEmailD()
            btnConfigMailD.Visible = True

            ' The Indiv table is only created here, not loaded or shown, because its row depends
            ' on the type picked in cbTipo.
            ParametroReportIndiv = True
            If Not Existetabla("ConfiguracionEmailPropioIndiv") Then
                CrearTablaIndiv()
            End If
            btnConfigMailIndiv.Visible = True
            btnInfoColores.Visible = True
        Else
            ParametroReportB = False
            btnConfigMailB.Visible = False
            ParametroReportC = False
            btnConfigMailC.Visible = False
            ParametroReportD = False
            ParametroReportIndiv = False
            btnConfigMailD.Visible = False
        End If
        ' These two tables are checked on every load, whether or not VariosTipoReport is True. The
        ' check comes before CargarDatosEmail so that its SELECT finds the table.
        If Not Existetabla("ConfiguracionEmailPropio") Then
            CrearTabla()
        End If
        If Not Existetabla("LogEnvioEmailPDF") Then
            CrearTabla2()
        End If
        Parametro3Modelos = False

        CargarDatosEmail()
        MostrarDatosEmail()
        Me.WindowState = FormWindowState.Maximized
        ' dtDatos is replaced by a new empty table before MostrarDatos is called.
        dtDatos = New DataTable
        MostrarDatos()
        Exit Sub

error_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Sub
    Private Sub CargarDatosEmail()
        Try
            ' Only rows for the current company are read. SELECT * lets the command builder derive
            ' UPDATE and INSERT statements from the returned columns. GetUpdateCommand throws if
            ' the result carries no primary key or unique column, and that error lands in the
            ' Catch below.
            cmdDatosEmail = New SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIO WHERE EMPRESA=@EMPRESA", Datos.db)
            cmdDatosEmail.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            daDatosEmail = New SqlDataAdapter(cmdDatosEmail)
            cbDatosEmail = New SqlCommandBuilder(daDatosEmail)
            daDatosEmail.UpdateCommand = cbDatosEmail.GetUpdateCommand
            daDatosEmail.InsertCommand = cbDatosEmail.GetInsertCommand
            dtDatosEmail = New DataTable
            ' Fill may return any number of rows. The Mostrar and Guardar methods only ever read
            ' or write row 0.
            daDatosEmail.Fill(dtDatosEmail)
        Catch ex As Exception
            ' The error is only shown. The adapter and table fields then keep whatever they held
            ' before, so a later Mostrar or Guardar call may fail on them and show its own
            ' message.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Loads the settings for one company and one type letter. If loading fails, the message is
    ''' shown and the table is set to Nothing, so the previous type's row cannot be saved.
    ''' </summary>
    Private Sub CargarDatosEmailIndiv()
        Try
            ' The filter uses both the company and the type letter, so each company can keep a
            ' separate row per letter.
            cmdDatosEmailIndiv = New SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIOIndiv WHERE EMPRESA=@EMPRESA and Tipo=@Tipo", Datos.db)
            cmdDatosEmailIndiv.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            Dim vTipo As String
            vTipo = "A"
            ' Indexes 0 to 21 map in order to the letters A to V; for example, index 3 gives "D".
            ' An index of -1 (nothing selected) or above 21 keeps the default "A".
            ' GuardarDatosEmailIndiv repeats this mapping, and both must change together or a save
            ' would write a different letter than was loaded.
            Select Case cbTipo.SelectedIndex
                Case 0
                    vTipo = "A"
                Case 1
                    vTipo = "B"
                Case 2
                    vTipo = "C"
                Case 3
                    vTipo = "D"
                Case 4
                    vTipo = "E"
                Case 5
                    vTipo = "F"
                Case 6
                    vTipo = "G"
                Case 7
                    vTipo = "H"
                Case 8
                    vTipo = "I"
                Case 9
                    vTipo = "J"
                Case 10
                    vTipo = "K"
                Case 11
                    vTipo = "L"
                Case 12
                    vTipo = "M"
                Case 13
                    vTipo = "N"
                Case 14
                    vTipo = "O"
                Case 15
                    vTipo = "P"
                Case 16
                    vTipo = "Q"
                Case 17
                    vTipo = "R"
                Case 18
                    vTipo = "S"
                Case 19
                    vTipo = "T"
                Case 20
                    vTipo = "U"
                Case 21
                    vTipo = "V"


            End Select
            ' The type parameter is added only after the Select Case, so it always carries the
            ' mapped letter.
            cmdDatosEmailIndiv.Parameters.Add("@Tipo", SqlDbType.NVarChar).Value = vTipo.Trim
            daDatosEmailIndiv = New SqlDataAdapter(cmdDatosEmailIndiv)
            cbDatosEmailIndiv = New SqlCommandBuilder(daDatosEmailIndiv)
            daDatosEmailIndiv.UpdateCommand = cbDatosEmailIndiv.GetUpdateCommand
            daDatosEmailIndiv.InsertCommand = cbDatosEmailIndiv.GetInsertCommand
            dtDatosEmailIndiv = New DataTable
            daDatosEmailIndiv.Fill(dtDatosEmailIndiv)
        Catch ex As Exception
            dtDatosEmailIndiv = Nothing
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub CargarDatosEmailB()
        Try
            ' The B, C and D sets follow the base pattern, each with its own command, adapter,
            ' builder and table. Loading or saving one set never touches the others.
            cmdDatosEmailB = New SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIOB WHERE EMPRESA=@EMPRESA", Datos.db)
            cmdDatosEmailB.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            daDatosEmailB = New SqlDataAdapter(cmdDatosEmailB)
            cbDatosEmailB = New SqlCommandBuilder(daDatosEmailB)
            daDatosEmailB.UpdateCommand = cbDatosEmailB.GetUpdateCommand
            daDatosEmailB.InsertCommand = cbDatosEmailB.GetInsertCommand
            dtDatosEmailB = New DataTable
            daDatosEmailB.Fill(dtDatosEmailB)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub MostrarDatosEmailIndiv()
        Try
            ' Unlike the base, B, C and D display methods, this one clears every control when no
            ' row exists. Switching to a type with no saved settings therefore does not leave the
            ' previous type's values on screen. If the load failed and the table is Nothing, this
            ' line throws and the Catch shows the message.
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
            Else
                txtNombreMostrarIndiv.Text = dtDatosEmailIndiv.Rows(0).Item("NombreMostrar").ToString
                txtDireccionIndiv.Text = dtDatosEmailIndiv.Rows(0).Item("DireccionEmail").ToString
                txtUsuarioIndiv.Text = dtDatosEmailIndiv.Rows(0).Item("Usuario").ToString
                txtPasswordIndiv.Text = dtDatosEmailIndiv.Rows(0).Item("Password").ToString
                txtSMTPIndiv.Text = dtDatosEmailIndiv.Rows(0).Item("SMTP").ToString
                ' ToString turns a numeric port into text, and a database null into an empty
                ' string.
                txtPuertoSMTPIndiv.Text = dtDatosEmailIndiv.Rows(0).Item("Puerto").ToString
                ' SSL is stored as an integer. Only the value 1 checks the box; any other value
                ' leaves it unchecked.
                chkSSLIndiv.Checked = IIf(dtDatosEmailIndiv.Rows(0).Item("SSL") = 1, True, False)
                txtAsuntoIndiv.Text = dtDatosEmailIndiv.Rows(0).Item("Asunto").ToString
                txtCCOIndiv.Text = dtDatosEmailIndiv.Rows(0).Item("CCO").ToString
                txtFirmaIndiv.Text = dtDatosEmailIndiv.Rows(0).Item("Firma").ToString
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub CargarDatosEmailC()
        Try
            cmdDatosEmailC = New SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIOC WHERE EMPRESA=@EMPRESA", Datos.db)
            cmdDatosEmailC.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            daDatosEmailC = New SqlDataAdapter(cmdDatosEmailC)
            cbDatosEmailC = New SqlCommandBuilder(daDatosEmailC)
            daDatosEmailC.UpdateCommand = cbDatosEmailC.GetUpdateCommand
            daDatosEmailC.InsertCommand = cbDatosEmailC.GetInsertCommand
            dtDatosEmailC = New DataTable
            daDatosEmailC.Fill(dtDatosEmailC)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub CargarDatosEmailD()
        Try
            cmdDatosEmailD = New SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIOD WHERE EMPRESA=@EMPRESA", Datos.db)
            cmdDatosEmailD.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            daDatosEmailD = New SqlDataAdapter(cmdDatosEmailD)
            cbDatosEmailD = New SqlCommandBuilder(daDatosEmailD)
            daDatosEmailD.UpdateCommand = cbDatosEmailD.GetUpdateCommand
            daDatosEmailD.InsertCommand = cbDatosEmailD.GetInsertCommand
            dtDatosEmailD = New DataTable
            daDatosEmailD.Fill(dtDatosEmailD)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub MostrarDatosEmail()
        Try
            ' With no saved row, the controls are left as they are rather than cleared, unlike
            ' MostrarDatosEmailIndiv.
            If dtDatosEmail.Rows.Count = 0 Then
            Else
                txtNombreMostrar.Text = dtDatosEmail.Rows(0).Item("NombreMostrar").ToString
                txtDireccion.Text = dtDatosEmail.Rows(0).Item("DireccionEmail").ToString
                txtUsuario.Text = dtDatosEmail.Rows(0).Item("Usuario").ToString
                txtPassword.Text = dtDatosEmail.Rows(0).Item("Password").ToString
                txtSMTP.Text = dtDatosEmail.Rows(0).Item("SMTP").ToString
                txtPuertoSMTP.Text = dtDatosEmail.Rows(0).Item("Puerto").ToString
                chkSSL.Checked = IIf(dtDatosEmail.Rows(0).Item("SSL") = 1, True, False)
                txtAsunto.Text = dtDatosEmail.Rows(0).Item("Asunto").ToString
                txtCCO.Text = dtDatosEmail.Rows(0).Item("CCO").ToString
                txtFirma.Text = dtDatosEmail.Rows(0).Item("Firma").ToString
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub GuardarDatosEmail()
        Try
            ' For a company with no row yet, a new row is added with only Empresa set, and the
            ' fields are filled below. Update then sends an INSERT; otherwise it sends an UPDATE
            ' of row 0. Example: the first save for company 5 adds a row with Empresa=5, and the
            ' adapter runs its InsertCommand.
            If dtDatosEmail.Rows.Count = 0 Then
                Dim NewRow As DataRow = dtDatosEmail.NewRow
                NewRow("Empresa") = Datos.CodigoEmpresa
                dtDatosEmail.Rows.Add(NewRow)
            End If
            dtDatosEmail.Rows(0).Item("NombreMostrar") = txtNombreMostrar.Text
            dtDatosEmail.Rows(0).Item("DireccionEmail") = txtDireccion.Text
            dtDatosEmail.Rows(0).Item("Usuario") = txtUsuario.Text
            dtDatosEmail.Rows(0).Item("Password") = txtPassword.Text
            dtDatosEmail.Rows(0).Item("SMTP") = txtSMTP.Text
            ' The port text is assigned as it stands, so the DataRow converts it to the column's
            ' type. Text that does not convert raises an error, which the Catch shows.
            dtDatosEmail.Rows(0).Item("Puerto") = txtPuertoSMTP.Text
            ' The flag is written as 1 or 0, matching the "= 1" test used when the settings are
            ' displayed.
            dtDatosEmail.Rows(0).Item("SSL") = IIf(chkSSL.Checked, 1, 0)
            dtDatosEmail.Rows(0).Item("Asunto") = txtAsunto.Text
            dtDatosEmail.Rows(0).Item("CCO") = txtCCO.Text
            dtDatosEmail.Rows(0).Item("Firma") = txtFirma.Text
            ' Update only sends rows whose state is Added or Modified. After a successful call
            ' those rows are accepted, so the next save sends only new changes.
            daDatosEmail.Update(dtDatosEmail)
        Catch ex As Exception
            ' When Update fails, the row keeps its Added or Modified state in dtDatosEmail. A
            ' later save retries the same change.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub GuardarDatosEmailIndiv()
        Try
            ' If no row exists for this company and type, a new one is created here; its Tipo
            ' value is filled in further down.
            If dtDatosEmailIndiv.Rows.Count = 0 Then
                Dim NewRow As DataRow = dtDatosEmailIndiv.NewRow
                NewRow("Empresa") = Datos.CodigoEmpresa
                dtDatosEmailIndiv.Rows.Add(NewRow)
            End If
            Dim vTipo As String
            vTipo = "A"
            ' This must match the mapping in CargarDatosEmailIndiv; for example, index 21 gives
            ' "V", and no selection gives "A".
            Select Case cbTipo.SelectedIndex
                Case 0
                    vTipo = "A"
                Case 1
                    vTipo = "B"
                Case 2
                    vTipo = "C"
                Case 3
                    vTipo = "D"
                Case 4
                    vTipo = "E"
                Case 5
                    vTipo = "F"
                Case 6
                    vTipo = "G"
                Case 7
                    vTipo = "H"
                Case 8
                    vTipo = "I"
                Case 9
                    vTipo = "J"
                Case 10
                    vTipo = "K"
                Case 11
                    vTipo = "L"
                Case 12
                    vTipo = "M"
                Case 13
                    vTipo = "N"
                Case 14
                    vTipo = "O"
                Case 15
                    vTipo = "P"
                Case 16
                    vTipo = "Q"
                Case 17
                    vTipo = "R"
                Case 18
                    vTipo = "S"
                Case 19
                    vTipo = "T"
                Case 20
                    vTipo = "U"
                Case 21
                    vTipo = "V"


            End Select
            ' Tipo is written on every save, so row 0 takes the letter of the current selection.
            ' CargarDatosEmailIndiv must have run for that same selection, or the loaded row would
            ' be moved to another letter.
            dtDatosEmailIndiv.Rows(0).Item("Tipo") = vTipo
            dtDatosEmailIndiv.Rows(0).Item("NombreMostrar") = txtNombreMostrarIndiv.Text
            dtDatosEmailIndiv.Rows(0).Item("DireccionEmail") = txtDireccionIndiv.Text
            dtDatosEmailIndiv.Rows(0).Item("Usuario") = txtUsuarioIndiv.Text
            dtDatosEmailIndiv.Rows(0).Item("Password") = txtPasswordIndiv.Text
            dtDatosEmailIndiv.Rows(0).Item("SMTP") = txtSMTPIndiv.Text
            ' The port is written only when the box has text. An empty box keeps the stored port,
            ' or leaves it null on a new row, instead of storing an empty string in the column.
            If txtPuertoSMTPIndiv.Text <> "" Then dtDatosEmailIndiv.Rows(0).Item("Puerto") = txtPuertoSMTPIndiv.Text
            dtDatosEmailIndiv.Rows(0).Item("SSL") = IIf(chkSSLIndiv.Checked, 1, 0)
            dtDatosEmailIndiv.Rows(0).Item("Asunto") = txtAsuntoIndiv.Text
            dtDatosEmailIndiv.Rows(0).Item("CCO") = txtCCOIndiv.Text
            dtDatosEmailIndiv.Rows(0).Item("Firma") = txtFirmaIndiv.Text
            ' Update inserts or updates row 0 using the commands the builder produced for the
            ' company-and-type query.
            daDatosEmailIndiv.Update(dtDatosEmailIndiv)
        Catch ex As Exception
            ' Unlike the other Guardar methods, errors are rethrown here and not shown, so the
            ' caller decides how to report them. A table left as Nothing by a failed load fails at
            ' the first Rows access, and that error also reaches the caller.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same as MostrarDatosEmail, but for the B set: an empty table leaves the B controls
    ''' untouched.
    ''' </summary>
    Private Sub MostrarDatosEmailB()
        Try
            If dtDatosEmailB.Rows.Count = 0 Then
            Else
                txtNombreMostrarB.Text = dtDatosEmailB.Rows(0).Item("NombreMostrar").ToString
                txtDireccionB.Text = dtDatosEmailB.Rows(0).Item("DireccionEmail").ToString
                txtUsuarioB.Text = dtDatosEmailB.Rows(0).Item("Usuario").ToString
                txtPasswordB.Text = dtDatosEmailB.Rows(0).Item("Password").ToString
                txtSMTPB.Text = dtDatosEmailB.Rows(0).Item("SMTP").ToString
                txtPuertoSMTPB.Text = dtDatosEmailB.Rows(0).Item("Puerto").ToString
                chkSSLB.Checked = IIf(dtDatosEmailB.Rows(0).Item("SSL") = 1, True, False)
                txtAsuntoB.Text = dtDatosEmailB.Rows(0).Item("Asunto").ToString
                txtCCOB.Text = dtDatosEmailB.Rows(0).Item("CCO").ToString
                txtFirmaB.Text = dtDatosEmailB.Rows(0).Item("Firma").ToString
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same as MostrarDatosEmail, but for the C set, reading dtDatosEmailC into the controls for C.
    ''' </summary>
    Private Sub MostrarDatosEmailC()
        Try
            If dtDatosEmailC.Rows.Count = 0 Then
            Else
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
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same as MostrarDatosEmail, but for the D set. Its table is only filled when VariosTipoReport
    ''' was True at load.
    ''' </summary>
    Private Sub MostrarDatosEmailD()
        Try
            If dtDatosEmailD.Rows.Count = 0 Then
            Else
                txtNombreMostrarD.Text = dtDatosEmailD.Rows(0).Item("NombreMostrar").ToString
                txtDireccionD.Text = dtDatosEmailD.Rows(0).Item("DireccionEmail").ToString
                txtUsuarioD.Text = dtDatosEmailD.Rows(0).Item("Usuario").ToString
                txtPasswordD.Text = dtDatosEmailD.Rows(0).Item("Password").ToString
                txtSMTPD.Text = dtDatosEmailD.Rows(0).Item("SMTP").ToString
                txtPuertoSMTPD.Text = dtDatosEmailD.Rows(0).Item("Puerto").ToString
                chkSSLD.Checked = IIf(dtDatosEmailD.Rows(0).Item("SSL") = 1, True, False)
                txtAsuntoD.Text = dtDatosEmailD.Rows(0).Item("Asunto").ToString
                txtCCOD.Text = dtDatosEmailD.Rows(0).Item("CCO").ToString
                txtFirmaD.Text = dtDatosEmailD.Rows(0).Item("Firma").ToString
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as GuardarDatosEmail against the B table: a company row is added when missing, and
    ''' the adapter built in CargarDatosEmailB sends the change.
    ''' </summary>
    Private Sub GuardarDatosEmailB()
        Try
            If dtDatosEmailB.Rows.Count = 0 Then
                Dim NewRow As DataRow = dtDatosEmailB.NewRow
                NewRow("Empresa") = Datos.CodigoEmpresa
                dtDatosEmailB.Rows.Add(NewRow)
            End If
            dtDatosEmailB.Rows(0).Item("NombreMostrar") = txtNombreMostrarB.Text
            dtDatosEmailB.Rows(0).Item("DireccionEmail") = txtDireccionB.Text
            dtDatosEmailB.Rows(0).Item("Usuario") = txtUsuarioB.Text
            dtDatosEmailB.Rows(0).Item("Password") = txtPasswordB.Text
            dtDatosEmailB.Rows(0).Item("SMTP") = txtSMTPB.Text
            ' As in the base set, the port text is stored without a check for an empty box, unlike
            ' the Indiv save.
            dtDatosEmailB.Rows(0).Item("Puerto") = txtPuertoSMTPB.Text
            dtDatosEmailB.Rows(0).Item("SSL") = IIf(chkSSLB.Checked, 1, 0)
            dtDatosEmailB.Rows(0).Item("Asunto") = txtAsuntoB.Text
            dtDatosEmailB.Rows(0).Item("CCO") = txtCCOB.Text
            dtDatosEmailB.Rows(0).Item("Firma") = txtFirmaB.Text
            daDatosEmailB.Update(dtDatosEmailB)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as GuardarDatosEmail for the C set. It depends on daDatosEmailC and dtDatosEmailC
    ''' having been created by CargarDatosEmailC.
    ''' </summary>
    Private Sub GuardarDatosEmailC()
        Try
            If dtDatosEmailC.Rows.Count = 0 Then
                Dim NewRow As DataRow = dtDatosEmailC.NewRow
                NewRow("Empresa") = Datos.CodigoEmpresa
                dtDatosEmailC.Rows.Add(NewRow)
            End If
            dtDatosEmailC.Rows(0).Item("NombreMostrar") = txtNombreMostrarC.Text
            dtDatosEmailC.Rows(0).Item("DireccionEmail") = txtDireccionC.Text
            dtDatosEmailC.Rows(0).Item("Usuario") = txtUsuarioC.Text
            dtDatosEmailC.Rows(0).Item("Password") = txtPasswordC.Text
            dtDatosEmailC.Rows(0).Item("SMTP") = txtSMTPc.Text
            dtDatosEmailC.Rows(0).Item("Puerto") = txtPuertoSMTPc.Text
            dtDatosEmailC.Rows(0).Item("SSL") = IIf(chkSSLc.Checked, 1, 0)
            dtDatosEmailC.Rows(0).Item("Asunto") = txtAsuntoC.Text
            dtDatosEmailC.Rows(0).Item("CCO") = txtCCOc.Text
            dtDatosEmailC.Rows(0).Item("Firma") = txtFirmaC.Text
            ' On failure the row keeps its pending state in dtDatosEmailC, so a later save resends
            ' it.
            daDatosEmailC.Update(dtDatosEmailC)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as GuardarDatosEmail for the D set. It depends on CargarDatosEmailD having run,
    ''' which happens only when VariosTipoReport was True at load.
    ''' </summary>
    Private Sub GuardarDatosEmailD()
        Try
            If dtDatosEmailD.Rows.Count = 0 Then
                Dim NewRow As DataRow = dtDatosEmailD.NewRow
                NewRow("Empresa") = Datos.CodigoEmpresa
                dtDatosEmailD.Rows.Add(NewRow)
            End If
            dtDatosEmailD.Rows(0).Item("NombreMostrar") = txtNombreMostrarD.Text
            dtDatosEmailD.Rows(0).Item("DireccionEmail") = txtDireccionD.Text
            dtDatosEmailD.Rows(0).Item("Usuario") = txtUsuarioD.Text
            dtDatosEmailD.Rows(0).Item("Password") = txtPasswordD.Text
            dtDatosEmailD.Rows(0).Item("SMTP") = txtSMTPD.Text
            dtDatosEmailD.Rows(0).Item("Puerto") = txtPuertoSMTPD.Text
            dtDatosEmailD.Rows(0).Item("SSL") = IIf(chkSSLD.Checked, 1, 0)
            dtDatosEmailD.Rows(0).Item("Asunto") = txtAsuntoD.Text
            dtDatosEmailD.Rows(0).Item("CCO") = txtCCOD.Text
            dtDatosEmailD.Rows(0).Item("Firma") = txtFirmaD.Text
            ' This runs an INSERT for a row added above, or an UPDATE of the existing D row.
            daDatosEmailD.Update(dtDatosEmailD)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class

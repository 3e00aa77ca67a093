' Builds SMTP clients from the form's mail settings and drives the screen that records e-mail
' invoices for a date range. DameSMTP picks one of several groups of SMTP controls from a client
' letter, and DameSMTPIndiv uses a single group of controls. Both fill a SmtpClient and copy the
' same host, port, SSL and credential values into the caller's transfer object. The grid colours
' each row by its report letter. A toolbar button opens a small panel where the user types or
' picks two dates. Confirming that panel reads the matching invoices from the database, inserts or
' updates one FacturasPDFClientesVarios row per invoice through the shared db connection, and then
' calls MostrarDatos.
Imports System.Data.SqlClient
Imports ClosedXML
Imports ClosedXML.Excel
Imports CrystalDecisions.CrystalReports.Engine
Imports C1.Win.C1TrueDBGrid
Imports WinSCP
Imports CrystalDecisions.Shared

Partial Public Class frmControlFactuWebVarios
    Inherits System.Windows.Forms.Form

#Region "Funciones privadas"

    ''' <summary>
    ''' Returns Nothing when the group's port or user is blank, when the port is not a number, or
    ''' when TipoCliente is not A to V.
    ''' The caller's transfer object receives the same host, port, SSL and credentials as the
    ''' client.
    ''' </summary>
    Private Function DameSMTP(TipoCliente As String, ByRef objTransfer As Datos.TransferenciaDTO) As System.Net.Mail.SmtpClient
        ' The result stays Nothing unless a letter branch matches and its guard passes, so callers
        ' must test for Nothing before sending.
        Dim objSmtp As System.Net.Mail.SmtpClient = Nothing

        Try
            If TipoCliente = "A" Then
                ' And evaluates both tests. The guard needs only the port and the user, so a blank
                ' host or password still produces a client.
                If txtPuertoSMTP.Text <> "" And txtUsuario.Text <> "" Then
                    objSmtp = New System.Net.Mail.SmtpClient

                    Dim objNetworkCred = New Net.NetworkCredential(txtUsuario.Text, txtPassword.Text)

                    objSmtp.UseDefaultCredentials = False
                    objSmtp.Credentials = objNetworkCred
                    objSmtp.Host = txtSMTP.Text
                    ' Integer.Parse runs before any write to objTransfer. A port such as "25a"
                    ' throws into the Catch, which returns Nothing and leaves the caller's
                    ' transfer object unchanged.
                    objSmtp.Port = Integer.Parse(txtPuertoSMTP.Text)
                    objSmtp.EnableSsl = chkSSL.Checked
                    ' The user is never blank here because of the guard. The password is copied
                    ' only when it is not blank, so a blank password leaves whatever passw the
                    ' transfer object already held, while the client itself gets a blank
                    ' credential.
                    If txtUsuario.Text <> "" Then objTransfer.user = txtUsuario.Text
                    If txtPassword.Text <> "" Then objTransfer.passw = txtPassword.Text

                    ' Values are copied from objSmtp rather than from the controls, so the
                    ' transfer object holds the parsed values; port text "587" is stored as the
                    ' integer 587.
                    objTransfer.UseDefaultCredentials = objSmtp.UseDefaultCredentials
                    objTransfer.Host = objSmtp.Host
                    objTransfer.Port = objSmtp.Port
                    objTransfer.EnableSsl = objSmtp.EnableSsl
                End If
            ElseIf TipoCliente = "B" Then
                ' Group B follows the same steps as A with its own controls.
                If txtPuertoSMTPB.Text <> "" And txtUsuarioB.Text <> "" Then
                    objSmtp = New System.Net.Mail.SmtpClient

                    Dim objNetworkCred = New Net.NetworkCredential(txtUsuarioB.Text, txtPasswordB.Text)

                    objSmtp.UseDefaultCredentials = False
                    objSmtp.Credentials = objNetworkCred
                    objSmtp.Host = txtSMTPB.Text
                    objSmtp.Port = Integer.Parse(txtPuertoSMTPB.Text)
                    objSmtp.EnableSsl = chkSSLB.Checked
                    If txtUsuarioB.Text <> "" Then objTransfer.user = txtUsuarioB.Text
                    If txtPasswordB.Text <> "" Then objTransfer.passw = txtPasswordB.Text

                    objTransfer.UseDefaultCredentials = objSmtp.UseDefaultCredentials
                    objTransfer.Host = objSmtp.Host
                    objTransfer.Port = objSmtp.Port
                    objTransfer.EnableSsl = objSmtp.EnableSsl
                End If
            ElseIf TipoCliente = "C" Then
                ' Group C follows the same steps with its own controls.
                If txtPuertoSMTPc.Text <> "" And txtUsuarioC.Text <> "" Then
                    objSmtp = New System.Net.Mail.SmtpClient

                    Dim objNetworkCred = New Net.NetworkCredential(txtUsuarioC.Text, txtPasswordC.Text)

                    objSmtp.UseDefaultCredentials = False
                    objSmtp.Credentials = objNetworkCred
                    objSmtp.Host = txtSMTPc.Text
                    objSmtp.Port = Integer.Parse(txtPuertoSMTPc.Text)
                    objSmtp.EnableSsl = chkSSLc.Checked
                    If txtUsuarioC.Text <> "" Then objTransfer.user = txtUsuarioC.Text
                    If txtPasswordC.Text <> "" Then objTransfer.passw = txtPasswordC.Text

                    objTransfer.UseDefaultCredentials = objSmtp.UseDefaultCredentials
                    objTransfer.Host = objSmtp.Host
                    objTransfer.Port = objSmtp.Port
                    objTransfer.EnableSsl = objSmtp.EnableSsl
                End If
            ElseIf TipoCliente = "D" Or TipoCliente = "E" Or TipoCliente = "F" Or TipoCliente = "G" Or TipoCliente = "H" Or TipoCliente = "I" Or TipoCliente = "J" Or TipoCliente = "K" Or TipoCliente = "L" Or TipoCliente = "M" Or TipoCliente = "N" Or TipoCliente = "O" Or TipoCliente = "P" Or TipoCliente = "Q" Or TipoCliente = "R" Or TipoCliente = "S" Or TipoCliente = "T" Or TipoCliente = "U" Or TipoCliente = "V" Then
                If txtPuertoSMTPMas.Text <> "" And txtUsuarioMas.Text <> "" Then
                    objSmtp = New System.Net.Mail.SmtpClient

                    Dim objNetworkCred = New Net.NetworkCredential(txtUsuarioMas.Text, txtPasswordMas.Text)

                    objSmtp.UseDefaultCredentials = False
                    objSmtp.Credentials = objNetworkCred
                    objSmtp.Host = txtSMTPMas.Text
                    objSmtp.Port = Integer.Parse(txtPuertoSMTPMas.Text)
                    objSmtp.EnableSsl = chkSSLMas.Checked
                    If txtUsuarioMas.Text <> "" Then objTransfer.user = txtUsuarioMas.Text
                    If txtPasswordMas.Text <> "" Then objTransfer.passw = txtPasswordMas.Text

                    objTransfer.UseDefaultCredentials = objSmtp.UseDefaultCredentials
                    objTransfer.Host = objSmtp.Host
                    objTransfer.Port = objSmtp.Port
                    objTransfer.EnableSsl = objSmtp.EnableSsl
                End If
            End If
        Catch ex As Exception
            ' The exception can come after objSmtp was created, because Integer.Parse runs after
            ' New. Resetting it here keeps a partly configured client from being returned.
            objSmtp = Nothing
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

        Return objSmtp
    End Function

    ''' <summary>
    ''' Ignores the client letter and always reads the individual controls. Only a blank port
    ''' returns Nothing. Unlike DameSMTP, it copies the user and password to the transfer object
    ''' unconditionally, so blank values overwrite earlier ones.
    ''' </summary>
    Private Function DameSMTPIndiv(TipoCliente As String, ByRef objTRansfer As Datos.TransferenciaDTO) As System.Net.Mail.SmtpClient
        Dim objSmtp As System.Net.Mail.SmtpClient = Nothing

        Try
            If txtPuertoSMTPIndiv.Text <> "" Then
                objSmtp = New System.Net.Mail.SmtpClient

                Dim objNetworkCred = New Net.NetworkCredential(txtUsuarioIndiv.Text, txtPasswordIndiv.Text)

                objSmtp.UseDefaultCredentials = False
                objSmtp.Credentials = objNetworkCred
                objSmtp.Host = txtSMTPIndiv.Text
                ' A non-numeric port throws here, before any transfer field is written, and the
                ' Catch below returns Nothing.
                objSmtp.Port = Integer.Parse(txtPuertoSMTPIndiv.Text)
                objSmtp.EnableSsl = chkSSLIndiv.Checked

                objTRansfer.user = txtUsuarioIndiv.Text
                objTRansfer.passw = txtPasswordIndiv.Text

                objTRansfer.UseDefaultCredentials = objSmtp.UseDefaultCredentials
                objTRansfer.Host = objSmtp.Host
                objTRansfer.Port = objSmtp.Port
                objTRansfer.EnableSsl = objSmtp.EnableSsl

            End If
        Catch ex As Exception
            objSmtp = Nothing
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

        Return objSmtp
    End Function

#End Region

#Region "Control de la pantalla"

    ''' <summary>
    ''' The grid raises this event for each row it draws. Letters B through V each get their own
    ''' background colour. A, a blank cell or any other text falls to white. The foreground is black
    ''' in every case.
    ''' </summary>
    Private Sub gridDatos_FetchRowStyle(sender As Object, e As FetchRowStyleEventArgs) Handles gridDatos.FetchRowStyle
        Try
            Try
                ' CellText returns the row's displayed text, and each branch compares it exactly,
                ' so a value with padding such as " B" matches no branch and is shown white.
                If gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "B" Then
                    e.CellStyle.BackColor = Color.PaleGreen
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "C" Then
                    e.CellStyle.BackColor = Color.FromArgb(255, 221, 221)
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "D" Then
                    e.CellStyle.BackColor = Color.SkyBlue
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "E" Then
                    e.CellStyle.BackColor = Color.Khaki
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "F" Then
                    e.CellStyle.BackColor = Color.DarkGray
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "G" Then
                    e.CellStyle.BackColor = Color.IndianRed
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "H" Then
                    e.CellStyle.BackColor = Color.FromArgb(249, 200, 125)
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "I" Then
                    e.CellStyle.BackColor = Color.Olive
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "J" Then
                    e.CellStyle.BackColor = Color.Sienna
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "K" Then
                    e.CellStyle.BackColor = Color.RoyalBlue
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "L" Then
                    e.CellStyle.BackColor = Color.DarkOrchid
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "M" Then
                    e.CellStyle.BackColor = Color.Red
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "N" Then
                    e.CellStyle.BackColor = Color.DarkOrange
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "O" Then
                    e.CellStyle.BackColor = Color.Plum
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "P" Then
                    e.CellStyle.BackColor = Color.Chartreuse
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "Q" Then
                    e.CellStyle.BackColor = Color.DeepPink
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "R" Then
                    e.CellStyle.BackColor = Color.Yellow
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "S" Then
                    e.CellStyle.BackColor = Color.Tan
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "T" Then
                    e.CellStyle.BackColor = Color.Crimson
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "U" Then
                    e.CellStyle.BackColor = Color.ForestGreen
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "V" Then
                    e.CellStyle.BackColor = Color.Indigo
                    e.CellStyle.ForeColor = Color.Black
                Else
                    e.CellStyle.BackColor = Color.White
                    e.CellStyle.ForeColor = Color.Black
                End If
            Catch ex As Exception
                ' Errors are reported per row as the grid fires the event, so a failing column
                ' lookup surfaces each time a row is drawn.
                MessageBox.Show(ex.Message, "Welnerio")
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' The two date fields are cleared before the panel is shown, so each opening starts empty.
    ''' </summary>
    Private Sub ToolStripButton1_Click_1(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Try
            TxtDesdeF.Text = ""
            TxtHastaF.Text = ""

            ' Centres the panel on the form. For a form 1000 wide and a panel 400 wide, X = 500 -
            ' 200 = 300. The / operator yields a Double that is converted to an integer
            ' coordinate.
            PanelCrear.Location = New System.Drawing.Point(Me.Width / 2 - PanelCrear.Width / 2, Me.Height / 2 - PanelCrear.Height / 2)
            PanelCrear.BringToFront()
            ' Toggling means a second click on the button hides the panel again.
            PanelCrear.Visible = Not PanelCrear.Visible

            TxtDesdeF.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub TxtDesdeF_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtDesdeF.KeyPress
        Try
            ' Key code 13 is Enter. It is marked handled so no character is inserted, and focus
            ' moves to the end-date field.
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                TxtHastaF.Focus()
            ElseIf e.KeyChar = "/" Then

            Else
                ' Every other key is rejected when compruebaNumero returns 0 for its code.
                If compruebaNumero(Asc(e.KeyChar)) = 0 Then
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' A blank field is accepted here and rejected later by BtnOkF_Click. Invalid text stays in the
    ''' box and focus returns to it. Exceptions in this handler are ignored without a message.
    ''' </summary>
    Private Sub TxtDesdeF_Leave(sender As Object, e As EventArgs) Handles TxtDesdeF.Leave
        Try
            If TxtDesdeF.Text <> "" Then
                If IsDate(TxtDesdeF.Text) Then
                    ' Rewrites the text in zero-padded day/month/year form, for example turning a
                    ' single-digit day into two digits.
                    TxtDesdeF.Text = Format(Date.Parse(TxtDesdeF.Text), "dd/MM/yyyy")
                    ' Keeps the drop-down picker in step with the typed date, so opening it shows
                    ' the same day.
                    DtpDesdeF.Value = Date.Parse(TxtDesdeF.Text)
                Else
                    MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                    TxtDesdeF.Focus()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TxtHastaF_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtHastaF.KeyPress
        Try
            ' Enter here moves focus to the OK button, so a second Enter confirms the panel.
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                BtnOkF.Focus()
            ElseIf e.KeyChar = "/" Then

            Else
                If compruebaNumero(Asc(e.KeyChar)) = 0 Then
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors TxtDesdeF_Leave for the end date and keeps DtpHastaF in step.
    ''' </summary>
    Private Sub TxtHastaF_Leave(sender As Object, e As EventArgs) Handles TxtHastaF.Leave
        Try
            If TxtHastaF.Text <> "" Then
                If IsDate(TxtHastaF.Text) Then
                    TxtHastaF.Text = Format(Date.Parse(TxtHastaF.Text), "dd/MM/yyyy")
                    DtpHastaF.Value = Date.Parse(TxtHastaF.Text)

                Else
                    MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                    TxtHastaF.Focus()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BtnCancelF_Click(sender As Object, e As EventArgs) Handles BtnCancelF.Click
        Try
            ' Hides the panel without clearing the fields; they are cleared the next time the
            ' toolbar button opens it.
            PanelCrear.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub DtpDesde_CloseUp(sender As Object, e As EventArgs) Handles DtpDesdeF.CloseUp
        Try
            ' Copies the picked date into the text box, because BtnOkF_Click reads the dates only
            ' from the text boxes.
            TxtDesdeF.Text = Format(Date.Parse(DtpDesdeF.Value), "dd/MM/yyyy")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub DtpHastaF_CloseUp(sender As Object, e As EventArgs) Handles DtpHastaF.CloseUp
        Try
            TxtHastaF.Text = Format(Date.Parse(DtpHastaF.Value), "dd/MM/yyyy")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the transfer. It first checks that both dates are filled, then asks for confirmation,
    ''' then reads invoices and writes one FacturasPDFClientesVarios row for each.
    ''' </summary>
    Private Sub BtnOkF_Click(sender As Object, e As EventArgs) Handles BtnOkF.Click
        Try
            If TxtDesdeF.Text.Trim = "" Then
                MessageBox.Show("Debe seleccionar una Fecha Inicial", "Welnerio")
                TxtDesdeF.Focus()
                Exit Sub
            End If
            If TxtHastaF.Text.Trim = "" Then
                MessageBox.Show("Debe seleccionar una Fecha Final", "Welnerio")
                TxtHastaF.Focus()
                Exit Sub
            End If


            ' Cancel leaves before any database work is done.
            If MessageBox.Show("¿Desea traspasar las facturas de E-mail?", "Welnerio", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            ' An invoice qualifies when its subscriber has ImpresionFactura 'E' or 'W',
            ' FacturaElectronicaOficial 'S', or a nonzero FacturaElectronicaManual. An invoice
            ' with no matching Abonados row gets nulls that fail all four tests, so it is excluded
            ' despite the left join.
            Dim scomando As New SqlClient.SqlCommand("SELECT TablaClientes.[cli-cif] as Nif,Facturas_cabecera.fac_numero as NumFactura,Facturas_cabecera.fac_fechama as Fecha,Facturas_cabecera.fac_cliente as Cliente,FActuras_Pie.fap_totalfactura as Importe,Abonados.ImpresionFactura from (Facturas_Cabecera left join TablaClientes on Facturas_cabecera.fac_empresa=TablaClientes.[cli-emp] and Facturas_cabecera.fac_cliente=TablaClientes.[cli-cli]) left join facturas_pie on Facturas_cabecera.fac_empresa=Facturas_pie.fap_empresa and Facturas_cabecera.fac_numero=Facturas_pie.fap_numero left join Abonados on Facturas_cabecera.fac_empresa=Abonados.empresa and Facturas_cabecera.fac_cliente=abonados.codabonado WHERE Facturas_cabecera.fac_EMPRESA=@empresa and Facturas_cabecera.fac_fechama between @desde and @hasta and (Abonados.ImpresionFactura='E' or Abonados.ImpresionFactura='W' or isnull(Abonados.FacturaElectronicaOficial,'')='S' or isnull(Abonados.FacturaElectronicaManual,0)<>0)  ", db)
            scomando.Parameters.AddWithValue("@empresa", CodigoEmpresa.Trim)
            ' The range is passed as date values rather than as text.
            scomando.Parameters.Add("@desde", SqlDbType.DateTime).Value = Date.Parse(TxtDesdeF.Text).Date
            scomando.Parameters.Add("@hasta", SqlDbType.DateTime).Value = Date.Parse(TxtHastaF.Text).Date
            Dim sAdaptador As New SqlDataAdapter(scomando)
            Dim sdatos As New DataTable
            ' Fill opens the connection when it is closed and closes it again afterwards.
            sAdaptador.Fill(sdatos)

            Dim scomandoB As SqlClient.SqlCommand
            Dim sAdaptadorB As SqlDataAdapter
            Dim sComBuilderB As SqlCommandBuilder
            Dim sdatosB As DataTable

            ' Each invoice is read and saved in its own round trip with no enclosing transaction.
            ' An error part way through stops the loop, but rows already saved stay written.
            For j = 0 To sdatos.Rows.Count - 1 Step 1
                scomandoB = New SqlClient.SqlCommand("Select * from FacturasPDFClientesVarios where empresa=@empresa and Factura=@factura", db)
                scomandoB.Parameters.AddWithValue("@empresa", CodigoEmpresa)
                scomandoB.Parameters.AddWithValue("@factura", sdatos.Rows(j).Item("NumFactura"))
                sAdaptadorB = New SqlDataAdapter(scomandoB)
                ' The command builder derives its UPDATE from the key columns returned by this
                ' select. If the table exposes no primary or unique key, GetUpdateCommand throws
                ' on the first invoice.
                sComBuilderB = New SqlCommandBuilder(sAdaptadorB)
                sAdaptadorB.UpdateCommand = sComBuilderB.GetUpdateCommand()
                sAdaptadorB.InsertCommand = sComBuilderB.GetInsertCommand()

                sdatosB = New DataTable
                sAdaptadorB.Fill(sdatosB)

                ' When no row exists for this company and invoice, a new row is added, so Update
                ' will insert it.
                If sdatosB.Rows.Count = 0 Then
                    Dim snewRow As DataRow = sdatosB.NewRow()
                    snewRow("Empresa") = CodigoEmpresa
                    snewRow("Factura") = sdatos.Rows(j).Item("NumFactura")
                    sdatosB.Rows.Add(snewRow)
                End If

                ' These assignments run for new and existing rows alike, so rerunning a range
                ' overwrites the date, client, amount and NIF with the invoice's current values.
                sdatosB.Rows(0).Item("FechaFactura") = sdatos.Rows(j).Item("Fecha")
                sdatosB.Rows(0).Item("Cliente") = sdatos.Rows(j).Item("Cliente")
                ' FechaGenerado receives today's date as formatted text, without the time.
                sdatosB.Rows(0).Item("FechaGenerado") = Format(Now, "dd/MM/yyyy")
                sdatosB.Rows(0).Item("GestorGenerado") = CodigoUsuario
                sdatosB.Rows(0).Item("TipoFactura") = "E"
                sdatosB.Rows(0).Item("Importe") = sdatos.Rows(j).Item("Importe")
                sdatosB.Rows(0).Item("nif") = sdatos.Rows(j).Item("nif")
                ' An existing nombrepdf is kept, and only a null one is replaced with an empty
                ' string, so PDF names survive a rerun.
                If sdatosB.Rows(0).Item("nombrepdf") Is DBNull.Value Then sdatosB.Rows(0).Item("nombrepdf") = ""
                ' Update sends an INSERT for an added row and an UPDATE for a modified existing
                ' one.
                sAdaptadorB.Update(sdatosB)
            Next

            ' MostrarDatos is reached only after every invoice has been saved; any exception skips
            ' it and shows the error instead.
            MostrarDatos()

            MessageBox.Show("Proceso Terminado", "Welnerio")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

#End Region

End Class

' Supports a form that manages per-client invoice PDF records. It builds SMTP clients from one of
' several groups of mail settings on the form, colours grid rows by a report-type letter, and runs
' a date-range panel that copies qualifying invoices into FacturasPDFClientesVarios. The SMTP
' builders return a configured SmtpClient and also copy the same settings into a transfer object
' passed by reference. The date panel is opened by ToolStripButton1, and its two text boxes are
' kept in step with their date pickers on leave and close-up. BtnOkF reads those text boxes, so
' they must hold parseable dates before it runs. Two small lookups read per-company settings from
' the empresa table and fall back to 0.
Imports System.Data.SqlClient
Imports Ionic.Zip
Imports WinSCP
Imports ClosedXML.Excel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Windows.Forms
Imports System.ComponentModel

Partial Public Class frmControlFactuTelsaNorVarios
    Inherits System.Windows.Forms.Form

#Region "FUNCIONES"

    ''' <summary>
    ''' Picks one of four groups of mail fields by TipoCliente: "A", "B" and "C" each have their own
    ''' text boxes, and any other value, including an empty string, uses the Mas group. A client is
    ''' built only when that group's port and user fields are both filled; otherwise Nothing is
    ''' returned with no message and objTransfer is left untouched. On success the host, port, SSL
    ''' flag and credential choice are also written into objTransfer, with Port and EnableSsl stored
    ''' as text, e.g. port 587 becomes "587" and a ticked SSL box becomes "True".
    ''' </summary>
    Private Function DameSMTP(TipoCliente As String, ByRef objTransfer As Datos.TransferenciaDTO) As System.Net.Mail.SmtpClient
        Dim smtp As System.Net.Mail.SmtpClient = Nothing
        Try
            If TipoCliente = "A" Then
                If txtPuertoSMTP.Text <> "" And txtUsuario.Text <> "" Then
                    'PARA EL CORREO A TRAVES DE API
                    smtp = New System.Net.Mail.SmtpClient
                    Dim myCredential As New System.Net.NetworkCredential(txtUsuario.Text, txtPassword.Text)
                    ' Default credentials are switched off so the explicit user/password pair is
                    ' what the server receives; objTransfer later records this False value as
                    ' well.
                    smtp.UseDefaultCredentials = False
                    smtp.Credentials = myCredential
                    smtp.Host() = txtSMTP.Text
                    ' A non-numeric port throws here; the Catch shows the message and Nothing
                    ' is returned.
                    smtp.Port = Integer.Parse(txtPuertoSMTP.Text)
                    smtp.EnableSsl = chkSSL.Checked
                    ' User and password are copied only when non-empty, so a blank password keeps
                    ' whatever objTransfer already held in passw.
                    If txtUsuario.Text <> "" Then
                        objTransfer.user = txtUsuario.Text
                    End If
                    If txtPassword.Text <> "" Then
                        objTransfer.passw = txtPassword.Text
                    End If

                    ' The transfer object takes its values back from the configured client rather
                    ' than from the text boxes, so it holds exactly what was parsed, e.g. a port
                    ' typed as "025" is stored as "25".
                    objTransfer.UseDefaultCredentials = smtp.UseDefaultCredentials
                    objTransfer.Host = smtp.Host
                    objTransfer.Port = CStr(smtp.Port)
                    objTransfer.EnableSsl = CStr(smtp.EnableSsl)
                End If
            ElseIf TipoCliente = "B" Then
                ' Same steps as group A, driven by the B fields.
                If txtPuertoSMTPB.Text <> "" And txtUsuarioB.Text <> "" Then
                    'PARA EL CORREO A TRAVES DE API
                    smtp = New System.Net.Mail.SmtpClient
                    Dim myCredential As New System.Net.NetworkCredential(txtUsuarioB.Text, txtPasswordB.Text)
                    smtp.UseDefaultCredentials = False
                    smtp.Credentials = myCredential
                    smtp.Host() = txtSMTPB.Text
                    smtp.Port = Integer.Parse(txtPuertoSMTPB.Text)
                    smtp.EnableSsl = chkSSLB.Checked
                    If txtUsuarioB.Text <> "" Then
                        objTransfer.user = txtUsuarioB.Text
                    End If
                    If txtPasswordB.Text <> "" Then
                        objTransfer.passw = txtPasswordB.Text
                    End If

                    objTransfer.UseDefaultCredentials = smtp.UseDefaultCredentials
                    objTransfer.Host = smtp.Host
                    objTransfer.Port = CStr(smtp.Port)
                    objTransfer.EnableSsl = CStr(smtp.EnableSsl)
                End If
            ElseIf TipoCliente = "C" Then
                ' Same steps as group A, driven by the C fields.
                If txtPuertoSMTPc.Text <> "" And txtUsuarioC.Text <> "" Then
                    'PARA EL CORREO A TRAVES DE API
                    smtp = New System.Net.Mail.SmtpClient
                    Dim myCredential As New System.Net.NetworkCredential(txtUsuarioC.Text, txtPasswordC.Text)
                    smtp.UseDefaultCredentials = False
                    smtp.Credentials = myCredential
                    smtp.Host() = txtSMTPc.Text
                    smtp.Port = Integer.Parse(txtPuertoSMTPc.Text)
                    smtp.EnableSsl = chkSSLc.Checked
                    If txtUsuarioC.Text <> "" Then
                        objTransfer.user = txtUsuarioC.Text
                    End If
                    If txtPasswordC.Text <> "" Then
                        objTransfer.passw = txtPasswordC.Text
                    End If

                    objTransfer.UseDefaultCredentials = smtp.UseDefaultCredentials
                    objTransfer.Host = smtp.Host
                    objTransfer.Port = CStr(smtp.Port)
                    objTransfer.EnableSsl = CStr(smtp.EnableSsl)
                End If
            Else
                ' Fallback for any other TipoCliente value, using the Mas fields with the same
                ' port-and-user requirement.
                If txtPuertoSMTPMas.Text <> "" And txtUsuarioMas.Text <> "" Then
                    'PARA EL CORREO A TRAVES DE API
                    smtp = New System.Net.Mail.SmtpClient
                    Dim myCredential As New System.Net.NetworkCredential(txtUsuarioMas.Text, txtPasswordMas.Text)
                    smtp.UseDefaultCredentials = False
                    smtp.Credentials = myCredential
                    smtp.Host() = txtSMTPMas.Text
                    smtp.Port = Integer.Parse(txtPuertoSMTPMas.Text)
                    smtp.EnableSsl = chkSSLMas.Checked
                    If txtUsuarioMas.Text <> "" Then
                        objTransfer.user = txtUsuarioMas.Text
                    End If
                    If txtPasswordMas.Text <> "" Then
                        objTransfer.passw = txtPasswordMas.Text
                    End If

                    objTransfer.UseDefaultCredentials = smtp.UseDefaultCredentials
                    objTransfer.Host = smtp.Host
                    objTransfer.Port = CStr(smtp.Port)
                    objTransfer.EnableSsl = CStr(smtp.EnableSsl)
                End If
            End If

        Catch ex As Exception
            ' objTransfer is written only after the port has been parsed, so a bad port leaves the
            ' transfer object unchanged while the partly built client is discarded.
            smtp = Nothing
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
        Return smtp
    End Function

    ''' <summary>
    ''' Builds a client from the single Indiv group of fields, whatever TipoCliente holds. Unlike
    ''' DameSMTP, only the port has to be filled, and user and password are copied into objTRansfer
    ''' unconditionally, so empty boxes overwrite earlier values with empty strings. Returns Nothing
    ''' when the port is blank or any step throws.
    ''' </summary>
    Private Function DameSMTPIndiv(TipoCliente As String, ByRef objTRansfer As Datos.TransferenciaDTO) As System.Net.Mail.SmtpClient
        Dim smtp As System.Net.Mail.SmtpClient = Nothing
        Try
            If txtPuertoSMTPIndiv.Text <> "" Then
                'PARA EL CORREO A TRAVES DE API
                smtp = New System.Net.Mail.SmtpClient
                Dim mycredential As New System.Net.NetworkCredential(txtUsuarioIndiv.Text, txtPasswordIndiv.Text)
                smtp.UseDefaultCredentials = False
                smtp.Credentials = mycredential
                smtp.Host() = txtSMTPIndiv.Text
                ' A non-numeric port throws here, before objTRansfer is touched, so the caller
                ' gets Nothing and an unchanged transfer object.
                smtp.Port = Integer.Parse(txtPuertoSMTPIndiv.Text)
                smtp.EnableSsl = chkSSLIndiv.Checked


                objTRansfer.user = txtUsuarioIndiv.Text
                objTRansfer.passw = txtPasswordIndiv.Text
                objTRansfer.UseDefaultCredentials = smtp.UseDefaultCredentials
                objTRansfer.Host = smtp.Host
                objTRansfer.Port = CStr(smtp.Port)
                objTRansfer.EnableSsl = CStr(smtp.EnableSsl)
            End If

        Catch ex As Exception
            smtp = Nothing
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
        Return smtp
    End Function

#End Region

    ''' <summary>
    ''' Runs for each row the grid fetches, reading that row's VariosTipoReport cell text. Each of
    ''' the letters B to V maps to its own fixed background colour; "A", blank or any other text
    ''' gets white. Comparisons are exact and case-sensitive, so "b" falls through to white. The
    ''' foreground is black in every branch.
    ''' </summary>
    Private Sub gridDatos_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles gridDatos.FetchRowStyle
        Try
            Try
                'Filtro para el color de fila
                If gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "B" Then
                    e.CellStyle.BackColor = Color.PaleGreen
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "C" Then
                    e.CellStyle.BackColor = Color.FromArgb(255, 221, 221)
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "D" Then
                    e.CellStyle.BackColor = Color.SkyBlue
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "E" Then
                    e.CellStyle.BackColor = Color.Khaki
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "F" Then
                    e.CellStyle.BackColor = Color.DarkGray
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "G" Then
                    e.CellStyle.BackColor = Color.IndianRed
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "H" Then
                    e.CellStyle.BackColor = Color.FromArgb(249, 200, 125)
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "I" Then
                    e.CellStyle.BackColor = Color.Olive
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "J" Then
                    e.CellStyle.BackColor = Color.Sienna
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "K" Then
                    e.CellStyle.BackColor = Color.RoyalBlue
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "L" Then
                    e.CellStyle.BackColor = Color.DarkOrchid
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "M" Then
                    e.CellStyle.BackColor = Color.Red
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "N" Then
                    e.CellStyle.BackColor = Color.DarkOrange
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "O" Then
                    e.CellStyle.BackColor = Color.Plum
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "P" Then
                    e.CellStyle.BackColor = Color.Chartreuse
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "Q" Then
                    e.CellStyle.BackColor = Color.DeepPink
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "R" Then
                    e.CellStyle.BackColor = Color.Yellow
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "S" Then
                    e.CellStyle.BackColor = Color.Tan
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "T" Then
                    e.CellStyle.BackColor = Color.Crimson
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "U" Then
                    e.CellStyle.BackColor = Color.ForestGreen
                    e.CellStyle.ForeColor = Color.Black
                ElseIf gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString() = "V" Then
                    e.CellStyle.BackColor = Color.Indigo
                    e.CellStyle.ForeColor = Color.Black
                Else
                    e.CellStyle.BackColor = Color.White
                    e.CellStyle.ForeColor = Color.Black
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Welnerio")
            End Try

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Opens or closes the date-range panel. Both date boxes are cleared first, then the panel is
    ''' centred and its visibility toggled, so a second click hides it again with empty fields.
    ''' </summary>
    Private Sub ToolStripButton1_Click_1(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Try
            TxtDesdeF.Text = ""
            TxtHastaF.Text = ""

            ' The / operator yields Doubles, which Point converts back to Integer; e.g. a form 800
            ' wide and a panel 300 wide give x = 400 - 150 = 250. Form Width and Height include
            ' the borders, so the centring is relative to the outer window.
            PanelCrear.Location = New Point(Width / 2 - (PanelCrear.Width / 2), Height / 2 - PanelCrear.Height / 2)
            PanelCrear.BringToFront()
            ' BringToFront runs before the toggle so the panel sits above the other controls when
            ' it becomes visible.
            PanelCrear.Visible = Not PanelCrear.Visible
            TxtDesdeF.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Enter (character code 13) is swallowed and moves focus to the end-date box. '/' is allowed
    ''' so dates can be typed, and any other key is kept only when Datos.compruebaNumero returns a
    ''' non-zero value for its code.
    ''' </summary>
    Private Sub TxtDesdeF_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtDesdeF.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                TxtHastaF.Focus()
                Exit Sub
            End If
            If e.KeyChar = "/" Then Exit Sub
            If Datos.compruebaNumero(Asc(e.KeyChar)) = 0 Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' On leaving the start box, a non-empty entry that IsDate accepts is parsed under the current
    ''' culture, rewritten as dd/MM/yyyy and pushed into DtpDesdeF so the text and picker agree. An
    ''' invalid entry shows a warning and takes focus back, while an empty one is left alone.
    ''' Exceptions are swallowed silently, e.g. a date outside the picker's MinDate/MaxDate, which
    ''' throws after the text has already been reformatted.
    ''' </summary>
    Private Sub TxtDesdeF_Leave(sender As Object, e As EventArgs) Handles TxtDesdeF.Leave
        Try
            If TxtDesdeF.Text <> "" Then
                If IsDate(TxtDesdeF.Text) Then
                    Dim fecha As Date = DateTime.Parse(TxtDesdeF.Text)
                    TxtDesdeF.Text = Format(fecha, "dd/MM/yyyy")
                    DtpDesdeF.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                    TxtDesdeF.Focus()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same key filtering as the start box, but Enter moves focus to the OK button.
    ''' </summary>
    Private Sub TxtHastaF_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtHastaF.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                BtnOkF.Focus()
                Exit Sub
            End If
            If e.KeyChar = "/" Then Exit Sub
            If Datos.compruebaNumero(Asc(e.KeyChar)) = 0 Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors TxtDesdeF_Leave for the end date, keeping DtpHastaF in step.
    ''' </summary>
    Private Sub TxtHastaF_Leave(sender As Object, e As EventArgs) Handles TxtHastaF.Leave
        Try
            If TxtHastaF.Text <> "" Then
                If IsDate(TxtHastaF.Text) Then
                    Dim fecha As Date = DateTime.Parse(TxtHastaF.Text)
                    TxtHastaF.Text = Format(fecha, "dd/MM/yyyy")
                    DtpHastaF.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                    TxtHastaF.Focus()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only hides the panel. The typed dates are kept until ToolStripButton1 clears them on the
    ''' next open.
    ''' </summary>
    Private Sub BtnCancelF_Click(sender As Object, e As EventArgs) Handles BtnCancelF.Click
        Try
            PanelCrear.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' When the start picker closes, its value is written back to the text box as dd/MM/yyyy, the
    ''' reverse of TxtDesdeF_Leave. The Date value is turned into text and parsed again under the
    ''' current culture before formatting.
    ''' </summary>
    Private Sub DtpDesde_CloseUp(sender As Object, e As EventArgs) Handles DtpDesdeF.CloseUp
        Try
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
    ''' Requires both date boxes and asks for confirmation. It then selects the company's invoices
    ''' dated within the range (BETWEEN includes both ends) whose subscriber prints by 'E' or 'W' or
    ''' is flagged for official or manual electronic invoicing. For each invoice it inserts or
    ''' updates one row in FacturasPDFClientesVarios, keyed by company and invoice number, then
    ''' calls MostrarDatos and reports completion.
    ''' </summary>
    Private Sub BtnOkF_Click(sender As Object, e As EventArgs) Handles BtnOkF.Click
        Try

            If TxtDesdeF.Text.Trim = "" Then
                MessageBox.Show("Debe seleccionar una Fecha Inicial", "Welnerio")
                TxtDesdeF.Focus()
                Exit Sub
            Else
                If TxtHastaF.Text.Trim = "" Then
                    MessageBox.Show("Debe seleccionar una Fecha Final", "Welnerio")
                    TxtHastaF.Focus()
                    Exit Sub
                Else


                    ' Cancel stops the handler before any database work is done.
                    If MessageBox.Show("¿Desea traspasar las facturas de E-mail?", "Welnerio", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then
                        Exit Sub
                    End If
                    Dim cmd1 As SqlCommand

                    Dim data1 As SqlDataAdapter
                    Dim sqlBuilder1 As SqlCommandBuilder
                    Dim dt1 As DataTable
                    Dim dr1 As DataRow

                    ' Client and footer rows are left-joined, so Nif or Importe may come back as
                    ' DBNull and be copied as such. An invoice with no matching Abonados row fails
                    ' every OR test, because each test is false on null, so it is excluded.
                    Dim cmd As New SqlCommand("SELECT TablaClientes.[cli-cif] as Nif,Facturas_cabecera.fac_numero as NumFactura,Facturas_cabecera.fac_fechama as Fecha,Facturas_cabecera.fac_cliente as Cliente,FActuras_Pie.fap_totalfactura as Importe,Abonados.ImpresionFactura from (Facturas_Cabecera left join TablaClientes on Facturas_cabecera.fac_empresa=TablaClientes.[cli-emp] and Facturas_cabecera.fac_cliente=TablaClientes.[cli-cli]) left join facturas_pie on Facturas_cabecera.fac_empresa=Facturas_pie.fap_empresa and Facturas_cabecera.fac_numero=Facturas_pie.fap_numero left join Abonados on Facturas_cabecera.fac_empresa=Abonados.empresa and Facturas_cabecera.fac_cliente=abonados.codabonado WHERE Facturas_cabecera.fac_EMPRESA=@empresa and Facturas_cabecera.fac_fechama between @desde and @hasta and (Abonados.ImpresionFactura='E' or Abonados.ImpresionFactura='W' or isnull(Abonados.FacturaElectronicaOficial,'')='S' or isnull(Abonados.FacturaElectronicaManual,0)<>0)  ", Datos.db)
                    cmd.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa.Trim)
                    ' The text is parsed again and .Date drops any time part. If fac_fechama
                    ' carries a time, entries later than midnight on the last day fall outside the
                    ' range.
                    cmd.Parameters.AddWithValue("@desde", Date.Parse(TxtDesdeF.Text).Date)
                    cmd.Parameters.AddWithValue("@hasta", Date.Parse(TxtHastaF.Text).Date)
                    Dim data As New SqlDataAdapter(cmd)
                    Dim dt As New DataTable
                    data.Fill(dt)
                    ' Each invoice is saved by its own Update call with no enclosing transaction
                    ' here. An error partway through leaves earlier invoices written and later
                    ' ones untouched, and the Catch shows the message without calling
                    ' MostrarDatos.
                    For i = 0 To dt.Rows.Count - 1

                        cmd1 = New SqlCommand("Select * from FacturasPDFClientesVarios where empresa=@empresa and Factura=@factura", Datos.db)
                        cmd1.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
                        cmd1.Parameters.AddWithValue("@factura", dt.Rows(i)("NumFactura"))

                        data1 = New SqlDataAdapter(cmd1)
                        ' SqlCommandBuilder derives the UPDATE and INSERT from the SELECT *. That
                        ' needs the table to expose a primary key or unique column; without one,
                        ' GetUpdateCommand throws and the run stops at the first invoice.
                        sqlBuilder1 = New SqlCommandBuilder(data1)
                        data1.UpdateCommand = sqlBuilder1.GetUpdateCommand
                        data1.InsertCommand = sqlBuilder1.GetInsertCommand
                        dt1 = New DataTable
                        data1.Fill(dt1)
                        ' A new row gets only its key fields here. The assignments below apply to
                        ' both new and existing rows, so re-running a range refreshes date,
                        ' client, amount, NIF and generator data on rows already present.
                        If dt1.Rows.Count = 0 Then
                            dr1 = dt1.NewRow
                            dr1("Empresa") = Datos.CodigoEmpresa
                            dr1("Factura") = dt.Rows(i)("NumFactura")
                            dt1.Rows.Add(dr1)
                        End If
                        dt1.Rows(0)("FechaFactura") = dt.Rows(i)("Fecha")
                        dt1.Rows(0)("Cliente") = dt.Rows(i)("Cliente")
                        ' The generation date is stored as dd/MM/yyyy text of the current day,
                        ' with no time.
                        dt1.Rows(0)("FechaGenerado") = Format(Now, "dd/MM/yyyy")
                        dt1.Rows(0)("GestorGenerado") = Datos.CodigoUsuario
                        dt1.Rows(0)("TipoFactura") = "E"
                        dt1.Rows(0)("Importe") = dt.Rows(i)("Importe")
                        ' The query alias is Nif; looking up "nif" still finds it because
                        ' DataTable column lookup falls back to a case-insensitive match.
                        dt1.Rows(0)("nif") = dt.Rows(i)("nif")
                        ' An existing PDF name is kept. Only a null one is replaced, with an empty
                        ' string, so the column always holds text after this run.
                        If dt1.Rows(0)("nombrepdf") Is DBNull.Value Then
                            dt1.Rows(0)("nombrepdf") = ""
                        End If
                        ' Update sends an INSERT for a newly added row and an UPDATE for a fetched
                        ' row that was changed, based on each row's RowState.
                        data1.Update(dt1)
                    Next
                    MostrarDatos()
                    MessageBox.Show("Proceso Terminado", "Welnerio")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the current company's DosReport setting from the empresa table, returning 0 when there
    ''' is no row or the value is null. Errors go to the handler, which shows the message and
    ''' resumes at the following statement. A failed Fill therefore leaves an empty table, and the
    ''' function returns 0.
    ''' </summary>
    Function DosReport() As Long
        On Error GoTo ErrorHandler
        Dim dt1N As New DataTable
        Dim cmd1N As New SqlCommand("Select DosReport from empresa where codigoempresa=@empresa", Datos.db)
        cmd1N.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
        Dim data1N As New SqlDataAdapter(cmd1N)
        data1N.Fill(dt1N)
        If dt1N.Rows.Count <> 0 Then
            If Not dt1N.Rows(0)("DosReport") Is DBNull.Value Then
                ' Assigning to the function name sets the return value, and the stored value is
                ' converted to Long implicitly.
                DosReport = dt1N.Rows(0)("DosReport")
            Else
                DosReport = 0
            End If
        Else
            DosReport = 0
        End If
        ' Return leaves the function here, so the normal path never falls into the error handler
        ' below it.
        Return DosReport
ErrorHandler:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Same lookup for the VariosTipoReport column, with the same 0 fallbacks and On Error handling
    ''' as DosReport.
    ''' </summary>
    Function VariosTipoReport() As Long
        On Error GoTo ErrorHandler
        Dim dt1N As New DataTable
        Dim cmd1N As New SqlCommand("Select VariosTipoReport from empresa where codigoempresa=@empresa", Datos.db)
        cmd1N.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
        Dim data1N As New SqlDataAdapter(cmd1N)
        data1N.Fill(dt1N)
        If dt1N.Rows.Count <> 0 Then
            If Not dt1N.Rows(0)("VariosTipoReport") Is DBNull.Value Then
                VariosTipoReport = dt1N.Rows(0)("VariosTipoReport")
            Else
                VariosTipoReport = 0
            End If
        Else
            VariosTipoReport = 0
        End If
        Return VariosTipoReport
ErrorHandler:
        MsgBox(Err.Description)
        Resume Next
    End Function
End Class

' Reads company settings from the empresa table, builds SMTP clients from the account panels, and
' handles the form's mail-panel, grid-colour, attachment and export events. Each settings function
' queries one column of the empresa row for the form's CodigoEmpresa over the shared db connection
' and falls back to 0 when there is no row, a null value or an error. DameSMTP picks an account
' panel by client type letter and DameSMTPIndiv uses the individual panel. Both fill the
' TransferenciaDTO passed ByRef with the same host, port, SSL and credential values they put on
' the client. Grid rows are coloured by the same B to V letters that DameSMTP groups into
' accounts.
Imports System.Data.SqlClient
Imports WinSCP
Imports System.Net.Mail
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Net
Imports SybeVio
Imports Newtonsoft.Json
Imports APIVerifactu
Imports System.Xml.Serialization
Imports System.Data
Imports System.Security.Cryptography

Partial Public Class frmControlFactuWeb
    Inherits Form

    ''' <summary>
    ''' Returns the DosReport column of the current company's row. A missing row or a null value
    ''' gives 0. The value is converted implicitly to Long, so a non-numeric value raises an error,
    ''' which the handler below turns into 0.
    ''' </summary>
    Function DosReport() As Long
        ' On any error the handler sets 0, shows the message and resumes at the statement after
        ' the failing one. For example, if Fill fails, execution continues at the row check, finds
        ' no rows and returns 0.
        On Error GoTo ErrHandler

        Dim Tabla As New DataTable
        Dim consulta As String = "Select DosReport from empresa where codigoempresa=@CodigoEmpresa"
        Dim MiComando As New SqlCommand(consulta, db)
        MiComando.Parameters.AddWithValue("@CodigoEmpresa", CodigoEmpresa)
        Dim MiAdaptador As New SqlDataAdapter(MiComando)
        MiAdaptador.Fill(Tabla)
        If Tabla.Rows.Count <> 0 Then
            If Tabla.Rows(0)("DosReport") IsNot DBNull.Value Then
                DosReport = Tabla.Rows(0)("DosReport")
            Else
                DosReport = (0)
            End If
        Else
            DosReport = 0 ' opcional, por si no hay filas
        End If
        Exit Function
ErrHandler:
        DosReport = 0
        MsgBox(Err.Description)
        ' Resume Next returns to the statement after the error, so the function still reaches Exit
        ' Function, and the 0 set by the handler is kept unless a later line assigns a value.
        Resume Next
    End Function
    ''' <summary>
    ''' Same lookup and fallback pattern as DosReport, reading VariosTipoReport and returning it as
    ''' Long.
    ''' </summary>
    Function VariosTipoReport() As Long
        On Error GoTo ErrHandler

        Dim Tabla As New DataTable
        Dim consulta As String = "Select VariosTipoReport from empresa where codigoempresa=@CodigoEmpresa"
        Dim MiComando As New SqlCommand(consulta, db)
        MiComando.Parameters.AddWithValue("@CodigoEmpresa", CodigoEmpresa)
        Dim MiAdaptador As New SqlDataAdapter(MiComando)
        MiAdaptador.Fill(Tabla)
        If Tabla.Rows.Count <> 0 Then
            If Tabla.Rows(0)("VariosTipoReport") IsNot DBNull.Value Then
                VariosTipoReport = Tabla.Rows(0)("VariosTipoReport")
            Else
                VariosTipoReport = (0)
            End If
        Else
            VariosTipoReport = 0 ' opcional, por si no hay filas
        End If
        Exit Function
ErrHandler:
        VariosTipoReport = 0
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Same lookup and fallback pattern as DosReport, reading the DNIPDF column. The result is
    ''' Long, so DNIPDF must hold something convertible to a number, or the handler returns 0.
    ''' </summary>
    Function NombreNIFparaPDF() As Long
        On Error GoTo ErrHandler

        Dim Tabla As New DataTable
        Dim consulta As String = "Select DNIPDF from empresa where codigoempresa=@CodigoEmpresa"
        Dim MiComando As New SqlCommand(consulta, db)
        MiComando.Parameters.AddWithValue("@CodigoEmpresa", CodigoEmpresa)
        Dim MiAdaptador As New SqlDataAdapter(MiComando)
        MiAdaptador.Fill(Tabla)
        If Tabla.Rows.Count <> 0 Then
            If Tabla.Rows(0)("DNIPDF") IsNot DBNull.Value Then
                NombreNIFparaPDF = Tabla.Rows(0)("DNIPDF")
            Else
                NombreNIFparaPDF = (0)
            End If
        Else
            NombreNIFparaPDF = 0 ' opcional, por si no hay filas
        End If
        Exit Function
ErrHandler:
        NombreNIFparaPDF = 0
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Same lookup and fallback pattern as DosReport, reading TresReport.
    ''' </summary>
    Function TresReport() As Long
        On Error GoTo ErrHandler

        Dim Tabla As New DataTable
        Dim consulta As String = "Select TresReport from empresa where codigoempresa=@CodigoEmpresa"
        Dim MiComando As New SqlCommand(consulta, db)
        MiComando.Parameters.AddWithValue("@CodigoEmpresa", CodigoEmpresa)
        Dim MiAdaptador As New SqlDataAdapter(MiComando)
        MiAdaptador.Fill(Tabla)
        If Tabla.Rows.Count <> 0 Then
            If Tabla.Rows(0)("TresReport") IsNot DBNull.Value Then
                TresReport = Tabla.Rows(0)("TresReport")
            Else
                TresReport = (0)
            End If
        Else
            TresReport = 0 ' opcional, por si no hay filas
        End If
        Exit Function
ErrHandler:
        TresReport = 0
        MsgBox(Err.Description)
        Resume Next
    End Function
#Region "Envio de EMAILS"
    ''' <summary>
    ''' Builds an SmtpClient from the panel that matches the client type: A, B and C each have their
    ''' own panel, and D through V share the "Mas" panel. It returns Nothing for any other letter,
    ''' or when that panel's port or user box is empty, so callers must check for Nothing before
    ''' sending.
    ''' </summary>
    Private Function DameSMTP(ByVal TipoCliente As String, ByRef objTransfer As TransferenciaDTO) As SmtpClient
        Dim SmtpEmail As SmtpClient = Nothing
        Try

            If TipoCliente = "A" Then
                ' Both the port and the user must be filled. And is not short-circuiting, but both
                ' sides are plain text comparisons, so evaluating both has no side effect.
                If txtPuertoSMTP.Text <> "" And txtUsuario.Text <> "" Then
                    SmtpEmail = New SmtpClient

                    Dim NetCredential As New NetworkCredential(txtUsuario.Text, txtPassword.Text)
                    SmtpEmail.UseDefaultCredentials = False
                    SmtpEmail.Credentials = NetCredential
                    SmtpEmail.Host = txtSMTP.Text
                    ' Integer.Parse throws on a non-numeric or empty-after-trim port, such as
                    ' "25a". The Catch then returns Nothing. Because this comes before the DTO
                    ' writes, objTransfer is left untouched in that case.
                    SmtpEmail.Port = Integer.Parse(txtPuertoSMTP.Text)
                    SmtpEmail.EnableSsl = chkSSL.Checked
                    ' The user and password are copied only when non-empty, so a blank password
                    ' box keeps whatever passw the DTO already held. The user is always non-empty
                    ' here because of the check above.
                    If txtUsuario.Text <> "" Then objTransfer.user = txtUsuario.Text
                    If txtPassword.Text <> "" Then objTransfer.passw = txtPassword.Text
                    ' UseDefaultCredentials is always False at this point, so the DTO records that
                    ' explicit credentials are used.
                    objTransfer.UseDefaultCredentials = SmtpEmail.UseDefaultCredentials
                    objTransfer.Host = SmtpEmail.Host
                    objTransfer.Port = SmtpEmail.Port
                    objTransfer.EnableSsl = SmtpEmail.EnableSsl

                End If
            ElseIf TipoCliente = "B" Then
                If txtPuertoSMTPB.Text <> "" And txtUsuarioB.Text <> "" Then
                    SmtpEmail = New SmtpClient

                    Dim NetCredential As New NetworkCredential(txtUsuarioB.Text, txtPasswordB.Text)
                    SmtpEmail.UseDefaultCredentials = False
                    SmtpEmail.Credentials = NetCredential
                    SmtpEmail.Host = txtSMTPB.Text
                    SmtpEmail.Port = Integer.Parse(txtPuertoSMTPB.Text)
                    SmtpEmail.EnableSsl = chkSSLB.Checked
                    If txtUsuarioB.Text <> "" Then objTransfer.user = txtUsuarioB.Text
                    If txtPasswordB.Text <> "" Then objTransfer.passw = txtPasswordB.Text
                    objTransfer.UseDefaultCredentials = SmtpEmail.UseDefaultCredentials
                    objTransfer.Host = SmtpEmail.Host
                    objTransfer.Port = SmtpEmail.Port
                    objTransfer.EnableSsl = SmtpEmail.EnableSsl

                End If
            ElseIf TipoCliente = "C" Then
                If txtPuertoSMTPc.Text <> "" And txtUsuarioC.Text <> "" Then
                    SmtpEmail = New SmtpClient

                    Dim NetCredential As New NetworkCredential(txtUsuarioC.Text, txtPasswordC.Text)
                    SmtpEmail.UseDefaultCredentials = False
                    SmtpEmail.Credentials = NetCredential
                    SmtpEmail.Host = txtSMTPc.Text
                    SmtpEmail.Port = Integer.Parse(txtPuertoSMTPc.Text)
                    SmtpEmail.EnableSsl = chkSSLc.Checked

                    If txtUsuarioC.Text <> "" Then objTransfer.user = txtUsuarioC.Text
                    If txtPasswordC.Text <> "" Then objTransfer.passw = txtPasswordC.Text
                    objTransfer.UseDefaultCredentials = SmtpEmail.UseDefaultCredentials
                    objTransfer.Host = SmtpEmail.Host
                    objTransfer.Port = SmtpEmail.Port
                    objTransfer.EnableSsl = SmtpEmail.EnableSsl

                End If
            ElseIf TipoCliente = "D" Or TipoCliente = "E" Or TipoCliente = "F" Or TipoCliente = "G" Or TipoCliente = "H" Or TipoCliente = "I" Or TipoCliente = "J" Or TipoCliente = "K" Or TipoCliente = "L" Or TipoCliente = "M" Or TipoCliente = "N" Or TipoCliente = "O" Or TipoCliente = "P" Or TipoCliente = "Q" Or TipoCliente = "R" Or TipoCliente = "S" Or TipoCliente = "T" Or TipoCliente = "U" Or TipoCliente = "V" Then
                If txtPuertoSMTPMas.Text <> "" And txtUsuarioMas.Text <> "" Then
                    SmtpEmail = New SmtpClient

                    Dim NetCredential As New NetworkCredential(txtUsuarioMas.Text, txtPasswordMas.Text)
                    SmtpEmail.UseDefaultCredentials = False
                    SmtpEmail.Credentials = NetCredential
                    SmtpEmail.Host = txtSMTPMas.Text
                    SmtpEmail.Port = Integer.Parse(txtPuertoSMTPMas.Text)
                    SmtpEmail.EnableSsl = chkSSLMas.Checked

                    If txtUsuarioMas.Text <> "" Then objTransfer.user = txtUsuarioMas.Text
                    If txtPasswordMas.Text <> "" Then objTransfer.passw = txtPasswordMas.Text
                    objTransfer.UseDefaultCredentials = SmtpEmail.UseDefaultCredentials
                    objTransfer.Host = SmtpEmail.Host
                    objTransfer.Port = SmtpEmail.Port
                    objTransfer.EnableSsl = SmtpEmail.EnableSsl

                End If
            End If
        Catch ex As Exception
            ' Any exception discards the client, even one already created, so the caller sees the
            ' same Nothing as for a missing configuration.
            SmtpEmail = Nothing
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
        Return SmtpEmail
    End Function

    ''' <summary>
    ''' Builds the client from the individual-send panel. TipoCliente is not consulted; only the
    ''' port box has to be filled. Unlike DameSMTP, an empty user is accepted.
    ''' </summary>
    Private Function DameSMTPIndiv(ByVal TipoCliente As String, ByRef objTRansfer As TransferenciaDTO) As SmtpClient
        Dim SmtpEmail As SmtpClient = Nothing
        Try
            If txtPuertoSMTPIndiv.Text <> "" Then
                SmtpEmail = New SmtpClient

                Dim NetCredential As New NetworkCredential(txtUsuarioIndiv.Text, txtPasswordIndiv.Text)
                SmtpEmail.UseDefaultCredentials = False
                SmtpEmail.Credentials = NetCredential
                SmtpEmail.Host = txtSMTPIndiv.Text
                SmtpEmail.Port = Integer.Parse(txtPuertoSMTPIndiv.Text)
                SmtpEmail.EnableSsl = chkSSLIndiv.Checked

                ' The user and password are copied unconditionally, so empty boxes overwrite any
                ' earlier values in the DTO with empty strings.
                objTRansfer.user = txtUsuarioIndiv.Text
                objTRansfer.passw = txtPasswordIndiv.Text
                objTRansfer.UseDefaultCredentials = SmtpEmail.UseDefaultCredentials
                objTRansfer.Host = SmtpEmail.Host
                objTRansfer.Port = SmtpEmail.Port
                objTRansfer.EnableSsl = SmtpEmail.EnableSsl

            End If
        Catch ex As Exception
            SmtpEmail = Nothing
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
        Return SmtpEmail
    End Function

    Private Sub btnConfigMailB_Click(sender As Object, e As EventArgs) Handles btnConfigMailB.Click
        ' Centres the panel on the form. The / operator yields Double values, which are converted
        ' to Integer for the Point. For example, a form 1000 wide with a panel 400 wide gives x =
        ' 500 - 200 = 300.
        PanelCuentaCorreoB.Location = New Point((Me.Width / 2) - (PanelCuentaCorreoB.Width / 2), (Me.Height / 2) - (PanelCuentaCorreoB.Height / 2))
        PanelCuentaCorreoB.BringToFront()
        ' Toggles visibility, so a second click on the same button hides the panel again without
        ' saving.
        PanelCuentaCorreoB.Visible = Not PanelCuentaCorreoB.Visible

    End Sub

    ''' <summary>
    ''' Hides the B panel without calling GuardarDatosEmailB, so edits are not saved by this path.
    ''' </summary>
    Private Sub btnCancelMAilB_Click(sender As Object, e As EventArgs) Handles btnCancelMAilB.Click
        PanelCuentaCorreoB.Visible = False

    End Sub

    ''' <summary>
    ''' The panel is hidden only after GuardarDatosEmailB returns normally. If the save throws, the
    ''' message is shown and the panel stays open for correction.
    ''' </summary>
    Private Sub btnOKMailB_Click(sender As Object, e As EventArgs) Handles btnOKMailB.Click
        Try
            GuardarDatosEmailB()
            PanelCuentaCorreoB.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same save-then-hide order as the B account, using GuardarDatosEmailC.
    ''' </summary>
    Private Sub btnGuardarEmailC_Click(sender As Object, e As EventArgs) Handles btnGuardarEmailC.Click
        Try
            GuardarDatosEmailC()
            PanelCuentaCorreoC.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub btnCancelEmailC_Click(sender As Object, e As EventArgs) Handles btnCancelEmailC.Click
        PanelCuentaCorreoC.Visible = False

    End Sub

    ''' <summary>
    ''' Centres and toggles the C account panel the same way as the B panel.
    ''' </summary>
    Private Sub btnConfigMailC_Click(sender As Object, e As EventArgs) Handles btnConfigMailC.Click
        PanelCuentaCorreoC.Location = New Point((Me.Width / 2) - (PanelCuentaCorreoC.Width / 2), (Me.Height / 2) - (PanelCuentaCorreoC.Height / 2))
        PanelCuentaCorreoC.BringToFront()
        PanelCuentaCorreoC.Visible = Not PanelCuentaCorreoC.Visible
    End Sub

#End Region

#Region "Grid y Leyenda"


    ''' <summary>
    ''' Called by the grid for a row, and colours it from the text of that row's VariosTipoReport
    ''' cell. Each letter from B to V has its own back colour. Anything else, including A or an
    ''' empty cell, falls to white, and the fore colour is black in every case.
    ''' </summary>
    Private Sub gridDatos_FetchRowStyle(sender As Object, e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles gridDatos.FetchRowStyle
        Try
            ' The cell text is read again in each ElseIf, so a row with "V" is compared against
            ' every letter from B to V before it matches.
            If Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "B" Then
                e.CellStyle.BackColor = Color.PaleGreen
                e.CellStyle.ForeColor = Color.Black

            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "C" Then
                e.CellStyle.BackColor = Color.FromArgb(255, 221, 221)
                e.CellStyle.ForeColor = Color.Black

            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "D" Then
                e.CellStyle.BackColor = Color.SkyBlue
                e.CellStyle.ForeColor = Color.Black
            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "E" Then
                e.CellStyle.BackColor = Color.Khaki
                e.CellStyle.ForeColor = Color.Black
            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "F" Then
                e.CellStyle.BackColor = Color.DarkGray
                e.CellStyle.ForeColor = Color.Black
            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "G" Then
                e.CellStyle.BackColor = Color.IndianRed
                e.CellStyle.ForeColor = Color.Black
            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "H" Then
                e.CellStyle.BackColor = Color.FromArgb(249, 200, 125)
                e.CellStyle.ForeColor = Color.Black
            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "I" Then
                e.CellStyle.BackColor = Color.Olive
                e.CellStyle.ForeColor = Color.Black
            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "J" Then
                e.CellStyle.BackColor = Color.Sienna
                e.CellStyle.ForeColor = Color.Black
            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "K" Then
                e.CellStyle.BackColor = Color.RoyalBlue
                e.CellStyle.ForeColor = Color.Black
            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "L" Then
                e.CellStyle.BackColor = Color.DarkOrchid
                e.CellStyle.ForeColor = Color.Black
            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "M" Then
                e.CellStyle.BackColor = Color.Red
                e.CellStyle.ForeColor = Color.Black
            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "N" Then
                e.CellStyle.BackColor = Color.DarkOrange
                e.CellStyle.ForeColor = Color.Black
            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "O" Then
                e.CellStyle.BackColor = Color.Plum
                e.CellStyle.ForeColor = Color.Black
            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "P" Then
                e.CellStyle.BackColor = Color.Chartreuse
                e.CellStyle.ForeColor = Color.Black
            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "Q" Then
                e.CellStyle.BackColor = Color.DeepPink
                e.CellStyle.ForeColor = Color.Black
            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "R" Then
                e.CellStyle.BackColor = Color.Yellow
                e.CellStyle.ForeColor = Color.Black
            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "S" Then
                e.CellStyle.BackColor = Color.Tan
                e.CellStyle.ForeColor = Color.Black
            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "T" Then
                e.CellStyle.BackColor = Color.Crimson
                e.CellStyle.ForeColor = Color.Black
            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "U" Then
                e.CellStyle.BackColor = Color.ForestGreen
                e.CellStyle.ForeColor = Color.Black
            ElseIf Me.gridDatos.Columns("VariosTipoReport").CellText(e.Row).ToString = "V" Then
                e.CellStyle.BackColor = Color.Indigo
                e.CellStyle.ForeColor = Color.Black
            Else
                e.CellStyle.BackColor = Color.White
                e.CellStyle.ForeColor = Color.Black

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the colour legend panel and raises it above the other panels, so it is not hidden
    ''' behind an open account panel.
    ''' </summary>
    Private Sub btnInfoColores_Click(sender As Object, e As EventArgs) Handles btnInfoColores.Click
        PanelInfoColores.Visible = Not PanelInfoColores.Visible
        PanelInfoColores.BringToFront()
    End Sub

    ''' <summary>
    ''' Lets the user pick one extra file to attach. AdjuntoExtra records whether one was chosen.
    ''' </summary>
    Private Sub btnAdjuntar_Click(sender As Object, e As EventArgs) Handles btnAdjuntar.Click
        Try
            Select Case Examinador.ShowDialog
                Case Windows.Forms.DialogResult.OK
                    lblFicheroAdjuntar.Text = Examinador.FileName
                    AdjuntoExtra = True
                ' Cancel also clears any attachment chosen earlier, so cancelling the dialog means
                ' "no extra attachment" rather than "keep the previous one".
                Case Windows.Forms.DialogResult.Cancel
                    lblFicheroAdjuntar.Text = "Sin Archivos Adjuntos"
                    AdjuntoExtra = False
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub filtroTodas_CheckedChanged(sender As Object, e As EventArgs) Handles filtroTodas.CheckedChanged
    End Sub

    Private Sub filtroEnviadas_CheckedChanged(sender As Object, e As EventArgs) Handles filtroEnviadas.CheckedChanged
    End Sub
    ''' <summary>
    ''' Exports the grid's data source to an .xlsx file under AppPath(True). The name carries a
    ''' timestamp in yyyyMMdd_HHmmss format, so exports made in different seconds get different
    ''' files.
    ''' </summary>
    Private Sub btnExcel_Click(sender As Object, e As EventArgs) Handles btnExcel.Click
        Try
            ExcelDataTable(gridDatos.DataSource, AppPath(True) & "ListadoEmailFacturas_" & Format(Date.Parse(Now), "yyyyMMdd_HHmmss") & ".xlsx", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same save-then-hide order as the other accounts, using GuardarDatosEmailMas for the account
    ''' shared by types D to V.
    ''' </summary>
    Private Sub btnOKMailMas_Click(sender As Object, e As EventArgs) Handles btnOKMailMas.Click
        Try
            GuardarDatosEmailMas()
            PanelCuentaCorreoMas.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub btnCancelMAilMas_Click(sender As Object, e As EventArgs) Handles btnCancelMAilMas.Click
        PanelCuentaCorreoMas.Visible = False
    End Sub

    ''' <summary>
    ''' Centres and toggles the shared D to V account panel the same way as the B panel.
    ''' </summary>
    Private Sub btnConfigMailMas_Click(sender As Object, e As EventArgs) Handles btnConfigMailMas.Click
        PanelCuentaCorreoMas.Location = New Point((Me.Width / 2) - (PanelCuentaCorreoMas.Width / 2), (Me.Height / 2) - (PanelCuentaCorreoMas.Height / 2))
        PanelCuentaCorreoMas.BringToFront()
        PanelCuentaCorreoMas.Visible = Not PanelCuentaCorreoMas.Visible

    End Sub

    Private Sub FiltroError_CheckedChanged(sender As Object, e As EventArgs) Handles FiltroError.CheckedChanged
    End Sub

    ''' <summary>
    ''' The data is reloaded on Click rather than CheckedChanged, so MostrarDatos runs whenever the
    ''' error filter is clicked.
    ''' </summary>
    Private Sub FiltroError_Click(sender As Object, e As EventArgs) Handles FiltroError.Click
        MostrarDatos()
    End Sub

    ''' <summary>
    ''' Returns the oficio column for the form's CodigoEmpresa, with "R1-" as the default. The query
    ''' uses the CodigoEmpresa member for its filter, not the Empresa argument.
    ''' </summary>
    Private Function CodigoEmpR1(Empresa) As String
        On Error GoTo ErrHandler
        Dim Miconsulta As New SqlCommand("select oficio from empresa where CodigoEmpresa = @CodigoEmpresa", db)
        Miconsulta.Parameters.AddWithValue("@CodigoEmpresa", CodigoEmpresa)
        Dim miadaptador As New SqlDataAdapter(Miconsulta)
        Dim Tabla As DataTable = New DataTable

        miadaptador.Fill(Tabla)
        ' The default is set before the row check, so a missing row, a null oficio or a failed
        ' Fill (resumed by the handler) all return "R1-". A non-null oficio replaces the default
        ' entirely rather than being appended to it.
        CodigoEmpR1 = "R1" & "-"
        If Tabla.Rows.Count <> 0 Then
            If Not IsDBNull(Tabla.Rows(0)("oficio")) Then
                CodigoEmpR1 = Tabla.Rows(0)("oficio")
            End If
        End If
        Exit Function
ErrHandler:
        ' The handler shows the message and resumes at the next statement, so the function still
        ' returns whatever value was assigned last.
        MsgBox(Err.Description)
        Resume Next
    End Function

#End Region

#Region "Envio Mas de 10 individualmente"
    ''' <summary>
    ''' Centres and toggles the individual-send account panel in the same way as the other account
    ''' panels.
    ''' </summary>
    Private Sub btnConfigMailIndiv_Click(sender As Object, e As EventArgs) Handles btnConfigMailIndiv.Click
        PanelCuentaCorreoIndiv.Location = New Point((Me.Width / 2) - (PanelCuentaCorreoIndiv.Width / 2), (Me.Height / 2) - (PanelCuentaCorreoIndiv.Height / 2))
        PanelCuentaCorreoIndiv.BringToFront()
        PanelCuentaCorreoIndiv.Visible = Not PanelCuentaCorreoIndiv.Visible
    End Sub

    Private Sub btnCancelMAilIndiv_Click(sender As Object, e As EventArgs) Handles btnCancelMAilIndiv.Click
        PanelCuentaCorreoIndiv.Visible = False
    End Sub


    ''' <summary>
    ''' A report type must be chosen before saving. Without one, the message is shown and the panel
    ''' stays open, and GuardarDatosEmailIndiv is not called.
    ''' </summary>
    Private Sub btnOKMailIndiv_Click(sender As Object, e As EventArgs) Handles btnOKMailIndiv.Click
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
    ''' CargarDatosEmailIndiv runs before MostrarDatosEmailIndiv, so the display step always follows
    ''' the load for the newly selected report type.
    ''' </summary>
    Private Sub cbTipo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTipo.SelectedIndexChanged
        CargarDatosEmailIndiv()
        MostrarDatosEmailIndiv()
    End Sub

#End Region

End Class

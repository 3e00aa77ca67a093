' Two pop-up panels configure outgoing mail accounts: one for bulk sending and one for individual
' sending per report type. Each Config button centers its panel on the form and toggles it. Cancel
' hides the panel, and OK saves the settings and then hides it. Changing the report type reloads
' and redisplays the stored settings for the individual panel. Saving copies the text boxes into
' the first row of a data table and sends that row back through a data adapter.
Partial Public Class frmControlFactuWebVarios
    Inherits System.Windows.Forms.Form

    Private Sub btnConfigMailMas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfigMailMas.Click


        ' The panel is centered on the form's outer size. The "/" results are Doubles that are
        ' converted to Integer for Point, so halves round to even. For example, 800/2 - 301/2 =
        ' 249.5 becomes 250.
        Me.PanelCuentaCorreoMas.Location = New Point((Me.Width / 2) - (PanelCuentaCorreoMas.Width / 2), (Me.Height / 2) - (PanelCuentaCorreoMas.Height / 2))

        ' The panel is raised before toggling so that when it appears it is not hidden behind
        ' other controls. A second click on the same button hides it again.
        PanelCuentaCorreoMas.BringToFront()
        PanelCuentaCorreoMas.Visible = Not PanelCuentaCorreoMas.Visible


    End Sub

    Private Sub btnOKMailMas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOKMailMas.Click
        Try
            ' If the save throws, the hide line is skipped and the panel stays open with the
            ' user's input.
            GuardarDatosEmailMas()
            Me.PanelCuentaCorreoMas.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub btnCancelMAilMas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelMAilMas.Click
        Me.PanelCuentaCorreoMas.Visible = False
    End Sub

    Private Sub btnCancelMAilIndiv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelMAilIndiv.Click
        Me.PanelCuentaCorreoIndiv.Visible = False
    End Sub

    Private Sub btnConfigMailIndiv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfigMailIndiv.Click
        Me.PanelCuentaCorreoIndiv.Location = New Point((Me.Width / 2) - (PanelCuentaCorreoIndiv.Width / 2), (Me.Height / 2) - (PanelCuentaCorreoIndiv.Height / 2))

        PanelCuentaCorreoIndiv.BringToFront()
        PanelCuentaCorreoIndiv.Visible = Not PanelCuentaCorreoIndiv.Visible
    End Sub

    Private Sub cbTipo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTipo.SelectedIndexChanged
        ' Loading must come before displaying, so that the fields show the settings of the newly
        ' selected type.
        CargarDatosEmailIndiv()
        MostrarDatosEmailIndiv()
    End Sub

    Private Sub btnOKMailIndiv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOKMailIndiv.Click
        Try
            ' This stops a save with no type chosen, which would otherwise fall through the Select
            ' and be stored under the default "A".
            If Me.cbTipo.Text = "" Then
                MessageBox.Show("Debe seleccionar Tipo de Report")
                Exit Sub
            End If

            ' Save errors are rethrown by GuardarDatosEmailIndiv and shown below, so the panel
            ' stays visible after a failed save.
            GuardarDatosEmailIndiv()
            Me.PanelCuentaCorreoIndiv.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub GuardarDatosEmailIndiv()
        Try
            Dim drNew As DataRow
            Dim strTipo As String
            ' Only Rows(0) is ever written. An empty table gets one new row tagged with the
            ' company code, so the assignments below always have a row to target.
            If dtDatosEmailIndiv.Rows.Count = 0 Then
                drNew = dtDatosEmailIndiv.NewRow
                drNew("Empresa") = Datos.CodigoEmpresa
                dtDatosEmailIndiv.Rows.Add(drNew)
            End If

            ' The default covers a SelectedIndex outside 0 to 21. Otherwise the letter follows the
            ' list position, so index 3 gives "D" and index 21 gives "V".
            strTipo = "A"
            Select Case cbTipo.SelectedIndex
                Case 0
                    strTipo = "A"
                Case 1
                    strTipo = "B"
                Case 2
                    strTipo = "C"
                Case 3
                    strTipo = "D"
                Case 4
                    strTipo = "E"
                Case 5
                    strTipo = "F"
                Case 6
                    strTipo = "G"
                Case 7
                    strTipo = "H"
                Case 8
                    strTipo = "I"
                Case 9
                    strTipo = "J"
                Case 10
                    strTipo = "K"
                Case 11
                    strTipo = "L"
                Case 12
                    strTipo = "M"
                Case 13
                    strTipo = "N"
                Case 14
                    strTipo = "O"
                Case 15
                    strTipo = "P"
                Case 16
                    strTipo = "Q"
                Case 17
                    strTipo = "R"
                Case 18
                    strTipo = "S"
                Case 19
                    strTipo = "T"
                Case 20
                    strTipo = "U"
                Case 21
                    strTipo = "V"


            End Select
            dtDatosEmailIndiv.Rows(0)("Tipo") = strTipo
            dtDatosEmailIndiv.Rows(0)("NombreMostrar") = Me.txtNombreMostrarIndiv.Text
            dtDatosEmailIndiv.Rows(0)("DireccionEmail") = Me.txtDireccionIndiv.Text
            dtDatosEmailIndiv.Rows(0)("Usuario") = Me.txtUsuarioIndiv.Text
            dtDatosEmailIndiv.Rows(0)("Password") = Me.txtPasswordIndiv.Text
            dtDatosEmailIndiv.Rows(0)("SMTP") = Me.txtSMTPIndiv.Text
            ' With a blank port, the column keeps its previous value, or stays unset on a freshly
            ' added row.
            If Me.txtPuertoSMTPIndiv.Text <> "" Then
                dtDatosEmailIndiv.Rows(0)("Puerto") = Me.txtPuertoSMTPIndiv.Text
            End If
            ' SSL is stored as the integer 1 or 0, not as a Boolean.
            dtDatosEmailIndiv.Rows(0)("SSL") = IIf(Me.chkSSLIndiv.Checked, 1, 0)
            dtDatosEmailIndiv.Rows(0)("Asunto") = Me.txtAsuntoIndiv.Text
            dtDatosEmailIndiv.Rows(0)("CCO") = Me.txtCCOIndiv.Text
            dtDatosEmailIndiv.Rows(0)("Firma") = Me.txtFirmaIndiv.Text
            ' The adapter writes the added or modified row back using its configured insert or
            ' update command.
            daDatosEmailIndiv.Update(dtDatosEmailIndiv)
        Catch ex As Exception
            ' A bare Throw keeps the original exception and stack trace for the caller.
            Throw
        End Try
    End Sub


End Class

' Lets the user look up one cash-desk payment row by receipt number and payment date, then either
' change its payment date and amounts or delete it. The lookup key comes from txtNumeroRecibo and
' txtFechaCobro. MostrarDatos fills the read-only fields on the left from the matching row and
' clears the edit fields. Guardar_Click then runs an UPDATE or a DELETE through the shared
' connection db, depending on rbModificar. The KeyPress, LostFocus and CloseUp handlers move focus
' along the fields on Enter, keep each date text box in step with its picker, and reformat dates
' and amounts so the later Parse calls receive text they accept.
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.SqlClient

Public Class frmModifCobrosCaja

    Dim dtBuscar As DataTable
    Dim cmdBuscar As SqlCommand
    Dim daBuscar As SqlDataAdapter

    ''' <summary>
    ''' Rebuilt on every call to MostrarDatos; dtDatos holds the rows that matched the company,
    ''' receipt number and date of the last lookup.
    ''' </summary>
    Dim cmdDatos As SqlCommand
    Dim daDatos As SqlDataAdapter
    Dim cbDatos As SqlCommandBuilder
    Dim dtDatos As DataTable

#Region "Funciones"
    ''' <summary>
    ''' Builds the lookup from txtNumeroRecibo and txtFechaCobro, so non-numeric or non-date text
    ''' makes Parse throw; the message box below reports it. When several rows match, only the first
    ''' is shown.
    ''' </summary>
    Private Sub MostrarDatos()
        Try
            cmdDatos = New SqlCommand("SELECT * FROM COBROSCAJA WHERE EMPRESA=@EMPRESA AND NUMERORECIBO=@NUMERORECIBO AND FECHAPAGO=@FECHAPAGO", db)
            cmdDatos.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            cmdDatos.Parameters.Add("@NUMERORECIBO", SqlDbType.Int).Value = Integer.Parse(txtNumeroRecibo.Text)
            cmdDatos.Parameters.Add("@FECHAPAGO", SqlDbType.DateTime).Value = DateTime.Parse(txtFechaCobro.Text)

            ' GetUpdateCommand needs the SELECT to return a primary key or unique column,
            ' otherwise it throws and the lookup stops before Fill.
            daDatos = New SqlDataAdapter(cmdDatos)
            cbDatos = New SqlCommandBuilder(daDatos)
            daDatos.UpdateCommand = cbDatos.GetUpdateCommand
            daDatos.InsertCommand = cbDatos.GetInsertCommand
            dtDatos = New DataTable

            ' Fill opens the connection when it is closed and closes it again afterwards, so db
            ' may be closed once this returns.
            daDatos.Fill(dtDatos)

            ' With no match, every display and edit field is cleared, but the key fields keep
            ' their text so the user can correct them and search again.
            If dtDatos.Rows.Count = 0 Then
                Call LimpiarCampos()
            Else


                ' A DBNull customer turns into an empty string here, and the branch below then
                ' shows a blank name without querying ABONADOS.
                txtCodAbonado.Text = dtDatos.Rows(0).Item("Cliente").ToString
                If txtCodAbonado.Text.Trim = "" Then
                    txtNombreAbonado.Text = ""
                Else
                    ' ISNULL turns a null name into an empty string. If no customer row exists,
                    ' ExecuteScalar returns Nothing and the name is left empty.
                    Dim cmd As New SqlCommand("SELECT ISNULL(NOMBREABONADO,'') AS NOMBRE FROM ABONADOS WHERE EMPRESA=@EMPRESA AND CODABONADO=@CODABONADO", db)
                    cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    cmd.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = Integer.Parse(txtCodAbonado.Text)

                    ' ExecuteScalar, unlike Fill, needs an already open connection.
                    If db.State <> ConnectionState.Open Then
                        db.Open()
                    End If

                    txtNombreAbonado.Text = Convert.ToString(cmd.ExecuteScalar)
                End If
                txtNumeroFactura.Text = dtDatos.Rows(0).Item("NumeroFactura").ToString

                ' Each nullable column is checked against DBNull first, because parsing DBNull
                ' would throw and abort the rest of the display.
                If dtDatos.Rows(0).Item("FechaFactura") Is DBNull.Value Then
                    txtFecha.Text = ""
                Else

                    txtFecha.Text = Format(DateTime.Parse(dtDatos.Rows(0).Item("FechaFactura")), "dd/MM/yyyy")
                End If

                If dtDatos.Rows(0).Item("ImporteFactura") Is DBNull.Value Then
                    txtImporteFactura.Text = ""
                Else

                    ' Grouping and decimal separators follow the current culture, so 1234.5 shows
                    ' as "1,234.50" under an English culture.
                    txtImporteFactura.Text = Format(Double.Parse(dtDatos.Rows(0).Item("ImporteFactura")), "###,##0.00")
                End If
                If dtDatos.Rows(0).Item("HoraPago") Is DBNull.Value Then
                    txtFechaPago.Text = ""
                Else
                    txtFechaPago.Text = Format(DateTime.Parse(dtDatos.Rows(0).Item("HoraPago")), "dd/MM/yyyy")


                End If
                If dtDatos.Rows(0).Item("ImportePago") Is DBNull.Value Then
                    txtImporteCobrado.Text = ""
                Else
                    txtImporteCobrado.Text = Format(Double.Parse(dtDatos.Rows(0).Item("ImportePago")), "###,##0.00")
                End If
                If dtDatos.Rows(0).Item("CobroGastos") Is DBNull.Value Then
                    txtImporteGastos.Text = ""
                Else
                    txtImporteGastos.Text = Format(Double.Parse(dtDatos.Rows(0).Item("CobroGastos")), "###,##0.00")
                End If

                ' The edit fields start empty on each load, so a save only succeeds after the user
                ' types all three new values. Focus goes to the new payment date.
                txtFechaPagoGuardar.Text = ""

                txtImporteCobradoGuardar.Text = ""
                txtImporteGastosGuardar.Text = ""
                txtFechaPagoGuardar.Focus()


            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Resets every display and edit field and sets the edit date picker to the current time. The
    ''' receipt number and lookup date are left as they are.
    ''' </summary>
    Private Sub LimpiarCampos()
        Try


            txtCodAbonado.Text = ""
            txtNombreAbonado.Text = ""
            txtNumeroFactura.Text = ""
            txtFecha.Text = ""
            txtImporteFactura.Text = ""
            txtFechaPago.Text = ""
            txtImporteCobrado.Text = ""
            txtImporteGastos.Text = ""
            txtFechaPagoGuardar.Text = ""
            dtpFechaPagoGuardar.Value = Now()
            txtImporteCobradoGuardar.Text = ""
            txtImporteGastosGuardar.Text = ""
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Reloads the record from the database and throws away anything typed in the edit fields.
    ''' There is no check for empty keys here, so empty key text reaches MostrarDatos and its parse
    ''' error is shown.
    ''' </summary>
    Private Sub Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancelar.Click
        Try
            Call MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' rbModificar chooses between updating and deleting the record named by the key fields.
    ''' Deleting asks for confirmation first.
    ''' </summary>
    Private Sub Guardar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Guardar.Click
        Try
            If rbModificar.Checked = True Then
                ' The row is identified by FECHAPAGO, as in the lookup and the delete. All three
                ' edit fields must hold parseable values; an empty one makes Parse throw before
                ' anything is written.
                Dim cmdGuardar As New SqlCommand("UPDATE COBROSCAJA SET FECHAPAGO=@FECHAPAGO, IMPORTECOBRADO=@IMPORTECOBRADO, IMPORTEGASTOS=@IMPORTEGASTOS WHERE EMPRESA=@EMPRESA AND NUMERORECIBO=@NUMERORECIBO AND FECHAPAGO=@FECHACOBRO", db)
                cmdGuardar.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                cmdGuardar.Parameters.Add("@NUMERORECIBO", SqlDbType.Int).Value = Integer.Parse(txtNumeroRecibo.Text)
                cmdGuardar.Parameters.Add("@FECHACOBRO", SqlDbType.DateTime).Value = DateTime.Parse(txtFechaCobro.Text)
                ' The edit texts were formatted with group separators on LostFocus. Double.Parse
                ' accepts thousands separators by default, so "1,234.50" parses back to 1234.5
                ' under the same culture.
                cmdGuardar.Parameters.Add("@FECHAPAGO", SqlDbType.DateTime).Value = DateTime.Parse(txtFechaPagoGuardar.Text)
                cmdGuardar.Parameters.Add("@IMPORTECOBRADO", SqlDbType.Float).Value = Double.Parse(txtImporteCobradoGuardar.Text)
                cmdGuardar.Parameters.Add("@IMPORTEGASTOS", SqlDbType.Float).Value = Double.Parse(txtImporteGastosGuardar.Text)


                If db.State <> ConnectionState.Open Then
                    db.Open()
                End If

                cmdGuardar.ExecuteNonQuery()


                ' Reload so the left column shows what was stored. The row now carries the new
                ' date, so the lookup follows it.
                txtFechaCobro.Text = txtFechaPagoGuardar.Text
                Call MostrarDatos()
            Else
                ' Any answer other than Yes returns before a command is built, leaving the row
                ' untouched.
                If MessageBox.Show("¿Seguro que desea eliminar el registro?", "Welnerio", MessageBoxButtons.YesNo) <> System.Windows.Forms.DialogResult.Yes Then Exit Sub
                Dim cmdBorrar As New SqlCommand("DELETE FROM COBROSCAJA WHERE EMPRESA=@EMPRESA AND NUMERORECIBO=@NUMERORECIBO AND FECHAPAGO=@FECHAPAGO", db)
                cmdBorrar.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                cmdBorrar.Parameters.Add("@NUMERORECIBO", SqlDbType.Int).Value = Integer.Parse(txtNumeroRecibo.Text)
                cmdBorrar.Parameters.Add("@FECHAPAGO", SqlDbType.DateTime).Value = DateTime.Parse(txtFechaCobro.Text)


                If db.State <> ConnectionState.Open Then
                    db.Open()
                End If

                ' The DELETE removes every row matching the three key values, and afterwards the
                ' fields are cleared.
                cmdBorrar.ExecuteNonQuery()

                Call LimpiarCampos()
            End If


        Catch ex As Exception

            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Accepts only the digits 0–9, plus Tab and Backspace, in the receipt number. Enter moves to
    ''' the date field and selects its text, so typing replaces the old date.
    ''' </summary>
    Private Sub txtNumeroRecibo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumeroRecibo.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then 'ENTER
                e.Handled = True
                Call txtFechaCobro.Focus()
                txtFechaCobro.SelectionStart = 0
                txtFechaCobro.SelectionLength = txtFechaCobro.Text.Length

            ElseIf Asc(e.KeyChar) = 9 OrElse Asc(e.KeyChar) = 8 Then 'TABULADOR / RETROCESO
            ElseIf Asc(e.KeyChar) < 48 OrElse Asc(e.KeyChar) > 57 Then  'SOLO NUMEROS
                e.Handled = True
            End If
        Catch ex As Exception

            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Enter moves focus to btnMostrarRegistro. Leaving the field raises LostFocus, which
    ''' normalises the date before the lookup runs.
    ''' </summary>
    Private Sub txtFechaCobro_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaCobro.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then 'ENTER
                e.Handled = True
                Call btnMostrarRegistro.Focus()
            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Rewrites a valid date as dd/MM/yyyy and copies it to the picker. An invalid one pulls focus
    ''' back with its text selected. IsDate and Parse use the current culture, and an empty field is
    ''' allowed.
    ''' </summary>
    Private Sub txtFechaCobro_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFechaCobro.LostFocus
        Try


            If txtFechaCobro.Text <> "" Then
                If IsDate(txtFechaCobro.Text) Then
                    Dim fecha As Date = DateTime.Parse(txtFechaCobro.Text)
                    txtFechaCobro.Text = Format(fecha, "dd/MM/yyyy")
                    dtpFechaCobro.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    Call txtFechaCobro.Focus()
                    txtFechaCobro.SelectionStart = 0
                    txtFechaCobro.SelectionLength = txtFechaCobro.Text.Length
                End If
            End If




        Catch ex As Exception

            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Copies the date picked in the calendar into the text box in the same dd/MM/yyyy form that
    ''' LostFocus produces.
    ''' </summary>
    Private Sub dtpFechaCobro_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaCobro.CloseUp
        Try
            txtFechaCobro.Text = Format(DateTime.Parse(dtpFechaCobro.Value), "dd/MM/yyyy")
            btnMostrarRegistro.Focus()
        Catch ex As Exception

            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing while either key field is blank, which avoids the parse error MostrarDatos
    ''' would raise.
    ''' </summary>
    Private Sub btnMostrarRegistro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMostrarRegistro.Click
        Try
            If txtNumeroRecibo.Text.Trim = "" OrElse txtFechaCobro.Text.Trim = "" Then Exit Sub
            Call MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus through the edit fields in a chain: date, then amount collected, then
    ''' expenses, then the save button.
    ''' </summary>
    Private Sub txtFechaPagoGuardar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaPagoGuardar.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then 'ENTER
                e.Handled = True
                Call txtImporteCobradoGuardar.Focus()

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Works like the lookup-date handler, but for the new payment date that Guardar_Click writes.
    ''' </summary>
    Private Sub txtFechaPagoGuardar_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFechaPagoGuardar.LostFocus
        Try
            If txtFechaPagoGuardar.Text <> "" Then
                If IsDate(txtFechaPagoGuardar.Text) Then
                    Dim fecha As Date = DateTime.Parse(txtFechaPagoGuardar.Text)
                    txtFechaPagoGuardar.Text = Format(fecha, "dd/MM/yyyy")
                    dtpFechaPagoGuardar.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    Call txtFechaPagoGuardar.Focus()
                    txtFechaPagoGuardar.SelectionStart = 0
                    txtFechaPagoGuardar.SelectionLength = txtFechaPagoGuardar.Text.Length
                End If
            End If



        Catch ex As Exception

            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtImporteCobradoGuardar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtImporteCobradoGuardar.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then 'ENTER
                e.Handled = True
                Call txtImporteGastosGuardar.Focus()

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Gives focus to the toolbar and selects Guardar, so the keyboard ends on the save action
    ''' after the last edit field.
    ''' </summary>
    Private Sub txtImporteGastosGuardar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtImporteGastosGuardar.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then 'ENTER
                e.Handled = True
                Call ToolBar.Focus()
                Call Guardar.Select()

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' A numeric entry is rewritten with two decimals and group separators, for example 1234.5
    ''' becomes "1,234.50" under an English culture. Any other text brings focus back with the text
    ''' selected.
    ''' </summary>
    Private Sub txtImporteCobradoGuardar_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtImporteCobradoGuardar.LostFocus
        Try


            If txtImporteCobradoGuardar.Text <> "" Then
                If IsNumeric(txtImporteCobradoGuardar.Text) Then
                    txtImporteCobradoGuardar.Text = Format(Double.Parse(txtImporteCobradoGuardar.Text), "###,##0.00")
                Else
                    MessageBox.Show("Introduzca una importe válido", "Welnerio")
                    Call txtImporteCobradoGuardar.Focus()
                    txtImporteCobradoGuardar.SelectionStart = 0
                    txtImporteCobradoGuardar.SelectionLength = txtImporteCobradoGuardar.Text.Length
                End If
            End If




        Catch ex As Exception

            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same check and formatting as the amount collected, applied to the expenses amount.
    ''' </summary>
    Private Sub txtImporteGastosGuardar_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtImporteGastosGuardar.LostFocus
        Try


            If txtImporteGastosGuardar.Text <> "" Then
                If IsNumeric(txtImporteGastosGuardar.Text) Then
                    txtImporteGastosGuardar.Text = Format(Double.Parse(txtImporteGastosGuardar.Text), "###,##0.00")
                Else
                    MessageBox.Show("Introduzca una importe válido", "Welnerio")
                    Call txtImporteGastosGuardar.Focus()
                    txtImporteGastosGuardar.SelectionStart = 0
                    txtImporteGastosGuardar.SelectionLength = txtImporteGastosGuardar.Text.Length
                End If
            End If




        Catch ex As Exception

            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Copies the picked date into the text box and moves on to the amount collected, selecting its
    ''' text.
    ''' </summary>
    Private Sub dtpFechaPagoGuardar_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaPagoGuardar.CloseUp
        Try
            txtFechaPagoGuardar.Text = Format(DateTime.Parse(dtpFechaPagoGuardar.Value), "dd/MM/yyyy")
            Call txtImporteCobradoGuardar.Focus()
            txtImporteCobradoGuardar.SelectionStart = 0
            txtImporteCobradoGuardar.SelectionLength = txtImporteCobradoGuardar.Text.Length

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Closes the form without saving edits that are still pending.
    ''' </summary>
    Private Sub Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salir.Click
        Try

            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class

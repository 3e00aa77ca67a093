' Loads the LogCCH table into a grid once and then narrows it in memory through a DataView row
' filter built from the date, action, distributor and data-type inputs. Each later filter change
' only rewrites dvDatos.RowFilter and runs no further query. Dates can be typed or picked: typed
' text is rewritten as dd/MM/yyyy and copied into the pickers, and a picked date is copied back
' into the text. Enter moves focus along the inputs to the filter button, and leaving either date
' box reapplies the filter.
Imports System.Data.SqlClient

Public Class frmVisuLogCurvas

    Private dvDatos As DataView 'aqui guardamos la vista datos

    Private Sub frmVisuLogCurvas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            CargarDatosLog()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub CargarDatosLog()
        Try
            ' The whole table is read here, and all later filtering works on this in-memory copy
            ' through dvDatos.
            Dim cmdDatos As New SqlCommand("SELECT * FROM LogCCH", db)
            Dim daDatos As New SqlDataAdapter(cmdDatos)
            Dim dtDatos As New DataTable()
            daDatos.Fill(dtDatos)
            dvDatos = New DataView(dtDatos)
            ' The grid is bound to the view rather than the table, so a new RowFilter shows in the
            ' grid at once.
            gridDatos.SetDataBinding(dvDatos, "", True)

            Dim cmdDistr As New SqlCommand("SELECT * FROM EmpresasDistribuidoras", db)
            Dim daDistr As New SqlDataAdapter(cmdDistr)
            Dim dtDistr As New DataTable()
            daDistr.Fill(dtDistr)
            Dim EmpresasDistr As New List(Of String)
            ' The leading empty entry lets the user choose no distributor, which Filtrar treats as
            ' no distributor condition.
            EmpresasDistr.Add("")
            For Each rowEmpresa In dtDistr.Rows
                ' Only the Codigo column is listed. Filtrar puts the chosen code into the
                ' expression without quotes.
                EmpresasDistr.Add(rowEmpresa("Codigo").ToString())
            Next
            cbDistribuidora.DataSource = EmpresasDistr

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")

        End Try

    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Me.Close()
    End Sub

    Private Sub txtFechaDesde_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaDesde.KeyPress
        Try
            ' Character 13 is Enter. The handlers below form a chain: Desde, Hasta, action,
            ' distributor, data type, then the filter button.
            If Asc(e.KeyChar) = 13 Then
                ' Marking the key handled keeps the Enter character out of the text box.
                e.Handled = True
                txtFechaHasta.Focus()
                ' Selecting the existing text lets the next typed date replace it.
                txtFechaHasta.SelectionStart = 0
                txtFechaHasta.SelectionLength = txtFechaHasta.Text.Length
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    Private Sub txtFechaHasta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaHasta.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                ' Moving focus away fires txtFechaHasta_LostFocus, which reapplies the filter.
                cbAccion.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub cbAccion_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbAccion.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                cbDistribuidora.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub cbDistribuidora_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbDistribuidora.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                cbTipoDato.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub cbTipoDato_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbTipoDato.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                btnFiltrar.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub btnFiltrar_Click(sender As Object, e As EventArgs) Handles btnFiltrar.Click
        Try
            Filtrar()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    Private Sub Filtrar()
        Try
            ' Filtrar also runs from the dates' lost-focus handlers, so dvDatos may be unset if the
            ' load failed.
            If dvDatos Is Nothing Then
                Exit Sub
            End If

            ' The company condition is always present, so each optional clause that follows starts
            ' with "and".
            Dim sWhere As String = "Empresa=" & CodigoEmpresa & " "
            ' The times widen the range to whole days, from 00:00 of the first day to 00:00 of the
            ' day after the last, which is left out.
            If txtFechaDesde.Text <> "" Then sWhere = sWhere & "and Fecha >= '" & txtFechaDesde.Text & " 00:00' "
            ' For example, if the last day is the final day of a month, the bound becomes the
            ' first of the next month at 00:00, so rows at any time on that last day pass.
            If txtFechaHasta.Text <> "" Then sWhere = sWhere & "and Fecha < '" & Format(DateTime.Parse(txtFechaHasta.Text).AddDays(1), "dd/MM/yyyy") & " 00:00' "
            If cbAccion.Text <> "" Then
                Dim LetraAccion As String = ""
                ' Text that matches no case leaves LetraAccion empty, and like '%%' then matches
                ' any Accion that is not null. The spelling without the accent is accepted as
                ' well.
                Select Case cbAccion.Text
                    Case "Conexión"
                        LetraAccion = "C"
                    Case "Descarga"
                        LetraAccion = "D"
                    Case "Importación", "Importacion"
                        LetraAccion = "I"
                End Select
                sWhere = sWhere & "and Accion like '%" & LetraAccion & "%' "
            End If
            ' The code is inserted without quotes, so it is compared as a literal.
            If cbDistribuidora.Text <> "" Then sWhere = sWhere & "and Distribuidora = " & cbDistribuidora.Text & " "

            If cbTipoDato.Text <> "" Then
                Dim tipoDato As String = ""
                ' As with the action, unknown text leaves tipoDato empty and the clause matches
                ' any value.
                Select Case cbTipoDato.Text
                    Case "Facturable"
                        tipoDato = "FACT"
                    Case "Validada"
                        tipoDato = "VAL"
                End Select

                sWhere = sWhere & "and TipoDato like '%" & tipoDato & "%' "
            End If

            dvDatos.RowFilter = sWhere
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtFechaDesde_LostFocus(sender As Object, e As EventArgs) Handles txtFechaDesde.LostFocus
        Try
            If txtFechaDesde.Text <> "" Then
                If IsDate(txtFechaDesde.Text) Then
                    Dim fecha As Date = DateTime.Parse(txtFechaDesde.Text)
                    ' The date is rewritten in dd/MM/yyyy, the format Filtrar puts into the Fecha
                    ' comparison.
                    txtFechaDesde.Text = Format(fecha, "dd/MM/yyyy")
                    dtpFechaDesde.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                End If
            Else
                ' An empty box drops the date condition. The picker cannot be blank, so it is set
                ' to the current moment instead.
                dtpFechaDesde.Value = Now()
            End If
            ' This runs on every focus loss, whether or not the date changed.
            Filtrar()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtFechaHasta_LostFocus(sender As Object, e As EventArgs) Handles txtFechaHasta.LostFocus
        Try
            If txtFechaHasta.Text <> "" Then
                If IsDate(txtFechaHasta.Text) Then
                    Dim fecha As Date = DateTime.Parse(txtFechaHasta.Text)
                    ' The date is normalised in the same way as the start date, because Filtrar
                    ' parses this text and adds a day to it.
                    txtFechaHasta.Text = Format(fecha, "dd/MM/yyyy")
                    dtpFechaHasta.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                End If
            Else
                dtpFechaHasta.Value = Now()
            End If
            ' This runs on every focus loss, so tabbing through the box also refilters.
            Filtrar()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub dtpFechaDesde_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaDesde.CloseUp
        Try
            ' The picked date is only copied into the text here. Filtering happens through
            ' Filtrar, either when the date box loses focus or when the button is pressed.
            txtFechaDesde.Text = Format(dtpFechaDesde.Value, "dd/MM/yyyy")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub dtpFechaHasta_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaHasta.CloseUp
        Try
            ' This only copies the date into the text box. The end-of-day widening happens later,
            ' in Filtrar.
            txtFechaHasta.Text = Format(dtpFechaHasta.Value, "dd/MM/yyyy")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class

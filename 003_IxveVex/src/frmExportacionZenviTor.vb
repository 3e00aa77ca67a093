' Lets the user pick a date range and exports the current company's rows from RECIBOGRAFICO within
' that range to an XML file. Each date text box is checked and normalized when it loses focus and
' kept in step with its date picker. Pressing Enter moves focus from the start date to the end
' date and then to the export button. The export runs a parameterized query on the shared
' connection db, fills a DataTable and writes it next to AppPath(True) under a file name stamped
' with the current time.
Imports System.Data.SqlClient

Public Class frmExportacionZenviTor
    Private Sub btnSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalir.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            Exit Sub
        End Try
    End Sub
    Private Sub txtDesdeFecha_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDesdeFecha.KeyPress
        ' Character 13 is Enter; marking it handled stops the key from being processed further
        ' before focus moves on.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            txtHastaFecha.Focus()
        End If
    End Sub
    Private Sub txtHastaFecha_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtHastaFecha.KeyPress
        ' Enter here jumps to the export button, so typing two dates and pressing Enter three
        ' times starts the export.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            btnGenerarFichero.Focus()
        End If
    End Sub
    Private Sub txtDesdeFecha_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDesdeFecha.LostFocus
        ' A blank box is let through here; the export button rejects blank dates later.
        If txtDesdeFecha.Text.Trim = "" Then
            Exit Sub
        End If
        ' Valid text is parsed with the current culture and rewritten as dd/MM/yyyy, so for
        ' example "5/3/2024" becomes "05/03/2024".
        If Not IsDate(txtDesdeFecha.Text) Then
            MessageBox.Show("Introduzca una fecha válida", "Welnerio")
            txtDesdeFecha.Focus()
        Else
            Dim fecha As Date = Date.Parse(txtDesdeFecha.Text)
            txtDesdeFecha.Text = Format(fecha, "dd/MM/yyyy")
            dtInicio.Value = fecha
        End If
    End Sub
    Private Sub txtHastaFecha_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHastaFecha.LostFocus
        If txtHastaFecha.Text.Trim = "" Then
            Exit Sub
        End If

        ' Same checks as the start date, but the end-date picker dtFin is updated.
        If Not IsDate(txtHastaFecha.Text) Then
            MessageBox.Show("Introduzca una fecha válida", "Welnerio")
            txtHastaFecha.Focus()
        Else
            Dim fecha As Date = Date.Parse(txtHastaFecha.Text)
            txtHastaFecha.Text = Format(fecha, "dd/MM/yyyy")
            dtFin.Value = fecha
        End If
    End Sub
    Private Sub dtInicio_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtInicio.CloseUp
        ' Only the start picker copies its chosen value back into its text box.
        txtDesdeFecha.Text = Format(Date.Parse(dtInicio.Value), "dd/MM/yyyy")
    End Sub
    Private Sub dtInicio_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dtInicio.KeyPress
        ' All typing into the start picker is swallowed, so it can be changed only through its
        ' drop-down.
        e.Handled = True
    End Sub
    Private Sub btnGenerarFichero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerarFichero.Click
        Try
            ' Blank dates abort before any query runs.
            If txtDesdeFecha.Text.Trim = "" Or txtHastaFecha.Text.Trim = "" Then
                MessageBox.Show("Debe introducir las fechas obligatoriamente", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            Dim SqlSQL As String = ""

            SqlSQL = "SELECT CUPS, NIF, FECHA, BASEIMPONIBLE FROM RECIBOGRAFICO WHERE EMPRESA=@Empresa AND FECHA >=@Desde AND FECHA <=@Hasta"

            Dim com = New SqlCommand(SqlSQL, db)
            com.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
            ' The dates reach SQL Server as date values, read from the dd/MM/yyyy form the LostFocus
            ' handlers give them, and both ends of the range are inclusive.
            com.Parameters.AddWithValue("@Desde", Date.Parse(txtDesdeFecha.Text))
            com.Parameters.AddWithValue("@Hasta", Date.Parse(txtHastaFecha.Text))
            Dim adaptador = New SqlDataAdapter(com)
            Dim tabla As New DataTable("Facturas")

            adaptador.Fill(tabla)
            ' The seconds-level timestamp gives each export its own file unless two exports run in
            ' the same second.
            tabla.WriteXml(AppPath(True) & "listadoFacturas_" & Format(Date.Parse(Now), "yyyyMMddHHmmss") & ".xml")
        Catch ex As Exception
            ' A bad date, a query error or a file write error all end here, and the message is
            ' shown.
            MessageBox.Show(ex.Message, "Welnerio")
            Exit Sub
        End Try
    End Sub
End Class

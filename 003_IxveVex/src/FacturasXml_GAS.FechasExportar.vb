' Handles part of the invoice XML form: looking up a client code by name, keeping date text boxes
' and date pickers in step, mapping the incidence-type combo to a code, exporting the grid to
' Excel, and two company-scoped database lookups. The date handlers come in two pairs
' (txtFechaDesde/dtDesde with txtFechaHasta/dtHasta, and tbDesde/tpDesde with tbHasta/tpHasta). In
' each pair the text box's LostFocus validates its text, normalizes it to dd/MM/yyyy and pushes it
' into the picker, and the picker's CloseUp writes the chosen date back as text. Queries share the
' class's db connection and CodigoEmpresa, and setCodIncidencia writes the class field
' codIncidencia.
Imports C1.Win.C1TrueDBGrid
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports C1.Win.C1Chart
Imports DataDis
Imports CrystalDecisions.Reportsource

Partial Public Class FacturasXml_GAS
    Inherits System.Windows.Forms.Form

#Region " Cargar informacion "
    ''' <summary>
    ''' Fills tbCodigo with the code of the client whose name matches tbNombre exactly within the
    ''' current company, or clears it and warns when none matches.
    ''' </summary>
    Private Sub btnNombre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNombre.Click
        If tbNombre.Text <> "" Then
            Dim NombreCliente As String = tbNombre.Text
            ' Only the company code is concatenated into the SQL. The user-typed name goes in as a
            ' parameter.
            Dim cmdAbonado As New SqlCommand("Select codAbonado from Abonados where empresa=" & CodigoEmpresa & " and NombreAbonado=@NombreAbonado", db)
            cmdAbonado.Parameters.AddWithValue("@NombreAbonado", NombreCliente)
            Dim adpAbonados As New SqlDataAdapter(cmdAbonado)
            Dim cmdblAbonados As SqlCommandBuilder = New SqlCommandBuilder(adpAbonados)
            Dim tablaAbonados As New DataTable
            adpAbonados.Fill(tablaAbonados)
            ' With no ORDER BY, a name shared by several clients yields whichever row the server
            ' returns first.
            If tablaAbonados.Rows.Count > 0 Then
                tbCodigo.Text = tablaAbonados.Rows(0)("codAbonado")
            Else
                ' The code box is cleared so a code from an earlier lookup is not left beside a
                ' name that no longer matches.
                tbCodigo.Text = ""
                MessageBox.Show("No hay un cliente con este nombre.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If

        Else
            MessageBox.Show("Introduce un nombre de cliente.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End If
    End Sub
#End Region
#Region " Cargar fechas "

    Private Sub txtFechaDesde_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaDesde.LostFocus
        Try
            If txtFechaDesde.Text <> "" Then
                ' IsDate and Date.Parse both read the text with the current culture, so text that
                ' passes the check is the same text that gets parsed.
                If IsDate(txtFechaDesde.Text) = True Then
                    Dim fecha As Date = Date.Parse(txtFechaDesde.Text)
                    txtFechaDesde.Text = Format$(fecha, "dd/MM/yyyy")
                    dtDesde.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    ' On invalid text, focus goes back and the whole text is selected for
                    ' retyping. The picker keeps its previous value.
                    txtFechaDesde.Focus()
                    txtFechaDesde.SelectionStart = 0
                    txtFechaDesde.SelectionLength = txtFechaDesde.Text.Length
                End If
            Else
                ' An empty From box sets the picker to the fixed early date in the code, leaving
                ' the range open at the start.
                dtDesde.Value = CDate("01/01/1753")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub dtpFechaDesde_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtDesde.CloseUp
        Try
            ' The picker's Date value is turned into a string and parsed back before being
            ' formatted day-first. Focus then moves on to the To box.
            txtFechaDesde.Text = Format$(Date.Parse(dtDesde.Value), "dd/MM/yyyy")
            txtFechaHasta.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtFechaHasta_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFechaHasta.LostFocus
        Try
            If txtFechaHasta.Text <> "" Then
                If IsDate(txtFechaHasta.Text) = True Then
                    Dim fecha As Date = Date.Parse(txtFechaHasta.Text)
                    txtFechaHasta.Text = Format$(fecha, "dd/MM/yyyy")
                    dtHasta.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    txtFechaHasta.Focus()
                    txtFechaHasta.SelectionStart = 0
                    txtFechaHasta.SelectionLength = txtFechaHasta.Text.Length
                End If
            Else
                ' An empty To box sets the picker to the current date and time, so the range ends
                ' now.
                dtHasta.Value = Date.Now
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub dtHasta_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtHasta.CloseUp
        Try
            txtFechaHasta.Text = Format$(Date.Parse(dtHasta.Value), "dd/MM/yyyy")
            ' Unlike the From picker, this one returns focus to its own text box.
            txtFechaHasta.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' This is the second To pair, and it follows the same validate, normalize and push pattern as
    ''' txtFechaHasta.
    ''' </summary>
    Private Sub tbHasta_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbHasta.LostFocus
        Try
            If tbHasta.Text <> "" Then
                If IsDate(tbHasta.Text) = True Then
                    Dim fecha As Date = Date.Parse(tbHasta.Text)
                    tbHasta.Text = Format$(fecha, "dd/MM/yyyy")
                    tpHasta.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    tbHasta.Focus()
                    tbHasta.SelectionStart = 0
                    tbHasta.SelectionLength = tbHasta.Text.Length
                End If
            Else
                tpHasta.Value = Date.Now
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub tpHasta_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpHasta.CloseUp
        Try
            ' .Date drops the time of day before formatting, so only the day reaches the text box.
            tbHasta.Text = Format$(Date.Parse(tpHasta.Value.Date), "dd/MM/yyyy")
            tbHasta.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub tbDesde_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDesde.LostFocus
        Try
            If tbDesde.Text <> "" Then
                If IsDate(tbDesde.Text) = True Then
                    Dim fecha As Date = Date.Parse(tbDesde.Text)
                    tbDesde.Text = Format$(fecha, "dd/MM/yyyy")
                    tpDesde.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    tbDesde.Focus()
                    tbDesde.SelectionStart = 0
                    tbDesde.SelectionLength = tbDesde.Text.Length
                End If
            Else
                ' An empty box gives the same open start as txtFechaDesde.
                tpDesde.Value = CDate("01/01/1753")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub tpDesde_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpDesde.CloseUp
        Try
            tbDesde.Text = Format$(Date.Parse(tpDesde.Value.Date), "dd/MM/yyyy")
            tbDesde.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Returns True when the text cannot be parsed as a Double. For example, "42" parses and gives
    ''' False, while "4x2" fails and gives True. The catch path returns False.
    ''' </summary>
    Private Function demasiadoLargo(ByVal numero As String) As Boolean
        Try
            Dim ok As Boolean

            Dim num As Double

            ok = Double.TryParse(numero, num)
            Return Not (ok)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Turns the selected incidence description into codIncidencia: "Todas" gives "%", the SQL LIKE
    ''' wildcard, and each other listed text gives its number from "1" to "14". Text not listed
    ''' leaves codIncidencia as it was.
    ''' </summary>
    Private Sub setCodIncidencia()
        Try
            Select Case cbTipoIncidencia.Text
                Case "Todas"
                    codIncidencia = "%"
                Case "Distribuidora origen inexistente"
                    codIncidencia = "1"
                Case "Comercializadora destino inexistente"
                    codIncidencia = "2"
                Case "Cups inexistente"
                    codIncidencia = "3"
                Case "Cliente sin lecturas en el sistema"
                    codIncidencia = "4"
                Case "Cliente con lectura anterior diferente"
                    codIncidencia = "5"
                Case "Base + Iva <> Total"
                    codIncidencia = "6"
                Case "Iva = 0"
                    codIncidencia = "7"
                Case "Contador diferente al instalado"
                    codIncidencia = "8"
                Case "Recargo ICP"
                    codIncidencia = "9"
                Case "Abonos/Rectificativas"
                    codIncidencia = "10"
                Case "Lectura mensual en cliente bimestral"
                    codIncidencia = "11"
                Case "Lectura inicial grabada"
                    codIncidencia = "12"
                Case "Tarifa <> Contrato"
                    codIncidencia = "13"
                Case "Ajuste de KWh"
                    codIncidencia = "14"
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub ExcelExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelExport.Click
        Try
            ' The grid's DataSource goes to the Excel writer unchanged. A timestamp down to the
            ' second in the file name gives each export a new file unless two exports fall within
            ' the same second.
            ExcelDataTable(gridDatos.DataSource, AppPath(True) & "ExportacionExcelFacturas_" & Format$(Date.Parse(Now), "yyyyMMddHHmmss") & ".xlsx", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the B703211 column of the current company's Empresa row as a Long. A missing row or an
    ''' empty value gives 0.
    ''' </summary>
    Private Function B703211() As Long
        Try
            Dim cmdEmpresa As New SqlCommand("Select B703211 from Empresa where codigoEmpresa = " & CodigoEmpresa & "", db)
            Dim adp As New SqlDataAdapter(cmdEmpresa)
            Dim tabla As New DataTable
            adp.Fill(tabla)
            If tabla.Rows.Count > 0 Then
                ' The check uses the column name but the return uses index 0. Both point to the
                ' same value because the query selects only that column.
                If tabla.Rows(0)("B703211").ToString <> "" Then
                    ' The string is converted implicitly to Long, so non-numeric text throws and
                    ' ends in the catch.
                    Return tabla.Rows(0)(0).ToString
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' "0000" is converted implicitly to the Long 0, so the error path returns the same
            ' number as the empty cases.
            Return "0000"
        End Try
    End Function

    ''' <summary>
    ''' Returns the TarifaXML of the client's access tariff, matched on company and TarifaPeaje. It
    ''' returns "" when the client is not found or an error occurs.
    ''' </summary>
    Public Function getTarifaXML(ByVal abonado As String) As String
        Try
            ' A left join keeps the client row even without a matching tariff. Its null TarifaXML
            ' then gives "" through ToString.
            Dim cmdGas As New SqlCommand("Select tarifas.TarifaXML from Abonados left join TarifasAccesoCNE as tarifas on Abonados.empresa = tarifas.Empresa and Abonados.TarifaPeaje = tarifas.Codigo where Abonados.empresa=" & CodigoEmpresa & " and Abonados.codabonado=@codabonado", db)
            ' Nothing is replaced with "" so the parameter always carries a value, and no client
            ' then matches.
            cmdGas.Parameters.AddWithValue("@codabonado", If(abonado, ""))
            Dim adpGas As New SqlDataAdapter(cmdGas)
            Dim cmblGas As SqlCommandBuilder = New SqlCommandBuilder(adpGas)
            Dim tablaGas As New DataTable
            adpGas.Fill(tablaGas)
            If tablaGas.Rows.Count > 0 Then
                getTarifaXML = tablaGas.Rows(0)("TarifaXML").ToString
            Else
                getTarifaXML = ""
            End If
        Catch ex As Exception
            ' Errors are shown to the user, as elsewhere on this form, before returning "".
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            getTarifaXML = ""
        End Try
    End Function

End Class

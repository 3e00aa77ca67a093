' Keeps the Desde and Hasta date boxes in step with their date pickers, always showing dd/MM/yyyy.
' It also handles the export buttons: one writes the grid's data source to a timestamped .xlsx
' under the application path, and the other opens the manual inventory import. Each handler
' catches its own errors and shows them in a Welnerio message box.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports ClosedXML.Excel
Imports System.Xml.Schema

Partial Public Class FacturasXml
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When the Hasta picker closes, its date without the time part is written back to the box as
    ''' dd/MM/yyyy, and focus returns to the box so both controls agree.
    ''' </summary>
    Private Sub tpHasta_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpHasta.CloseUp
        Try
            tbHasta.Text = Format(DateTime.Parse(tpHasta.Value.Date), "dd/MM/yyyy")
            tbHasta.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    Private Sub tbDesde_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDesde.LostFocus
        Try
            ' An empty box is not treated as an error; the picker is reset to the fixed earliest
            ' value set below instead.
            If tbDesde.Text <> "" Then
                If IsDate(tbDesde.Text) Then
                    ' Typed text is parsed once with the current culture; the box shows that
                    ' date as dd/MM/yyyy and the picker takes the same parsed value, so an entry
                    ' accepted by IsDate is read only once.
                    Dim fecha As Date = Date.Parse(tbDesde.Text)
                    tbDesde.Text = Format(fecha, "dd/MM/yyyy")
                    tpDesde.Value = fecha
                Else
                    ' After rejecting the text, the whole entry is selected in the refocused box
                    ' so the user can retype it at once.
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    tbDesde.Focus()
                    tbDesde.SelectionStart = 0
                    tbDesde.SelectionLength = tbDesde.Text.Length
                End If
            Else
                tpDesde.Value = "01/01/1753"
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub tpDesde_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles tpDesde.CloseUp
        Try
            tbDesde.Text = Format(DateTime.Parse(tpDesde.Value.Date), "dd/MM/yyyy")
            tbDesde.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub


#Region "Metodos Auxiliares"
    ''' <summary>
    ''' Returns True when the text cannot be parsed as a Double in the current culture, for example
    ''' "abc", and False for any parseable number.
    ''' </summary>
    Private Function demasiadoLargo(ByVal numero As String) As Boolean
        Try
            Dim numeroInt As Double
            Dim esE As Boolean = Double.TryParse(numero, numeroInt)
            Return Not esE

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End Try

    End Function
#End Region


    Private Sub ExcelExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelExport.Click
        Try
            ' The name carries the current time to the second, so exports made in different
            ' seconds never overwrite each other.
            ExcelDataTable(gridDatos.DataSource, AppPath(True) & "ExportacionExcelFacturas_" & Format(DateTime.Parse(Now), "yyyyMMddHHmmss") & ".xlsx", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub ImportarInventarioManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportarInventarioManual.Click
        Try
            ' ShowDialog blocks this form until the import window closes.
            frmImportarInventarioManual.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


End Class

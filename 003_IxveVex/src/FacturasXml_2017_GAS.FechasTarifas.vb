' Supports the invoice form with lookups and input handling: a customer search by name, paired
' text-box and date-picker range fields that keep each other in sync, an incident-type selector
' mapped to codes, an Excel export, and single-value reads from company, parameter, customer-type
' and tariff tables. Every database read runs a parameterised query on the shared connection db,
' scoped by CodigoEmpresa. It fills a DataTable, uses only the first row, and falls back to 0, an
' empty string or a fixed date when nothing matches. Typing a date and leaving the box updates its
' picker, and closing a picker writes its date back as dd/MM/yyyy. Errors are either shown in a
' message box or swallowed, and the default is returned.
Imports System.Data.SqlClient, System.Xml, System.IO, System.Text, System.Security.Cryptography, System.Math

Partial Public Class FacturasXml_2017_GAS
    Inherits System.Windows.Forms.Form

#Region "Rango de fechas y codigos formateados"

    Private Sub btnNombre_Click(sender As System.Object, e As System.EventArgs) Handles btnNombre.Click
        ' An empty name is rejected before any query runs, so tbCodigo keeps its previous value in
        ' that case.
        If tbNombre.Text <> "" Then
            Dim nombreCli = tbNombre.Text
            ' The match on NombreAbonado is exact, not a pattern. If several customers share the
            ' name, the first row returned supplies the code.
            Dim queryCliente As New SqlCommand("Select codAbonado from Abonados where empresa=@Empresa and NombreAbonado=@Nombre", db)
            queryCliente.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            queryCliente.Parameters.Add("@Nombre", SqlDbType.NVarChar).Value = nombreCli
            Dim dataAdapterCliente As New SqlDataAdapter(queryCliente)
            Dim commandBuilder2 As New SqlCommandBuilder(dataAdapterCliente)

            Dim dtCliente As New DataTable

            dataAdapterCliente.Fill(dtCliente)
            If dtCliente.Rows.Count > 0 Then
                tbCodigo.Text = dtCliente.Rows(0)("codAbonado")
            Else
                ' Clearing the code before the warning means no code from an earlier search stays
                ' on screen for a name that was not found.
                tbCodigo.Text = ""
                MessageBox.Show("No hay un cliente con este nombre.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
        Else
            MessageBox.Show("Introduce un nombre de cliente.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub

    Private Sub txtFechaDesde_LostFocus(sender As System.Object, e As System.EventArgs) Handles txtFechaDesde.LostFocus
        Try
            If txtFechaDesde.Text <> "" Then
                ' IsDate guards the Parse below, so text such as "abc" gets the warning instead of
                ' an exception. Parsing follows the current culture, so with a day-first culture
                ' "5/3/2021" becomes 05/03/2021 in the box.
                If IsDate(txtFechaDesde.Text) Then
                    Dim fecha As Date = DateTime.Parse(txtFechaDesde.Text)
                    txtFechaDesde.Text = Format(fecha, "dd/MM/yyyy")
                    dtDesde.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    ' Focus returns to the box and the whole text is selected, so the user can
                    ' retype the invalid date at once.
                    txtFechaDesde.Focus()
                    txtFechaDesde.SelectionStart = 0
                    txtFechaDesde.SelectionLength = txtFechaDesde.Text.Length
                End If
            Else
                ' An empty start date sets the picker to 1 January 1753, the earliest value a
                ' default DateTimePicker accepts. This leaves the range effectively unbounded
                ' below. Day and month are both 01, so the culture's day/month order does not
                ' change the result.
                dtDesde.Value = CDate("01/01/1753")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub dtpFechaDesde_CloseUp(sender As Object, e As System.EventArgs) Handles dtDesde.CloseUp
        Try
            ' The picker's Date goes through DateTime.Parse via VB's implicit string conversion,
            ' and is then reformatted as dd/MM/yyyy to match the typed form. Focus then moves on
            ' to the end-date box.
            Me.txtFechaDesde.Text = Format(DateTime.Parse(Me.dtDesde.Value), "dd/MM/yyyy")
            Me.txtFechaHasta.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtFechaHasta_LostFocus(sender As Object, e As System.EventArgs) Handles txtFechaHasta.LostFocus
        Try
            If txtFechaHasta.Text <> "" Then
                If IsDate(txtFechaHasta.Text) Then
                    Dim fecha As Date = DateTime.Parse(txtFechaHasta.Text)
                    txtFechaHasta.Text = Format(fecha, "dd/MM/yyyy")
                    dtHasta.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    txtFechaHasta.Focus()
                    txtFechaHasta.SelectionStart = 0
                    txtFechaHasta.SelectionLength = txtFechaHasta.Text.Length
                End If
            Else
                ' An empty end date defaults to the current moment, so together with the 1753
                ' start an empty range covers everything up to now.
                dtHasta.Value = DateTime.Now
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub dtHasta_CloseUp(sender As Object, e As System.EventArgs) Handles dtHasta.CloseUp
        Try
            Me.txtFechaHasta.Text = Format(DateTime.Parse(Me.dtHasta.Value), "dd/MM/yyyy")
            ' Unlike the start picker, closing this picker keeps focus on its own text box.
            Me.txtFechaHasta.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same validate, reformat and sync routine as the first pair, applied to the tbDesde/tbHasta
    ''' and tpDesde/tpHasta fields.
    ''' </summary>
    Private Sub tbHasta_LostFocus(sender As System.Object, e As System.EventArgs) Handles tbHasta.LostFocus
        Try
            If tbHasta.Text <> "" Then
                If IsDate(tbHasta.Text) Then
                    Dim fecha As Date = DateTime.Parse(tbHasta.Text)
                    tbHasta.Text = Format(fecha, "dd/MM/yyyy")
                    tpHasta.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    tbHasta.Focus()
                    tbHasta.SelectionStart = 0
                    tbHasta.SelectionLength = tbHasta.Text.Length
                End If
            Else
                tpHasta.Value = DateTime.Now
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub tpHasta_CloseUp(sender As Object, e As System.EventArgs) Handles tpHasta.CloseUp
        Try
            ' Taking .Date drops the time part before formatting, so the text box only ever shows
            ' the day.
            Me.tbHasta.Text = Format(DateTime.Parse(Me.tpHasta.Value.Date), "dd/MM/yyyy")
            Me.tbHasta.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub tbDesde_LostFocus(sender As System.Object, e As System.EventArgs) Handles tbDesde.LostFocus
        Try
            If tbDesde.Text <> "" Then
                If IsDate(tbDesde.Text) Then
                    Dim fecha As Date = DateTime.Parse(tbDesde.Text)
                    tbDesde.Text = Format(fecha, "dd/MM/yyyy")
                    tpDesde.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha valida", "Welnerio")
                    tbDesde.Focus()
                    tbDesde.SelectionStart = 0
                    tbDesde.SelectionLength = tbDesde.Text.Length
                End If
            Else
                ' As with the first pair, an empty start date falls back to the picker's earliest
                ' date, 1 January 1753.
                tpDesde.Value = CDate("01/01/1753")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub tpDesde_CloseUp(sender As Object, e As System.EventArgs) Handles tpDesde.CloseUp
        Try
            Me.tbDesde.Text = Format(DateTime.Parse(Me.tpDesde.Value.Date), "dd/MM/yyyy")
            Me.tbDesde.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the text cannot be parsed as a Double, and False when it can. For example,
    ''' "12a" or an empty string gives True, and "1234.5" gives False.
    ''' </summary>
    Private Function demasiadoLargo(ByVal numero As String) As Boolean
        Try
            Dim result As Boolean
            Dim long_ As Double
            ' TryParse does not throw on bad input, so the Catch branch is reached only by some
            ' other failure. In that case the function returns False.
            result = Double.TryParse(numero, long_)
            Return Not result
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End Try

    End Function
#End Region

    Private Sub setCodIncidencia()
        Try
            ' Maps the selected combo text to codIncidencia. "Todas" gives the string "%", and
            ' every other listed entry gives a number. No entry maps to 15. Text that matches no
            ' Case leaves codIncidencia with whatever value it held before.
            Select Case cbTipoIncidencia.Text
                Case "Todas"
                    codIncidencia = "%"
                Case "Distribuidora origen inexistente"
                    codIncidencia = 1
                Case "Comercializadora destino inexistente"
                    codIncidencia = 2
                Case "Cups inexistente"
                    codIncidencia = 3
                Case "Cliente sin lecturas en el sistema"
                    codIncidencia = 4
                Case "Cliente con lectura anterior diferente"
                    codIncidencia = 5
                Case "Base + Iva <> Total"
                    codIncidencia = 6
                Case "Iva = 0"
                    codIncidencia = 7
                Case "Contador diferente al instalado"
                    codIncidencia = 8
                Case "Recargo ICP"
                    codIncidencia = 9
                Case "Abonos/Rectificativas"
                    codIncidencia = 10
                Case "Lectura mensual en cliente bimestral"
                    codIncidencia = 11
                Case "Lectura inicial grabada"
                    codIncidencia = 12
                Case "Tarifa <> Contrato"
                    codIncidencia = 13
                Case "Ajuste de KWh"
                    codIncidencia = 14
                Case "Método-Telemedida-Tipo Gasinera<>Contrato"
                    codIncidencia = 16
                Case "Inspección Periódica IRI"
                    codIncidencia = 17
                Case "Alquiler = 0"
                    codIncidencia = 18
                Case "Línea Adicional sin Código"
                    codIncidencia = 19
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

#Region "Exportaciones"
    Private Sub ExcelExport_Click(sender As System.Object, e As System.EventArgs) Handles ExcelExport.Click
        Try
            ' The workbook is written to AppPath(True) with a 14-digit
            ' year-month-day-hour-minute-second stamp in its name. Each export therefore gets its
            ' own file instead of overwriting the last one.
            ExcelDataTable(dttexportar, AppPath(True) & "ExportacionExcelFacturas_" & Format(DateTime.Parse(Now), "yyyyMMddHHmmss") & ".xlsx", True)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Reads the company's B703211 column as a Long. NULL or empty values and a missing company row
    ''' all return 0. On failure the message is shown and "0000" is returned, which converts to the
    ''' Long 0.
    ''' </summary>
    Private Function B703211() As Long
        Try
            Dim query As New SqlCommand("Select B703211 from Empresa where codigoEmpresa = @Empresa", db)
            query.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa

            Dim dataAdapter As New SqlDataAdapter(query)

            Dim dt As New DataTable
            dataAdapter.Fill(dt)
            If dt.Rows.Count > 0 Then
                If dt.Rows(0)("B703211").ToString <> "" Then
                    ' The column text is returned as-is and converted to Long on return. A
                    ' non-numeric value throws there and ends in the Catch branch.
                    Return dt.Rows(0).Item(0).ToString
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return "0000"
        End Try
    End Function


    ''' <summary>
    ''' Same pattern as B703211 for the GrabarAlquilerB70 column. On failure no message is shown,
    ''' and False converts to the Long 0.
    ''' </summary>
    Private Function GrabarAlquilerB70() As Long
        Try
            Dim query As New SqlCommand("Select GrabarAlquilerB70 from Empresa where codigoEmpresa = @Empresa", db)
            query.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa

            Dim dataAdapter As New SqlDataAdapter(query)
            Dim dt As New DataTable
            dataAdapter.Fill(dt)
            If dt.Rows.Count > 0 Then
                If dt.Rows(0)("GrabarAlquilerB70").ToString <> "" Then
                    Return dt.Rows(0).Item(0).ToString
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception

            Return False
        End Try
    End Function
#Region "TiposCualificados"
    ''' <summary>
    ''' Returns the DiaMenos value configured for this company and distributor, or 0 when no row
    ''' exists or the value is NULL.
    ''' </summary>
    Function DiaMenos(ByVal Distribuidora As Long) As Long
        ' On an error the description is shown and Resume Next continues with the statement after
        ' the failing one. If the error hit before any assignment, the function returns the Long
        ' default 0.
        On Error GoTo L0
        Dim query As New SqlCommand("Select DiaMenos from ParametrosXML where empresa=@Empresa and Distribuidora=@Distribuidora", db)
        query.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        query.Parameters.Add("@Distribuidora", SqlDbType.BigInt).Value = Distribuidora

        Dim dataAdapter As New SqlDataAdapter(query)
        Dim commandBuilder2 As New SqlCommandBuilder(dataAdapter)
        Dim dtTiposCualificados As New DataTable
        dataAdapter.Fill(dtTiposCualificados)
        If dtTiposCualificados.Rows.Count <> 0 Then
            If Not IsDBNull(dtTiposCualificados(0)("DiaMenos")) Then
                DiaMenos = CLng(dtTiposCualificados(0)("DiaMenos"))
            Else
                DiaMenos = 0
            End If
        Else
            DiaMenos = 0
        End If

        ' The Exit Function must come before the L0 label. Without it, a normal run would fall
        ' into the error handler and show an empty message.
        dtTiposCualificados.Dispose()

        Exit Function
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Function
    ''' <summary>
    ''' Funcion que devuelve si al cliente se le puede calcular el alquiler.
    ''' </summary>
    ''' <param name="Cliente">Codigo del cliente que se quiere consultar.</param>
    ''' <returns>Retorna un 1 si no se le puede calcular el alquiler o un 0 si se le puede calcular el alquiler.</returns>
    Private Function tipocualificadoalquiler(ByVal Cliente As Long) As Long
        Try
            ' The inner join returns no row when the customer has no matching TiposCualificados
            ' entry, so that case also returns 0. isnull turns a NULL flag into 0 as well. An
            ' exception is swallowed and the Long default 0 is returned.
            Dim query As New SqlCommand("Select isnull(TiposCualificados.Alquilerbloqueado,0) as AlquilerBloqueado from abonados inner join TiposCualificados on Abonados.empresa=TiposCualificados.empresa and Abonados.TipoCualificado=TiposCualificados.codigo where abonados.empresa = @Empresa and abonados.codabonado=@Cliente", db)
            query.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            query.Parameters.Add("@Cliente", SqlDbType.BigInt).Value = Cliente

            Dim dataAdapter As New SqlDataAdapter(query)
            Dim dt As New DataTable
            dataAdapter.Fill(dt)
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0).Item(0).ToString

            Else
                Return 0
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns the LAFijoPeaje flag of the customer's TiposCualificados entry, or 0 when the value
    ''' is NULL, the customer or its type is not found, or the query fails.
    ''' </summary>
    Private Function LAFijoPeaje(ByVal Cliente As Long) As Long
        Try
            Dim query As New SqlCommand("Select isnull(TiposCualificados.LAFijoPeaje,0) as LAFijoPeaje from abonados inner join TiposCualificados on Abonados.empresa=TiposCualificados.empresa and Abonados.TipoCualificado=TiposCualificados.codigo where abonados.empresa = @Empresa and abonados.codabonado=@Cliente", db)
            query.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            query.Parameters.Add("@Cliente", SqlDbType.BigInt).Value = Cliente

            Dim dataAdapter As New SqlDataAdapter(query)
            Dim dt As New DataTable
            dataAdapter.Fill(dt)
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0).Item(0).ToString

            Else
                Return 0
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Same lookup as LAFijoPeaje, but for the LAVariablePeaje column, with the same 0 fallbacks.
    ''' </summary>
    Private Function LAVariablePeaje(ByVal Cliente As Long) As Long
        Try
            Dim query As New SqlCommand("Select isnull(TiposCualificados.LAVariablePeaje,0) as LAVariablePeaje from abonados inner join TiposCualificados on Abonados.empresa=TiposCualificados.empresa and Abonados.TipoCualificado=TiposCualificados.codigo where abonados.empresa = @Empresa and abonados.codabonado=@Cliente", db)
            query.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            query.Parameters.Add("@Cliente", SqlDbType.BigInt).Value = Cliente

            Dim dataAdapter As New SqlDataAdapter(query)
            Dim dt As New DataTable
            dataAdapter.Fill(dt)
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0).Item(0).ToString

            Else
                Return 0
            End If
        Catch ex As Exception

        End Try
    End Function


#End Region

#Region "Tarifas XML"
    ''' <summary>
    ''' Returns the TarifaXML of the customer's access tariff. AnteriorRD takes precedence over
    ''' AnteriorV7: when both are True, the historic table filtered to cambiotd=1 is read. When both
    ''' are False, the current Abonados table is used.
    ''' </summary>
    Public Function getTarifaXML(ByVal abonado As String, ByVal AnteriorRD As Boolean, ByVal AnteriorV7 As Boolean) As String
        Try
            Dim query As SqlCommand
            If AnteriorRD Then
                query = New SqlCommand("Select tarifas.TarifaXML from [abonados historico] as abonados left join TarifasAccesoCNE as tarifas on Abonados.empresa = tarifas.Empresa and Abonados.TarifaPeaje = tarifas.Codigo where Abonados.empresa=@Empresa and Abonados.codabonado=@Abonado and Abonados.cambiotd=1", db)
            ElseIf AnteriorV7 Then
                query = New SqlCommand("Select tarifas.TarifaXML from AbonadosAntesV7 left join TarifasAccesoCNE as tarifas on AbonadosAntesV7.empresa = tarifas.Empresa and AbonadosAntesV7.TarifaPeaje = tarifas.Codigo where AbonadosAntesV7.empresa=@Empresa and AbonadosAntesV7.codabonado=@Abonado", db)
            Else
                query = New SqlCommand("Select tarifas.TarifaXML from Abonados left join TarifasAccesoCNE as tarifas on Abonados.empresa = tarifas.Empresa and Abonados.TarifaPeaje = tarifas.Codigo where Abonados.empresa=@Empresa and Abonados.codabonado=@Abonado", db)
            End If
            query.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            query.Parameters.Add("@Abonado", SqlDbType.NVarChar).Value = abonado

            Dim dataAdapter As New SqlDataAdapter(query)
            Dim commandBuilder2 As New SqlCommandBuilder(dataAdapter)
            Dim dtTiposCualificados As New DataTable
            dataAdapter.Fill(dtTiposCualificados)
            If dtTiposCualificados.Rows.Count > 0 Then
                ' Because of the left join, a customer whose TarifaPeaje has no tariff row still
                ' yields a row with a NULL TarifaXML. ToString turns that NULL into an empty
                ' string, the same value returned when the customer is missing.
                getTarifaXML = dtTiposCualificados.Rows(0)("TarifaXML").ToString
            Else
                getTarifaXML = ""
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            getTarifaXML = ""

        End Try
    End Function

    ''' <summary>
    ''' Reverse of getTarifaXML: maps a TarifaXML text to the tariff's numeric codigo for the
    ''' company. Returns 0 when the text matches no tariff or the query fails.
    ''' </summary>
    Function CodigotarifaXML(ByVal Tarifa As String) As Long
        Try
            Dim query As New SqlCommand("Select codigo from TarifasAccesoCNE where empresa=@Empresa and tarifaxml=@Tarifa", db)
            query.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            query.Parameters.Add("@Tarifa", SqlDbType.NVarChar).Value = Tarifa
            Dim dataAdapter As New SqlDataAdapter(query)
            Dim commandBuilder2 As New SqlCommandBuilder(dataAdapter)
            Dim dtTiposCualificados As New DataTable
            dataAdapter.Fill(dtTiposCualificados)
            If dtTiposCualificados.Rows.Count > 0 Then
                Return CLng(dtTiposCualificados.Rows(0)("Codigo"))

            Else
                Return 0
            End If

        Catch ex As Exception
            Return 0

        End Try
    End Function
#End Region


    ''' <summary>
    ''' Returns the FechaTraspaso of a historic customer row marked cambiotd=1 for the company. If
    ''' no row exists, the date is NULL, or the query fails, it returns 1 January 1900.
    ''' </summary>
    Public Function CalcularFechaRD() As Date
        Try

            ' The default is assigned first, so both the no-row path and the swallowed-exception
            ' path return it.
            CalcularFechaRD = CDate("01/01/1900")

            ' The query has no ordering, so when several rows match, the date comes from whichever
            ' row the server returns first.
            Dim query As New SqlCommand("Select FechaTraspaso from [abonados historico] where empresa=@Empresa and cambiotd=1  ", db)
            query.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa

            Dim dataAdapter As New SqlDataAdapter(query)
            Dim dtAbonados As New DataTable
            dataAdapter.Fill(dtAbonados)


            If dtAbonados.Rows.Count <> 0 Then
                If dtAbonados.Rows.Count <> 0 Then
                    If Not dtAbonados.Rows(0)("FechaTraspaso") Is DBNull.Value Then
                        CalcularFechaRD = CDate(dtAbonados.Rows(0)("FechaTraspaso"))
                    End If
                End If

            End If

        Catch ex As Exception

        End Try
    End Function
End Class

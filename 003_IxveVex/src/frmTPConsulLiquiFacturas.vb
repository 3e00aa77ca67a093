' A Windows Forms screen that lists flat-rate settlement totals per client for the current
' company, optionally filtered by a from/to date range typed in text boxes or picked from
' calendars. Visualizar runs MostrarDatos, which builds and runs the query, binds the result to
' the grid, and fills six total boxes. Imprimir then passes that same DataTable, those totals and
' the dates from that query to a report shown in the crv viewer. While the viewer is visible,
' Salir hides it instead of closing the form. Visualizar has to run before Imprimir, because
' printing does nothing until dtDatos holds rows.
Imports System.Data.SqlClient

Public Class frmTPConsulLiquiFacturas
    ''' <summary>
    ''' Last accepted "from" date. It is set by TxtDesde_Leave, and an empty box resets it to the
    ''' default Date value.
    ''' </summary>
    Dim Fecha1 As Date
    Dim Fecha2 As Date
    Dim cmd As SqlCommand
    Dim dtBuscar As DataTable
    Dim da As SqlDataAdapter
    ''' <summary>
    ''' Result of the last MostrarDatos. Imprimir reads it, so it stays Nothing until the first
    ''' query, and printing is skipped until then.
    ''' </summary>
    Dim dtDatos As DataTable
    Dim FilaSeleccionada As Integer
    Dim sql As String
    Dim CodCli As Integer
    Dim limpieza As Boolean = False
    ''' <summary>
    ''' Date texts captured at query time, so the report header matches the data even if the boxes
    ''' are edited after Visualizar. Each is "" when its side was not a valid date.
    ''' </summary>
    Dim DesdeConsulta As String = ""
    Dim HastaConsulta As String = ""

    Private Sub frmConsulFacturaBaseILiqui_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Lets only keys that compruebaNumero accepts, or '/', into the from-date box. Enter moves
    ''' focus to TxtHasta and selects its whole text so it can be overwritten.
    ''' </summary>
    Private Sub TxtDesde_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtDesde.KeyPress
        Try
            ' Si presiona enter
            If Asc(e.KeyChar) = Keys.Enter Then
                TxtHasta.Focus()
                TxtHasta.SelectionStart = 0
                TxtHasta.SelectionLength = Len(TxtHasta.Text)
                e.Handled = True
            ElseIf e.KeyChar = "/" Then
            ElseIf compruebaNumero(Asc(e.KeyChar)) = False Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same key filtering for the to-date box. Enter jumps to the toolbar and selects the
    ''' Visualizar button, so a second Enter is meant to run the query.
    ''' </summary>
    Private Sub TxtHasta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtHasta.KeyPress
        Try
            ' Si presiona enter
            If Asc(e.KeyChar) = Keys.Enter Then
                ToolBar.Focus()
                Visualizar.Select()
                e.Handled = True

            End If

            If e.KeyChar = "/" Then
            ElseIf compruebaNumero(Asc(e.KeyChar)) = False Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves both date pickers and tells them apart by control name. It writes the
    ''' chosen date into the matching text box, then calls that box's Leave handler to reuse its
    ''' normalisation and date bookkeeping.
    ''' </summary>
    Private Sub DTPDesde_CloseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DTPDesde.CloseUp, DTPHasta.CloseUp
        Try
            If CType(sender, DateTimePicker).Name.ToUpper = "DTPDESDE" Then
                TxtDesde.Text = Format(CDate(CType(sender, DateTimePicker).Text), "dd/MM/yyyy")
                TxtDesde_Leave(TxtDesde, Nothing)
            ElseIf CType(sender, DateTimePicker).Name.ToUpper = "DTPHASTA" Then
                TxtHasta.Text = Format(CDate(CType(sender, DateTimePicker).Text), "dd/MM/yyyy")
                TxtHasta_Leave(TxtHasta, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Normalises whatever IsDate accepts to dd/MM/yyyy, for example "5/3/2024" becomes
    ''' "05/03/2024". It mirrors the result into DTPDesde and stores it in Fecha1. Invalid text
    ''' keeps focus and selects all of it for retyping.
    ''' </summary>
    Private Sub TxtDesde_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDesde.Leave
        Try
            If TxtDesde.Text <> "" Then
                If IsDate(TxtDesde.Text) Then
                    TxtDesde.Text = Format(CDate(TxtDesde.Text), "dd/MM/yyyy")
                    DTPDesde.Text = TxtDesde.Text
                    If Format(CDate(TxtDesde.Text), "dd/MM/yyyy") <> Format(Fecha1, "dd/MM/yyyy") Then
                        Fecha1 = CDate(TxtDesde.Text)
                    End If
                Else
                    MsgBox("La Fecha no es correcta")
                    TxtDesde.Focus()
                    TxtDesde.SelectionStart = 0
                    TxtDesde.SelectionLength = Len(TxtDesde.Text)
                End If
            Else
                ' An emptied box puts Fecha1 back to the default Date value.
                If Fecha1 <> Date.Parse("01/01/0001") Then
                    Fecha1 = Date.Parse("01/01/0001")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of TxtDesde_Leave for the to-date box, DTPHasta and Fecha2.
    ''' </summary>
    Private Sub TxtHasta_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtHasta.Leave
        Try
            If TxtHasta.Text <> "" Then
                If IsDate(TxtHasta.Text) Then
                    TxtHasta.Text = Format(CDate(TxtHasta.Text), "dd/MM/yyyy")
                    DTPHasta.Text = TxtHasta.Text
                    If Format(CDate(TxtHasta.Text), "dd/MM/yyyy") <> Format(Fecha2, "dd/MM/yyyy") Then
                        Fecha2 = CDate(TxtHasta.Text)
                    End If
                Else
                    MsgBox("La Fecha no es correcta")
                    TxtHasta.Focus()
                    TxtHasta.SelectionStart = 0
                    TxtHasta.SelectionLength = Len(TxtHasta.Text)
                End If
            Else
                If Fecha2 <> Date.Parse("01/01/0001") Then
                    Fecha2 = Date.Parse("01/01/0001")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' The button does two jobs. While a report is on screen it only hides the viewer and restores
    ''' the window size that Imprimir maximised; otherwise it closes the form.
    ''' </summary>
    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        ' Comprobamos si esta visible la rpt mostrada, y estariamos pulsando el boton salir del reporte
        If crv.Visible = True Then
            ' Ocultamos el reporte y Mostramos la pantalla para que se quede tal y como estaba cuando lo habiamos llamado
            crv.Visible = False
            WindowState = FormWindowState.Normal
        Else
            Me.Close()
        End If
    End Sub

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        MostrarDatos()
    End Sub
    ''' <summary>
    ''' Each date condition is added only when its box parses as a date. The parameters are added
    ''' under the same IsDate tests, so every placeholder in the SQL gets a value. A box holding
    ''' invalid text is treated as no limit on that side.
    ''' </summary>
    Private Sub MostrarDatos()

        Dim Condicion As String = ""
        ' Si las fechas estan informadas, modificamos los parametros de las consultas
        If IsDate(TxtDesde.Text) Then Condicion = Condicion & " AND L.FechaOriginal>=@FechaInicial"
        If IsDate(TxtHasta.Text) Then Condicion = Condicion & " AND L.FechaOriginal<=@FechaFinal"
        DesdeConsulta = If(IsDate(TxtDesde.Text), TxtDesde.Text, "")
        HastaConsulta = If(IsDate(TxtHasta.Text), TxtHasta.Text, "")

        ' Rows are grouped by client and name, so each client gives one row of summed amounts. For
        ' example, two settlement rows for client 5 with BaseOrigen 100 and 50 give a single row
        ' with BaseOrigen 150.
        sql = "SELECT L.Cliente, A.NombreAbonado, " & _
                "SUM(L.BaseOrigen) AS BaseOrigen, " & _
                "SUM(L.BaseFacturada) AS BaseFacturada, " & _
                " SUM(L.BaseImponible) AS BaseImponible, " & _
                "SUM(L.ReciboOrigen) AS ReciboOrigen, SUM(L.ReciboEmitido) AS ReciboEmitido, SUM(L.ImporteRecibo) AS ImporteRecibo " & _
                "FROM TarifaPlanaLiquidaciones L INNER JOIN ABONADOS A ON L.Empresa=A.Empresa AND L.Cliente=A.CodAbonado " & _
                "WHERE L.Empresa=@Empresa" & Condicion & _
                " GROUP BY L.Cliente, A.NombreAbonado"


        ' db and CodigoEmpresa are used as they stand here. Only the company code is always
        ' passed, so with both boxes blank the query covers every date for that company.
        cmd = New SqlCommand(sql, db)

        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        If IsDate(TxtDesde.Text) Then cmd.Parameters.Add("@FechaInicial", SqlDbType.Date).Value = Date.Parse(TxtDesde.Text)
        If IsDate(TxtHasta.Text) Then cmd.Parameters.Add("@FechaFinal", SqlDbType.Date).Value = Date.Parse(TxtHasta.Text)
        If CodCli <> Nothing Then cmd.Parameters.Add("@CodigoCliente", SqlDbType.Int).Value = CodCli

        da = New SqlDataAdapter(cmd)

        dtDatos = New DataTable
        da.Fill(dtDatos)

        ' The grid is rebound to a fresh DataTable on every run, replacing the earlier result.
        GridDatos.SetDataBinding(dtDatos, "", True)

        ' Sumamos las columnas de importes
        Dim sumbaseO As Double = 0, sumbaseF As Double = 0, suBaseI As Double = 0
        Dim sumreciboO As Double = 0, sumreciboE As Double = 0, sumreciboL As Double = 0
        ' Passing 0.1 selects the Double overload of ParseBD, so NULL sums (for example, a client
        ' whose rows all have NULL in a column) add 0 instead of failing. "N" formats with group
        ' separators and two decimals in the current culture.
        Dim row As Object
        For Each row In dtDatos.Rows
            sumbaseO = sumbaseO + ParseBD(row("BaseOrigen"), 0.1)
            sumbaseF = sumbaseF + ParseBD(row("BaseFacturada"), 0.1)
            suBaseI = suBaseI + ParseBD(row("BaseImponible"), 0.1)
            sumreciboO = sumreciboO + ParseBD(row("ReciboOrigen"), 0.1)
            sumreciboE = sumreciboE + ParseBD(row("ReciboEmitido"), 0.1)
            sumreciboL = sumreciboL + ParseBD(row("ImporteRecibo"), 0.1)
        Next
        txtSumaBaseO.Text = sumbaseO.ToString("N")
        txtSumaBaseF.Text = sumbaseF.ToString("N")
        txtSumaBaseL.Text = suBaseI.ToString("N")
        txtSumaReciboO.Text = sumreciboO.ToString("N")
        txtSumaReciboE.Text = sumreciboE.ToString("N")
        txtSumaReciboL.Text = sumreciboL.ToString("N")

    End Sub

    ''' <summary>
    ''' Display-only formatting of numeric cells. Zero is shown blank. A non-zero value smaller than
    ''' one cent in size is shown as "0,01" or "-0,01" so it is not printed as zero; for example,
    ''' 0.004 would otherwise round to 0.00 under "N". Other values use two decimals, except column
    ''' index 17, which gets none.
    ''' </summary>
    Private Sub GridDatos_FormatText(sender As Object, e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles GridDatos.FormatText
        If IsNumeric(e.Value) Then
            Dim valor As Double
            valor = Double.Parse(e.Value)
            If valor = 0 Then
                e.Value = ""
            ElseIf valor > 0 And valor < 0.01 Then
                e.Value = "0,01"
            ElseIf valor < 0 And valor > -0.01 Then
                e.Value = "-0,01"
            Else
                ' Con formato de numeros ( ###,##)
                If e.ColIndex = 17 Then
                    e.Value = valor.ToString("N0")
                Else
                    e.Value = valor.ToString("N")
                End If
            End If
        End If
    End Sub

    Private Sub rbFecha_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If TxtDesde.Text <> "" And TxtHasta.Text <> "" Then
            MostrarDatos()
        End If
    End Sub

    Private Function RedondeoLegal(Numero As Double) As Double
        Dim Strnumero As String = Numero.ToString("N")
        Dim NumeroDou As Double = Double.Parse(Strnumero)
        Dim parte2 As Integer = Convert.ToInt16((Numero * 1000) - (NumeroDou * 1000))
        If parte2 = 5 Then NumeroDou = NumeroDou + 0.01
        Return NumeroDou
    End Function
    ' Funcion para obtener el periodo de TP a tratar en el procedure
    Private Function Checktrimestre(ByVal FechaI As Date, ByVal fechaF As Date) As String
        ' Variables Booleanas para el control de trimestres
        Dim T1 As Boolean = False
        Dim T2 As Boolean = False
        Dim T3 As Boolean = False
        Dim T4 As Boolean = False
        ' Variable de retorno
        Dim cadena As String = ""


        If FechaI.Year < fechaF.Year Then
            If fechaF.Year - FechaI.Year > 1 Then
                T1 = True
                T2 = True
                T3 = True
                T4 = True
            End If
            ' Comprobamos que trimestres se facturan
            Select Case FechaI.Month
                Case 1
                    T1 = True
                    T2 = True
                    T3 = True
                    T4 = True
                Case 2, 3, 4
                    T2 = True
                    T3 = True
                    T4 = True
                Case 5, 6, 7
                    T3 = True
                    T4 = True
                Case 8, 9, 10
                    T4 = True
            End Select
            Select Case fechaF.Month
                Case 12
                    T1 = True
                    T2 = True
                    T3 = True
                    T4 = True
                Case 9, 10, 11
                    T1 = True
                    T2 = True
                    T3 = True
                Case 6, 7, 8
                    T1 = True
                    T2 = True
                Case 3, 4, 5
                    T1 = True
            End Select
        ElseIf FechaI.Year = fechaF.Year Then
            If FechaI.Month = 1 Then
                If fechaF.Month >= 3 Then
                    T1 = True
                End If
            End If
            If FechaI.Month <= 4 Then
                If fechaF.Month >= 6 Then
                    T2 = True
                End If
            End If
            If FechaI.Month <= 7 Then
                If fechaF.Month >= 9 Then
                    T3 = True
                End If
            End If
            If FechaI.Month <= 10 Then
                If fechaF.Month = 12 Then
                    T4 = True
                End If
            End If
        End If

        If T1 = True Then
            cadena += " OR Periodo = '1T'"
        End If
        If T2 = True Then
            cadena += " OR Periodo = '2T'"
        End If
        If T3 = True Then
            cadena += " OR Periodo = '3T'"
        End If
        If T4 = True Then
            cadena += " OR Periodo = '4T'"
        End If
        Return cadena
    End Function


    ''' <summary>
    ''' Builds a new report over the rows already on screen rather than querying again. It returns
    ''' quietly when no query has run or the query returned nothing.
    ''' </summary>
    Private Sub Imprimir_Click(sender As Object, e As EventArgs) Handles Imprimir.Click
        ' Pasar los datos a la impresion. 
        Try
            If dtDatos Is Nothing Then Exit Sub
            If dtDatos.Rows.Count = 0 Then Exit Sub
            Dim rpt As New crTPConsulLiquiFacturas

            ' Formula field values are wrapped in single quotes so the report reads them as string
            ' literals. The totals are sent as the already-formatted text from the total boxes,
            ' not as numbers.
            rpt.SetDataSource(dtDatos)
            'pasamos el nombre empresa
            rpt.DataDefinition.FormulaFields.Item("Empresa").Text = "'" & NombreEmpresa & "'"
            ' The dates used by the last Visualizar are passed, so a side with no date filter prints empty.
            rpt.DataDefinition.FormulaFields.Item("FDesde").Text = "'" & DesdeConsulta & "'"
            rpt.DataDefinition.FormulaFields.Item("FHasta").Text = "'" & HastaConsulta & "'"
            rpt.DataDefinition.FormulaFields.Item("SumaBaseO").Text = "'" & txtSumaBaseO.Text & "'"
            rpt.DataDefinition.FormulaFields.Item("SumaBaseF").Text = "'" & txtSumaBaseF.Text & "'"
            rpt.DataDefinition.FormulaFields.Item("SumaBaseL").Text = "'" & txtSumaBaseL.Text & "'"
            rpt.DataDefinition.FormulaFields.Item("SumaReciboO").Text = "'" & txtSumaReciboO.Text & "'"
            rpt.DataDefinition.FormulaFields.Item("SumaReciboE").Text = "'" & txtSumaReciboE.Text & "'"
            rpt.DataDefinition.FormulaFields.Item("SumaReciboL").Text = "'" & txtSumaReciboL.Text & "'"

            ' Any report previously shown is closed and disposed before it is replaced, so
            ' repeated printing does not keep old report documents alive in the viewer.
            If TypeOf crv.ReportSource Is crTPConsulLiquiFacturas Then
                CType(crv.ReportSource, crTPConsulLiquiFacturas).Close()
                CType(crv.ReportSource, crTPConsulLiquiFacturas).Dispose()
            End If
            ' The viewer is brought in front of the grid and the window is maximised. Salir later
            ' reverses both steps.
            crv.ReportSource = rpt
            crv.Visible = True
            crv.BringToFront()
            'maximizamos, para ver el reporte a pantalla completa
            WindowState = FormWindowState.Maximized

            Exit Sub


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Overloads Function ParseBD(ByVal entrada As Object, ByVal muestra As Integer) As Integer
        Try
            If Not entrada Is Nothing AndAlso Not entrada Is DBNull.Value Then
                Return Convert.ToInt32(entrada)
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Private Overloads Function ParseBD(ByVal entrada As Object, ByVal muestra As Double) As Double
        Try
            If Not entrada Is Nothing AndAlso Not entrada Is DBNull.Value Then
                Return Convert.ToDouble(entrada)
            Else
                Return 0.0
            End If
        Catch ex As Exception
            Return 0.0
        End Try
    End Function
    Private Overloads Function ParseBD(ByVal entrada As Object, ByVal muestra As String) As String
        Try
            If Not entrada Is Nothing AndAlso Not entrada Is DBNull.Value Then
                Return Convert.ToString(entrada)
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Class

' Loads two stored-procedure results when the form opens, shows them in grids and reshapes each
' row into per-month tables that can be exported to Excel workbooks. The five form-level tables
' get their fixed columns once from crearDataTables, which must run before cargadatos fills them.
' cargadatos clears and refills those tables on each call, so reloading does not duplicate rows.
' The export button hands every non-empty table to ExcelLineas, which builds a timestamped path
' and passes it to ExcelDataTable to write with ClosedXML and open. Each step catches its own
' errors and shows them in a message box instead of passing them on.
Imports ClosedXML.Excel

Public Class frmAnexoImpactoCOVID
    ''' <summary>
    ''' Reshaped copies shared between loading and export. The Sus tables come from ANEXO_Suspension
    ''' and the Mod tables from ANEXO_Modificacion. R holds the Reg_ month columns and Pot holds the
    ''' PotFact_ columns; 19 or 20 matches the year suffix of the source columns.
    ''' </summary>
    Dim dtAnexoSus_Pot As New DataTable
    Dim dtAnexoSus_R As New DataTable
    Dim dtAnexoMod_Pot20 As New DataTable
    Dim dtAnexoMod_Pot19 As New DataTable
    Dim dtAnexoMod_R As New DataTable

    ''' <summary>
    ''' The schema must exist before rows are copied, so these two calls must stay in this order. An
    ''' exception in crearDataTables is caught inside it, so cargadatos still runs.
    ''' </summary>
    Private Sub frmAnexoImpactoCOVID_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            crearDataTables()
            cargadatos()

        Catch ex As Exception

            MessageBox.Show(Err.Description, "Welnerio")

        End Try

    End Sub

    Private Sub btnSalir_Click(sender As Object, e As EventArgs) Handles btnSalir.Click
        ' An error while closing is shown, and execution resumes at the statement after Me.Close,
        ' which is Exit Sub.
        On Error GoTo Error_control
        Me.Close()

        Exit Sub
Error_control:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds the same layout to each of the five tables: a String TarifaPeaje column plus six Double
    ''' month columns. A second call on the same instance would make Columns.Add fail on duplicate
    ''' names, so it is called only from Load.
    ''' </summary>
    Public Sub crearDataTables()

        Try

            dtAnexoSus_R.Columns.Add("TarifaPeaje", Type.GetType("System.String"))
            dtAnexoSus_R.Columns.Add("abr-20", Type.GetType("System.Double"))
            dtAnexoSus_R.Columns.Add("may-20", Type.GetType("System.Double"))
            dtAnexoSus_R.Columns.Add("jun-20", Type.GetType("System.Double"))
            dtAnexoSus_R.Columns.Add("jul-20", Type.GetType("System.Double"))
            dtAnexoSus_R.Columns.Add("ago-20", Type.GetType("System.Double"))
            dtAnexoSus_R.Columns.Add("sep-20", Type.GetType("System.Double"))

            dtAnexoSus_Pot.Columns.Add("TarifaPeaje", Type.GetType("System.String"))
            dtAnexoSus_Pot.Columns.Add("abr-19", Type.GetType("System.Double"))
            dtAnexoSus_Pot.Columns.Add("may-19", Type.GetType("System.Double"))
            dtAnexoSus_Pot.Columns.Add("jun-19", Type.GetType("System.Double"))
            dtAnexoSus_Pot.Columns.Add("jul-19", Type.GetType("System.Double"))
            dtAnexoSus_Pot.Columns.Add("ago-19", Type.GetType("System.Double"))
            dtAnexoSus_Pot.Columns.Add("sep-19", Type.GetType("System.Double"))

            dtAnexoMod_R.Columns.Add("TarifaPeaje", Type.GetType("System.String"))
            dtAnexoMod_R.Columns.Add("abr-20", Type.GetType("System.Double"))
            dtAnexoMod_R.Columns.Add("may-20", Type.GetType("System.Double"))
            dtAnexoMod_R.Columns.Add("jun-20", Type.GetType("System.Double"))
            dtAnexoMod_R.Columns.Add("jul-20", Type.GetType("System.Double"))
            dtAnexoMod_R.Columns.Add("ago-20", Type.GetType("System.Double"))
            dtAnexoMod_R.Columns.Add("sep-20", Type.GetType("System.Double"))

            dtAnexoMod_Pot19.Columns.Add("TarifaPeaje", Type.GetType("System.String"))
            dtAnexoMod_Pot19.Columns.Add("abr-19", Type.GetType("System.Double"))
            dtAnexoMod_Pot19.Columns.Add("may-19", Type.GetType("System.Double"))
            dtAnexoMod_Pot19.Columns.Add("jun-19", Type.GetType("System.Double"))
            dtAnexoMod_Pot19.Columns.Add("jul-19", Type.GetType("System.Double"))
            dtAnexoMod_Pot19.Columns.Add("ago-19", Type.GetType("System.Double"))
            dtAnexoMod_Pot19.Columns.Add("sep-19", Type.GetType("System.Double"))

            dtAnexoMod_Pot20.Columns.Add("TarifaPeaje", Type.GetType("System.String"))
            dtAnexoMod_Pot20.Columns.Add("abr-20", Type.GetType("System.Double"))
            dtAnexoMod_Pot20.Columns.Add("may-20", Type.GetType("System.Double"))
            dtAnexoMod_Pot20.Columns.Add("jun-20", Type.GetType("System.Double"))
            dtAnexoMod_Pot20.Columns.Add("jul-20", Type.GetType("System.Double"))
            dtAnexoMod_Pot20.Columns.Add("ago-20", Type.GetType("System.Double"))
            dtAnexoMod_Pot20.Columns.Add("sep-20", Type.GetType("System.Double"))

        Catch ex As Exception

            MessageBox.Show(Err.Description, "Welnerio")

        End Try

    End Sub

    ''' <summary>
    ''' Fills each procedure result into a local table, clears the matching form-level tables and
    ''' copies each source row into one row of every reshaped table. One source row therefore yields
    ''' two rows for suspension and three for modification. A source column missing from a result
    ''' throws into the single Catch. That skips everything after it, including the second procedure
    ''' when the first fails, and can leave already-cleared tables only partly refilled.
    ''' </summary>
    Public Sub cargadatos()

        Try

            Dim dt_ANEXO_Suspension As New DataTable

            Dim dtANEXO_Modificacion As New DataTable


            Dim newrow As DataRow

            Using daANEXO_Suspension As New SqlClient.SqlDataAdapter("ANEXO_Suspension", db)

                daANEXO_Suspension.SelectCommand.CommandType = CommandType.StoredProcedure
                ' The timeout is in seconds, so a slow procedure gets up to five minutes before
                ' Fill throws.
                daANEXO_Suspension.SelectCommand.CommandTimeout = 300
                daANEXO_Suspension.Fill(dt_ANEXO_Suspension)

                ' Clearing comes after Fill succeeds, so a failed query keeps the previous rows.
                ' Clearing also stops a repeated load from appending duplicates.
                dtAnexoSus_R.Rows.Clear()
                dtAnexoSus_Pot.Rows.Clear()

                For I As Integer = 0 To dt_ANEXO_Suspension.Rows.Count - 1

                    newrow = dtAnexoSus_R.NewRow()

                    ' Values are assigned as Object. DBNull is accepted in the Double columns, but
                    ' a value that cannot be converted to Double throws.
                    newrow("TarifaPeaje") = dt_ANEXO_Suspension.Rows(I)("TarifaPeaje")
                    newrow("abr-20") = dt_ANEXO_Suspension.Rows(I)("Reg_Abril_20")
                    newrow("may-20") = dt_ANEXO_Suspension.Rows(I)("Reg_Mayo_20")
                    newrow("jun-20") = dt_ANEXO_Suspension.Rows(I)("Reg_Junio_20")
                    newrow("jul-20") = dt_ANEXO_Suspension.Rows(I)("Reg_Julio_20")
                    newrow("ago-20") = dt_ANEXO_Suspension.Rows(I)("Reg_Agosto_20")
                    newrow("sep-20") = dt_ANEXO_Suspension.Rows(I)("Reg_Septiembre_20")

                    dtAnexoSus_R.Rows.Add(newrow)

                    newrow = dtAnexoSus_Pot.NewRow()

                    newrow("TarifaPeaje") = dt_ANEXO_Suspension.Rows(I)("TarifaPeaje")
                    newrow("abr-19") = dt_ANEXO_Suspension.Rows(I)("PotFact_Abril_19")
                    newrow("may-19") = dt_ANEXO_Suspension.Rows(I)("PotFact_Mayo_19")
                    newrow("jun-19") = dt_ANEXO_Suspension.Rows(I)("PotFact_Junio_19")
                    newrow("jul-19") = dt_ANEXO_Suspension.Rows(I)("PotFact_Julio_19")
                    newrow("ago-19") = dt_ANEXO_Suspension.Rows(I)("PotFact_Agosto_19")
                    newrow("sep-19") = dt_ANEXO_Suspension.Rows(I)("PotFact_Septiembre_19")

                    dtAnexoSus_Pot.Rows.Add(newrow)

                Next

                ' The grids are rebound even on an empty result, so they stay in step with the
                ' reshaped tables cleared above.
                ' The grids are bound to the raw procedure result, not to the reshaped tables;
                ' the Excel export reads only the reshaped tables, so grid columns come from
                ' the procedure while export columns come from crearDataTables.
                GridPotFactSus.SetDataBinding(dt_ANEXO_Suspension, "", True)
                GridRegMesSus.SetDataBinding(dt_ANEXO_Suspension, "", True)

            End Using

            ' This block is reached only when the suspension block finished without an exception.
            Using daANEXO_Modificacion As New SqlClient.SqlDataAdapter("ANEXO_Modificacion", db)

                daANEXO_Modificacion.SelectCommand.CommandType = CommandType.StoredProcedure
                daANEXO_Modificacion.SelectCommand.CommandTimeout = 300
                daANEXO_Modificacion.Fill(dtANEXO_Modificacion)

                dtAnexoMod_R.Rows.Clear()
                dtAnexoMod_Pot19.Rows.Clear()
                dtAnexoMod_Pot20.Rows.Clear()

                ' This is the same per-row copy as above, but each source row also feeds a third
                ' table from the 2020 PotFact_ columns.
                For I As Integer = 0 To dtANEXO_Modificacion.Rows.Count - 1

                    newrow = dtAnexoMod_R.NewRow()

                    newrow("TarifaPeaje") = dtANEXO_Modificacion.Rows(I)("TarifaPeaje")
                    newrow("abr-20") = dtANEXO_Modificacion.Rows(I)("Reg_Abril_20")
                    newrow("may-20") = dtANEXO_Modificacion.Rows(I)("Reg_Mayo_20")
                    newrow("jun-20") = dtANEXO_Modificacion.Rows(I)("Reg_Junio_20")
                    newrow("jul-20") = dtANEXO_Modificacion.Rows(I)("Reg_Julio_20")
                    newrow("ago-20") = dtANEXO_Modificacion.Rows(I)("Reg_Agosto_20")
                    newrow("sep-20") = dtANEXO_Modificacion.Rows(I)("Reg_Septiembre_20")

                    dtAnexoMod_R.Rows.Add(newrow)

                    newrow = dtAnexoMod_Pot19.NewRow()

                    newrow("TarifaPeaje") = dtANEXO_Modificacion.Rows(I)("TarifaPeaje")
                    newrow("abr-19") = dtANEXO_Modificacion.Rows(I)("PotFact_Abril_19")
                    newrow("may-19") = dtANEXO_Modificacion.Rows(I)("PotFact_Mayo_19")
                    newrow("jun-19") = dtANEXO_Modificacion.Rows(I)("PotFact_Junio_19")
                    newrow("jul-19") = dtANEXO_Modificacion.Rows(I)("PotFact_Julio_19")
                    newrow("ago-19") = dtANEXO_Modificacion.Rows(I)("PotFact_Agosto_19")
                    newrow("sep-19") = dtANEXO_Modificacion.Rows(I)("PotFact_Septiembre_19")

                    dtAnexoMod_Pot19.Rows.Add(newrow)

                    newrow = dtAnexoMod_Pot20.NewRow()

                    newrow("TarifaPeaje") = dtANEXO_Modificacion.Rows(I)("TarifaPeaje")
                    newrow("abr-20") = dtANEXO_Modificacion.Rows(I)("PotFact_Abril_20")
                    newrow("may-20") = dtANEXO_Modificacion.Rows(I)("PotFact_Mayo_20")
                    newrow("jun-20") = dtANEXO_Modificacion.Rows(I)("PotFact_Junio_20")
                    newrow("jul-20") = dtANEXO_Modificacion.Rows(I)("PotFact_Julio_20")
                    newrow("ago-20") = dtANEXO_Modificacion.Rows(I)("PotFact_Agosto_20")
                    newrow("sep-20") = dtANEXO_Modificacion.Rows(I)("PotFact_Septiembre_20")

                    dtAnexoMod_Pot20.Rows.Add(newrow)

                Next

                ' All three grids share one source table, so each grid shows every column the
                ' procedure returns.
                GridRegMod.SetDataBinding(dtANEXO_Modificacion, "", True)
                GridPotFactMod19.SetDataBinding(dtANEXO_Modificacion, "", True)
                GridPotFactMod20.SetDataBinding(dtANEXO_Modificacion, "", True)

            End Using

        Catch ex As Exception

            MessageBox.Show(Err.Description, "Welnerio")

        End Try

    End Sub

    ''' <summary>
    ''' Reloads from both procedures. The clears inside cargadatos keep the export tables from
    ''' growing on each click.
    ''' </summary>
    Private Sub btnDescargaPrecios_Click(sender As Object, e As EventArgs) Handles btnDescargaPrecios.Click
        Try

            cargadatos()

        Catch ex As Exception

            MessageBox.Show(Err.Description, "Welnerio")

        End Try

    End Sub

    ''' <summary>
    ''' Exports each non-empty reshaped table to its own workbook and opens it, so one click can
    ''' write and open up to five files. Empty tables are skipped because ExcelDataTable would
    ''' otherwise try to save a workbook with no sheet. ExcelDataTable catches its own errors, so
    ''' one failed export does not stop the later ones.
    ''' </summary>
    Private Sub btnCalculoIndependientePorClase_Click(sender As Object, e As EventArgs) Handles btnCalculoIndependientePorClase.Click
        Try
            If dtAnexoSus_R.Rows.Count <> 0 Then

                ExcelLineas(dtAnexoSus_R, "Suspension_Numero_registros", "Suspensión suministro")

            End If

            If dtAnexoSus_Pot.Rows.Count <> 0 Then

                ExcelLineas(dtAnexoSus_Pot, "Suspension_PotenciaFacturada", "Suspensión suministro")

            End If

            If dtAnexoMod_R.Rows.Count <> 0 Then

                ExcelLineas(dtAnexoMod_R, "Modificacion_Numero_registros", "Modificación suministro")

            End If

            ' The 2020 modification table is written before the 2019 one. All three modification
            ' files use the same sheet name, each in its own workbook.
            If dtAnexoMod_Pot20.Rows.Count <> 0 Then

                ExcelLineas(dtAnexoMod_Pot20, "Modificacion_PotenciaFacturada_2020", "Modificación suministro")

            End If

            If dtAnexoMod_Pot19.Rows.Count <> 0 Then

                ExcelLineas(dtAnexoMod_Pot19, "Modificacion_PotenciaFacturada_2019", "Modificación suministro")

            End If

        Catch ex As Exception

            MessageBox.Show(Err.Description, "Welnerio")

        End Try
    End Sub

    ''' <summary>
    ''' Builds the path from AppPath(True), the report name and a timestamp: two underscores, then
    ''' day, month, four-digit year, an underscore, 24-hour hour and minutes. It always asks for the
    ''' file to be opened. Two exports of the same report within one minute get the same path.
    ''' </summary>
    Public Sub ExcelLineas(tabla As DataTable, Informe As String, Nombrehoja As String)
        ExcelDataTable(tabla, AppPath(True) & Informe & Format(Now(), "__ddMMyyyy_HHmm") & ".xlsx", True, Nombrehoja)

    End Sub

    ''' <summary>
    ''' Writes dtExportar as a single worksheet named NombreHoja, using the column names as the
    ''' header row. It then saves to RutaGrabar and, when AbrirExcel is set, starts the saved file
    ''' through Process.Start.
    ''' </summary>
    Public Sub ExcelDataTable(dtExportar As DataTable, RutaGrabar As String, AbrirExcel As Boolean, NombreHoja As String)

        Try

            Using wb As New XLWorkbook

            If dtExportar.Rows.Count > 0 Then

                wb.Worksheets.Add(dtExportar, NombreHoja)

            End If

            ' The save happens inside the Using block so the workbook is disposed after writing.
            ' Opening the file comes only after disposal.
            wb.SaveAs(RutaGrabar)

            End Using

            If AbrirExcel Then

                System.Diagnostics.Process.Start(RutaGrabar)

            End If

        Catch ex As Exception
            ' Unlike the other handlers, this shows ex.Message. The error is not rethrown, so the
            ' caller continues with its next export.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub


End Class

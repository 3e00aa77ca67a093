Imports System.IO
Imports System.Reflection
Imports ClosedXML.Excel

''' <summary>
''' Each test builds its own store folder in the temp path with the three tab-separated tables the
''' form reads, points the data layer at it, runs the private export through reflection and then
''' checks the workbook left in the exports folder.
''' </summary>
Public Class ExcelBookTests

    ''' <summary>The postcode listing export (ExportarInfoExcelListadoMunicipios) writes its C1XLBook to
    ''' ExportacionesListadoTarifa; the saved file reopens with a header of the point's fields and its values.</summary>
    <Fact>
    Public Sub ListadoMunicipiosExportReopensWithTheSameCells()
        ' The GUID suffix gives each run its own store folder, so runs never read each other's
        ' tables and the whole folder can be deleted afterwards.
        Dim store As String = Path.Combine(Path.GetTempPath(), "sips-xl-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(store, "sips"))
        ' Each line holds the point's CUPS, a field name and its value, separated by tabs; these
        ' two values are what the asserts later read back from row 2.
        File.WriteAllText(Path.Combine(store, "sips", "Datos.tsv"), "ES0021000000000001AB" & vbTab & "codigoPostalPS" & vbTab & "46001" & vbLf &
                          "ES0021000000000001AB" & vbTab & "municipioPS" & vbTab & "Valencia" & vbLf)
        ' LOPD and Consumos are created empty, so the store has all three tables while only Datos
        ' carries data.
        File.WriteAllText(Path.Combine(store, "sips", "LOPD.tsv"), "")
        File.WriteAllText(Path.Combine(store, "sips", "Consumos.tsv"), "")
        ' Datos is reached by name through reflection; nombreBD is set to "sips" to match the
        ' subfolder created above.
        Dim datos As Type = GetType(Global.SIPS.SIPS).Assembly.GetType("SIPS.Datos")
        datos.GetField("nombreBD").SetValue(Nothing, "sips")
        ' The export folder is AppPath(True) with ExportacionesListadoTarifa appended directly,
        ' and the saved file is looked for there after the export.
        Dim carpeta As String = datos.GetMethod("AppPath").Invoke(Nothing, New Object() {True}) & "ExportacionesListadoTarifa"

        Dim form As New Global.SIPS.SIPS()
        form.Client = Hypertable.Context.Create(store).CreateClient()
        Dim abonado As New Global.SIPS.SIPS.Abonado With {.CUPS = "ES0021000000000001AB"}
        ' One page holding one subscriber with only CUPS set; the postcode and municipality
        ' asserted later exist only in the store.
        form.toddoV1 = New Global.SIPS.SIPS.Todo With {.Paginas = New List(Of Global.SIPS.SIPS.Pagina) From {
            New Global.SIPS.SIPS.Pagina With {.nPagina = 1, .Abonados = New List(Of Global.SIPS.SIPS.Abonado) From {abonado}}}}
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        ' ReportProgress throws InvalidOperationException when WorkerReportsProgress is False, so
        ' this is switched on before the export runs on the form's worker.
        CType(GetType(Global.SIPS.SIPS).GetProperty("ListaMunicipiosBG", flags).GetValue(form), ComponentModel.BackgroundWorker).WorkerReportsProgress = True
        ' The postcode names the file, so a run finds its own file among those of other runs.
        Dim cp As Integer = New Random().Next(100000, 999999)
        ' Random.Next excludes its upper bound, so cp is always six digits; 482913, for example,
        ' is found as "SIPS - 482913*.xlsx".
        GetType(Global.SIPS.SIPS).GetField("CP_desde", flags).SetValue(form, cp)

        ' Any message box the export shows is closed and reported, so a failure cannot hang the run.
        Dim mensajes As New List(Of String)
        ' A WinForms timer ticks on this thread, so it fires only while a modal loop such as a
        ' message box pumps messages during the synchronous Invoke.
        Using cierre As New Timer With {.Interval = 200}
            AddHandler cierre.Tick, Sub()
                                        ' ToList takes a copy first, because closing a form
                                        ' changes OpenForms while it is being enumerated.
                                        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                            If f IsNot form Then mensajes.Add(f.Text) : f.Close()
                                        Next
                                    End Sub
            cierre.Start()
            ' Invoke runs the export synchronously; an exception thrown inside it reaches the test
            ' wrapped in TargetInvocationException.
            GetType(Global.SIPS.SIPS).GetMethod("ExportarInfoExcelListadoMunicipios", flags).Invoke(form, Nothing)
        End Using
        Assert.Empty(mensajes)

        ' Single fails when there is no file for this postcode, and also when there is more than
        ' one, such as a leftover from an earlier run that drew the same number.
        Dim fichero As String = Directory.GetFiles(carpeta, "SIPS - " & cp & "*.xlsx").Single()
        Try
            Using libro As New XLWorkbook(fichero)
                Dim hoja As IXLWorksheet = libro.Worksheet(1)
                ' The expected header is the names GetProperties returns for the subscriber, in
                ' that order, starting at column 1.
                Dim nombres As String() = abonado.GetProperties().Select(Function(p) p.Name).ToArray()
                Assert.Equal(nombres, Enumerable.Range(1, nombres.Length).Select(Function(c) hoja.Cell(1, c).GetString()).ToArray())
                ' IndexOf is zero-based and columns are one-based, so the name at index 2 is read
                ' from cell (2, 3).
                Dim valor = Function(campo As String) hoja.Cell(2, Array.IndexOf(nombres, campo) + 1).GetString()
                Assert.Equal("ES0021000000000001AB", valor("CUPS"))
                Assert.Equal("46001", valor("codigoPostalPS"))
                Assert.Equal("Valencia", valor("municipioPS"))
                Assert.Equal(XLAlignmentHorizontalValues.Center, hoja.Row(1).Style.Alignment.Horizontal)
            End Using
        Finally
            ' The exports folder lies outside the store, so the file must be deleted on its own
            ' before the store folder is removed.
            File.Delete(fichero)
            Directory.Delete(store, True)
            form.Dispose()
        End Try
    End Sub

    ''' <summary>The LOPD tab's listing exports that tab's pages (toddoV1) while the search tab shows its
    ''' second page (paginaMostrada = 1, beyond the LOPD tab's only page).</summary>
    <Fact>
    Public Sub ListadoMunicipiosExportaConLaBusquedaEnOtraPagina()
        Dim store As String = Path.Combine(Path.GetTempPath(), "sips-xl-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(store, "sips"))
        ' All three tables are empty, so the CUPS asserted below can only come from the page list
        ' in toddoV1.
        For Each tabla In {"Datos", "LOPD", "Consumos"}
            File.WriteAllText(Path.Combine(store, "sips", tabla & ".tsv"), "")
        Next
        Dim datos As Type = GetType(Global.SIPS.SIPS).Assembly.GetType("SIPS.Datos")
        datos.GetField("nombreBD").SetValue(Nothing, "sips")
        Dim carpeta As String = datos.GetMethod("AppPath").Invoke(Nothing, New Object() {True}) & "ExportacionesListadoTarifa"
        Dim form As New Global.SIPS.SIPS()
        form.Client = Hypertable.Context.Create(store).CreateClient()
        form.toddoV1 = New Global.SIPS.SIPS.Todo With {.Paginas = New List(Of Global.SIPS.SIPS.Pagina) From {
            New Global.SIPS.SIPS.Pagina With {.nPagina = 1, .Abonados = New List(Of Global.SIPS.SIPS.Abonado) From {New Global.SIPS.SIPS.Abonado With {.CUPS = "ES0021000000000001AB"}}}}}
        ' Index 1 is past toddoV1's single page, and the test expects the export to ignore it.
        form.paginaMostrada = 1
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        CType(GetType(Global.SIPS.SIPS).GetProperty("ListaMunicipiosBG", flags).GetValue(form), ComponentModel.BackgroundWorker).WorkerReportsProgress = True
        Dim cp As Integer = New Random().Next(100000, 999999)
        GetType(Global.SIPS.SIPS).GetField("CP_desde", flags).SetValue(form, cp)
        Dim mensajes As New List(Of String)
        Using cierre As New Timer With {.Interval = 200}
            AddHandler cierre.Tick, Sub()
                                        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                            If f IsNot form Then mensajes.Add(f.Text) : f.Close()
                                        Next
                                    End Sub
            cierre.Start()
            GetType(Global.SIPS.SIPS).GetMethod("ExportarInfoExcelListadoMunicipios", flags).Invoke(form, Nothing)
        End Using
        ' The asserts sit inside Try so the store and form are cleaned up even when no file is
        ' found; the file is deleted only once it has been found.
        Try
            Assert.Empty(mensajes)
            Dim fichero As String = Directory.GetFiles(carpeta, "SIPS - " & cp & "*.xlsx").Single()
            Using libro As New XLWorkbook(fichero)
                ' Row 2 is the first data row, and Contains searches every used cell rather than
                ' one fixed column.
                Assert.Contains("ES0021000000000001AB", libro.Worksheet(1).Row(2).CellsUsed().Select(Function(c) c.GetString()))
            End Using
            File.Delete(fichero)
        Finally
            Directory.Delete(store, True)
            form.Dispose()
        End Try
    End Sub

End Class

Imports System.IO
Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>The transfer log export (ExportarAExcel) through the Excel automation stand-in.</summary>
Public Class ExcelInteropTests

    ''' <summary>
    ''' The export runs on a live form, and the workbook it leaves open in m_Excel is saved, then
    ''' reopened in a new Excel application to check header text, bold and values.
    ''' </summary>
    <Fact>
    Public Sub ExportarAExcelDejaUnLibroQueSeGuardaYReabreConSusValores()
        ' The columns of the transfer log as btnTraspasoALTAS reads them, plus RESULTADO.
        Dim log As New DataTable
        log.Columns.Add("CUPS") : log.Columns.Add("CODABONADO", GetType(Integer)) : log.Columns.Add("TARIFA")
        log.Columns.Add("emppeaje") : log.Columns.Add("RESULTADO")
        ' RESULTADO is DBNull, which gives an empty cell; CODABONADO is an Integer column, and
        ' Excel returns the number as the Double 123.0.
        log.Rows.Add("ES0021000000000001AB", 123, "2.0", "0021", DBNull.Value)
        ' The culture is restored in Finally, so a culture the export leaves changed cannot leak
        ' into later tests.
        Dim cultura = Threading.Thread.CurrentThread.CurrentCulture
        ' File.Delete in Finally does nothing when SaveAs never created the file.
        Dim fichero = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xlsx")
        Try
            Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
            Dim mensajes As New List(Of String)
            Using f As New Global.SIPS.SIPS, vigilante As New Timer With {.Interval = 100}
                ' ExportarAExcel shows each error in a message box and goes on: the timer (ticking in that box's loop) notes and closes it.
                AddHandler vigilante.Tick, Sub()
                                               ' Message boxes are matched by form type name, and
                                               ' their text is read from the private msgbox_text
                                               ' field with the same NonPublic and Instance flags.
                                               For Each m In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                                   mensajes.Add(CStr(m.GetType().GetField("msgbox_text", flags).GetValue(m)))
                                                   m.Close()
                                               Next
                                           End Sub
                vigilante.Start()
                GetType(Global.SIPS.SIPS).GetMethod("ExportarAExcel", flags).Invoke(f, {log})
                Assert.Empty(mensajes)
                Dim excelAbierto = CType(GetType(Global.SIPS.SIPS).GetField("m_Excel", flags).GetValue(f), Excel.Application)
                Assert.True(excelAbierto.Visible)
                ' The workbook is saved inside the Using, while the form holding m_Excel is still
                ' alive.
                excelAbierto.Workbooks(1).SaveAs(fichero)
            End Using
            Dim hoja = New Excel.Application().Workbooks.Open(fichero).Worksheets(1)
            Assert.Equal({"CUPS", "CODABONADO", "TARIFA", "emppeaje", "RESULTADO"}, {"A1", "B1", "C1", "D1", "E1"}.Select(Function(c) CStr(hoja.Range(c).Value)))
            Assert.True(CBool(hoja.Range("A1").Font.Bold))
            Assert.Equal("ES0021000000000001AB", hoja.Range("A2").Value)
            Assert.Equal(123.0, hoja.Range("B2").Value)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = cultura
            File.Delete(fichero)
        End Try
    End Sub

    <Fact>
    Public Sub ExportarAExcelDevuelveLaCulturaDelSistema()
        Dim log As New DataTable
        log.Columns.Add("CUPS") : log.Columns.Add("RESULTADO")
        log.Rows.Add("ES0021000000000001AB", "OK")
        Dim cultura = Threading.Thread.CurrentThread.CurrentCulture
        Try
            ' A known culture is set before the call, so comparing its name afterwards shows
            ' whether the export leaves the thread culture as it found it.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
            Using f As New Global.SIPS.SIPS
                GetType(Global.SIPS.SIPS).GetMethod("ExportarAExcel", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {log})
            End Using
            Assert.Equal("en-US", Threading.Thread.CurrentThread.CurrentCulture.Name)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = cultura
        End Try
    End Sub

End Class

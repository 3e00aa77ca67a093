' Finds supply-point row keys in the Hypertable table "Datos" and stores them in toddo as Abonado
' entries split into pages. If the CUPS box is filled, it looks up rows by key directly. Otherwise
' it works in two stages. First it reads row keys from one combined index column, chosen by which
' filter boxes hold real text. Then it rescans those rows, using value patterns on the city and
' province columns to narrow them. Every search reports progress and checks for cancellation
' through CargarGridBG, and conTotal ends as the number of codes kept. A second worker handler
' runs cargarListaMunicipios and shows any error the same way.
Imports CL = Microsoft.VisualBasic.Collection
Imports C1.C1Excel
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports ht4n
Imports Hypertable

Partial Public Class SIPS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cancellation is checked only after cargarListaMunicipios returns, so a cancel request during
    ''' the load still lets it finish before e.Cancel is set. Because exceptions are caught here,
    ''' RunWorkerCompleted sees no e.Error.
    ''' </summary>
    Private Sub ListaMunicipiosBG_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ListaMunicipiosBG.DoWork
        Try
            cargarListaMunicipios()
            If ListaMunicipiosBG.CancellationPending Then
                e.Cancel = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Fills toddo with the codes that match the filter boxes. The CUPS box wins over every other
    ''' box. Otherwise an index scan collects candidate row keys in listaCups, and a final keys-only
    ''' scan over those rows turns them into paged Abonado entries.
    ''' </summary>
    Private Sub cargarDatos()
        Try
            ' Every progress call here passes 0 as the percentage; only the state text changes.
            CargarGridBG.ReportProgress(0, "Conectando a la base de datos...")
            conectarHT()
            ' conTotal is only increased in the final loop, so after a full run it equals the
            ' number of Abonado entries added.
            conTotal = 0
            Dim ns As INamespace = Client.OpenNamespace(nombreBD)

            ' The table field is reused by every scanner below, including the final one.
            table = ns.OpenTable("Datos")
            Dim scanSpec1 As New ScanSpec()
            ' Only row keys are read from any scan in this method, so cell values are never
            ' fetched.
            scanSpec1.KeysOnly = True
            scanSpec1.ScanAndFilter = True

            ' This cap limits the CUPS lookup and each index scan to NResultados rows. The
            ' ScanSpec rebuilt from listaCups further down does not set it, so the final scan
            ' returns every collected row.
            scanSpec1.MaxRows = NResultados
            ' When True, the CUPS box alone decides the search and every other box is ignored.
            Dim filtrosSimples As Boolean = False


            ' The placeholder text counts as empty, the same test every filter box gets below.
            If txtFiltroCUPS.Text <> "" And txtFiltroCUPS.Text <> "CUPS..." Then
                filtrosSimples = True
                ' A 20-character entry is taken as a full code and looked up as one exact row key.
                If txtFiltroCUPS.Text.Length = 20 Then
                    scanSpec1.AddRow(txtFiltroCUPS.Text.ToUpper)
                ElseIf txtFiltroCUPS.Text.Length > 20 Then
                    ' Longer input is cut to its first 20 characters, so a 22-character entry
                    ' loses its last two characters before the exact lookup.
                    scanSpec1.AddRow(txtFiltroCUPS.Text.Substring(0, 20).ToUpper)
                Else
                    ' Shorter input becomes a row-key pattern that matches anywhere in the key.
                    ' For example, "es00" becomes "(?i:ES00)" and matches every key containing
                    ' ES00. Regex symbols typed by the user are not escaped.
                    scanSpec1.RowRegex = "(?i:" & txtFiltroCUPS.Text.ToUpper & ")"
                End If


            End If

            ' Row keys gathered by whichever index scan runs; they become the row set of the final
            ' scan.
            Dim listaCups As New List(Of String)
            If filtrosSimples = False Then

                ' True when the index used holds neither city nor province, so both still have to
                ' be checked by value pattern afterwards.
                Dim distriTarifaCPbool As Boolean = False
                ' 0 means no city or province index was used. 1 means the index held the city, so
                ' only a province pattern may remain. 2 means the index held the province while
                ' the city box was empty, so no pattern is added later.
                Dim distriCiudad As Integer = 0 'para realizar en la primera o segunda iteración del scanner
                ' Branches run from most to least specific, and only the first whose boxes are all
                ' filled is scanned. The index value is the box texts joined with no separator:
                ' distributor "D", tariff "T1" and postal code "28001" are searched as exactly
                ' "DT128001".
                If txtDis.Text <> "" And txtDis.Text <> "Distribuidora..." And txtTar.Text <> "" And txtTar.Text <> "Tarifa..." And txtFiltroCP.Text <> "" And txtFiltroCP.Text <> "CP..." Then
                    distriTarifaCPbool = True
                    Dim cp As New ColumnPredicate()
                    cp.ColumnFamily = "distriTarifaCP"
                    ' These texts are not uppercased, unlike the city and province values below,
                    ' and the match is exact, so their case must equal the stored value.
                    cp.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtDis.Text & txtTar.Text & txtFiltroCP.Text)
                    cp.Match = MatchKind.Exact
                    scanSpec1.AddColumnPredicate(cp)
                    ' Using disposes the scanner even when a cancellation leaves the method
                    ' through Exit Sub.
                    Using s As ITableScanner = table.CreateScanner(scanSpec1)

                    CargarGridBG.ReportProgress(0, "     Filtrando la informacion...")

                    Dim cell As New Cell()

                    ' Next refills the same Cell object on each call and returns False when the
                    ' scan is exhausted.
                    While s.Next(cell)

                        listaCups.Add(cell.Key.Row)
                        CargarGridBG.ReportProgress(0, " Filtrando la informacion...(" & listaCups.Count & ")")
                        ' A cancellation returns at once without building toddo, so toddo keeps
                        ' whatever the previous search left. Nothing in this method sets e.Cancel.
                        If CargarGridBG.CancellationPending Then
                            Exit Sub
                        End If
                    End While


                    End Using
                ElseIf txtDis.Text <> "" And txtTar.Text <> "" And txtDis.Text <> "Distribuidora..." And txtTar.Text <> "Tarifa..." Then
                    ' Used when the distributor and tariff are filled but not all three of
                    ' distributor, tariff and postal code.
                    distriTarifaCPbool = True
                    Dim cp As New ColumnPredicate()
                    cp.ColumnFamily = "distriTarifa"
                    cp.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtDis.Text & txtTar.Text)
                    cp.Match = MatchKind.Exact
                    scanSpec1.AddColumnPredicate(cp)
                    Using s As ITableScanner = table.CreateScanner(scanSpec1)

                    CargarGridBG.ReportProgress(0, "     Filtrando la informacion...")

                    Dim cell As New Cell()

                    While s.Next(cell)

                        listaCups.Add(cell.Key.Row)

                        CargarGridBG.ReportProgress(0, " Filtrando la informacion...(" & listaCups.Count & ")")
                        If CargarGridBG.CancellationPending Then
                            Exit Sub
                        End If
                    End While

                    End Using
                ElseIf txtDis.Text <> "" And txtFiltroCP.Text <> "" And txtDis.Text <> "Distribuidora..." And txtFiltroCP.Text <> "CP..." Then
                    ' Distributor and postal code index, reached only when the tariff is missing.
                    distriTarifaCPbool = True
                    Dim cp As New ColumnPredicate()
                    cp.ColumnFamily = "distriCP"
                    cp.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtDis.Text & txtFiltroCP.Text)
                    cp.Match = MatchKind.Exact
                    scanSpec1.AddColumnPredicate(cp)
                    Using s As ITableScanner = table.CreateScanner(scanSpec1)

                    CargarGridBG.ReportProgress(0, "     Filtrando la informacion...")

                    Dim cell As New Cell()

                    While s.Next(cell)

                        listaCups.Add(cell.Key.Row)

                        CargarGridBG.ReportProgress(0, " Filtrando la informacion...(" & listaCups.Count & ")")
                        If CargarGridBG.CancellationPending Then
                            Exit Sub
                        End If
                    End While
                    End Using
                ElseIf txtTar.Text <> "" And txtFiltroCP.Text <> "" And txtTar.Text <> "Tarifa..." And txtFiltroCP.Text <> "CP..." Then
                    ' Tariff and postal code index, reached only when the distributor is missing.
                    distriTarifaCPbool = True
                    Dim cp As New ColumnPredicate()
                    cp.ColumnFamily = "tarifaCP"
                    cp.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtTar.Text & txtFiltroCP.Text)
                    cp.Match = MatchKind.Exact
                    scanSpec1.AddColumnPredicate(cp)
                    Using s As ITableScanner = table.CreateScanner(scanSpec1)

                    CargarGridBG.ReportProgress(0, "     Filtrando la informacion...")

                    Dim cell As New Cell()

                    While s.Next(cell)

                        listaCups.Add(cell.Key.Row)

                        CargarGridBG.ReportProgress(0, " Filtrando la informacion...(" & listaCups.Count & ")")
                        If CargarGridBG.CancellationPending Then
                            Exit Sub
                        End If
                    End While

                    End Using
                End If
                ' Second tier, reached only when no pair from the first tier applied. For each
                ' partner box the city index is tried before the province index, so with both
                ' filled the city index wins and the province is checked later by pattern.
                If distriTarifaCPbool = False Then
                    If txtDis.Text <> "" And txtFiltroCiudad.Text <> "" And txtDis.Text <> "Distribuidora..." And txtFiltroCiudad.Text <> "Ciudad..." Then
                        ' City already matched by the index; only a province pattern may still be
                        ' added.
                        distriCiudad = 1
                        Dim cp As New ColumnPredicate()
                        cp.ColumnFamily = "distriCiudad"
                        ' City and province text is uppercased before the exact match, so an index
                        ' value stored in another case finds nothing.
                        cp.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtDis.Text & txtFiltroCiudad.Text.ToUpper)
                        cp.Match = MatchKind.Exact
                        scanSpec1.AddColumnPredicate(cp)
                        Using s As ITableScanner = table.CreateScanner(scanSpec1)

                        CargarGridBG.ReportProgress(0, "     Filtrando la informacion...")

                        Dim cell As New Cell()

                        While s.Next(cell)

                            listaCups.Add(cell.Key.Row)

                            CargarGridBG.ReportProgress(0, " Filtrando la informacion...(" & listaCups.Count & ")")
                            If CargarGridBG.CancellationPending Then
                                Exit Sub
                            End If
                        End While

                        End Using
                    ElseIf txtDis.Text <> "" And txtFiltroProvincia.Text <> "" And txtDis.Text <> "Distribuidora..." And txtFiltroProvincia.Text <> "Provincia..." Then
                        ' Reached only with the city box empty, because the distributor-and-city
                        ' branch above takes precedence.
                        distriCiudad = 2
                        Dim cp As New ColumnPredicate()
                        cp.ColumnFamily = "distriProvincia"
                        cp.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtDis.Text & txtFiltroProvincia.Text.ToUpper)
                        cp.Match = MatchKind.Exact
                        scanSpec1.AddColumnPredicate(cp)
                        Using s As ITableScanner = table.CreateScanner(scanSpec1)

                        CargarGridBG.ReportProgress(0, "     Filtrando la informacion...")

                        Dim cell As New Cell()

                        While s.Next(cell)

                            listaCups.Add(cell.Key.Row)

                            CargarGridBG.ReportProgress(0, " Filtrando la informacion...(" & listaCups.Count & ")")
                            If CargarGridBG.CancellationPending Then
                                Exit Sub
                            End If
                        End While
                        End Using
                    ElseIf txtTar.Text <> "" And txtFiltroCiudad.Text <> "" And txtTar.Text <> "Tarifa..." And txtFiltroCiudad.Text <> "Ciudad..." Then
                        ' Tariff and city index; like the distributor case, the province may still
                        ' be added as a pattern.
                        distriCiudad = 1
                        Dim cp As New ColumnPredicate()
                        cp.ColumnFamily = "tarifaCiudad"
                        cp.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtTar.Text & txtFiltroCiudad.Text.ToUpper)
                        cp.Match = MatchKind.Exact
                        scanSpec1.AddColumnPredicate(cp)
                        Using s As ITableScanner = table.CreateScanner(scanSpec1)

                        CargarGridBG.ReportProgress(0, "     Filtrando la informacion...")

                        Dim cell As New Cell()

                        While s.Next(cell)

                            listaCups.Add(cell.Key.Row)

                            CargarGridBG.ReportProgress(0, " Filtrando la informacion...(" & listaCups.Count & ")")
                            If CargarGridBG.CancellationPending Then
                                Exit Sub
                            End If
                        End While

                        End Using
                    ElseIf txtTar.Text <> "" And txtFiltroProvincia.Text <> "" And txtTar.Text <> "Tarifa..." And txtFiltroProvincia.Text <> "Provincia..." Then
                        distriCiudad = 2
                        Dim cp As New ColumnPredicate()
                        cp.ColumnFamily = "tarifaProvincia"
                        cp.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtTar.Text & txtFiltroProvincia.Text.ToUpper)
                        cp.Match = MatchKind.Exact
                        scanSpec1.AddColumnPredicate(cp)
                        Using s As ITableScanner = table.CreateScanner(scanSpec1)

                        CargarGridBG.ReportProgress(0, "     Filtrando la informacion...")

                        Dim cell As New Cell()

                        While s.Next(cell)

                            listaCups.Add(cell.Key.Row)

                            CargarGridBG.ReportProgress(0, " Filtrando la informacion...(" & listaCups.Count & ")")
                            If CargarGridBG.CancellationPending Then
                                Exit Sub
                            End If
                        End While
                        End Using
                    ElseIf txtFiltroCP.Text <> "" And txtFiltroCiudad.Text <> "" And txtFiltroCP.Text <> "CP..." And txtFiltroCiudad.Text <> "Ciudad..." Then
                        ' Postal code and city index, used when neither a distributor nor a tariff
                        ' is filled.
                        distriCiudad = 1
                        Dim cp As New ColumnPredicate()
                        cp.ColumnFamily = "cpCiudad"
                        cp.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtFiltroCP.Text & txtFiltroCiudad.Text.ToUpper)
                        cp.Match = MatchKind.Exact
                        scanSpec1.AddColumnPredicate(cp)
                        Using s As ITableScanner = table.CreateScanner(scanSpec1)

                        CargarGridBG.ReportProgress(0, "     Filtrando la informacion...")

                        Dim cell As New Cell()

                        While s.Next(cell)

                            listaCups.Add(cell.Key.Row)

                            CargarGridBG.ReportProgress(0, " Filtrando la informacion...(" & listaCups.Count & ")")
                            If CargarGridBG.CancellationPending Then
                                Exit Sub
                            End If
                        End While
                        End Using
                    ElseIf txtFiltroCP.Text <> "" And txtFiltroProvincia.Text <> "" And txtFiltroCP.Text <> "CP..." And txtFiltroProvincia.Text <> "Provincia..." Then
                        distriCiudad = 2
                        Dim cp As New ColumnPredicate()
                        cp.ColumnFamily = "cpProvincia"
                        cp.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtFiltroCP.Text & txtFiltroProvincia.Text.ToUpper)
                        cp.Match = MatchKind.Exact
                        scanSpec1.AddColumnPredicate(cp)
                        Using s As ITableScanner = table.CreateScanner(scanSpec1)

                        CargarGridBG.ReportProgress(0, "     Filtrando la informacion...")

                        Dim cell As New Cell()

                        While s.Next(cell)

                            listaCups.Add(cell.Key.Row)

                            CargarGridBG.ReportProgress(0, " Filtrando la informacion...(" & listaCups.Count & ")")
                            If CargarGridBG.CancellationPending Then
                                Exit Sub
                            End If
                        End While
                        End Using
                    ElseIf txtDis.Text <> "" And txtDis.Text <> "Distribuidora..." Then
                        ' The single-box fallbacks set distriTarifaCPbool like the first tier, so
                        ' city and province are then checked by pattern. A city or province alone,
                        ' or both without a distributor, tariff or postal code, reaches no branch
                        ' and leaves listaCups empty.
                        distriTarifaCPbool = True
                        Dim cp As New ColumnPredicate()
                        cp.ColumnFamily = "nombreEmpresaDistribuidora"
                        cp.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtDis.Text)
                        cp.Match = MatchKind.Exact
                        scanSpec1.AddColumnPredicate(cp)
                        Using s As ITableScanner = table.CreateScanner(scanSpec1)

                        CargarGridBG.ReportProgress(0, "     Filtrando la informacion...")

                        Dim cell As New Cell()

                        While s.Next(cell)

                            listaCups.Add(cell.Key.Row)

                            CargarGridBG.ReportProgress(0, " Filtrando la informacion...(" & listaCups.Count & ")")
                            If CargarGridBG.CancellationPending Then
                                Exit Sub
                            End If
                        End While

                        End Using
                    ElseIf txtTar.Text <> "" And txtTar.Text <> "Tarifa..." Then
                        ' Tariff alone, reached only when the distributor box is empty.
                        distriTarifaCPbool = True

                        Dim cp As New ColumnPredicate()
                        cp.ColumnFamily = "tarifa"
                        cp.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtTar.Text)
                        cp.Match = MatchKind.Exact
                        scanSpec1.AddColumnPredicate(cp)
                        Using s As ITableScanner = table.CreateScanner(scanSpec1)

                        CargarGridBG.ReportProgress(0, "     Filtrando la informacion...")

                        Dim cell As New Cell()

                        While s.Next(cell)

                            listaCups.Add(cell.Key.Row)

                            CargarGridBG.ReportProgress(0, " Filtrando la informacion...(" & listaCups.Count & ")")
                            If CargarGridBG.CancellationPending Then
                                Exit Sub
                            End If
                        End While
                        End Using
                    ElseIf txtFiltroCP.Text <> "" And txtFiltroCP.Text <> "CP..." Then
                        ' Postal code alone, the last fallback.
                        distriTarifaCPbool = True

                        Dim cp As New ColumnPredicate()
                        cp.ColumnFamily = "codigoPostalPS"
                        cp.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtFiltroCP.Text)
                        cp.Match = MatchKind.Exact
                        scanSpec1.AddColumnPredicate(cp)
                        Using s As ITableScanner = table.CreateScanner(scanSpec1)

                        CargarGridBG.ReportProgress(0, "     Filtrando la informacion...")

                        Dim cell As New Cell()

                        While s.Next(cell)

                            listaCups.Add(cell.Key.Row)

                            CargarGridBG.ReportProgress(0, " Filtrando la informacion...(" & listaCups.Count & ")")
                            If CargarGridBG.CancellationPending Then
                                Exit Sub
                            End If
                        End While
                        End Using
                    End If
                End If
                ' One value pattern checks one cell, so a code would pass on its city or its province
                ' alone. With both given after a distributor, tariff or postal code index, the codes
                ' are first cut to those of the city, which then counts as matched (distriCiudad 1).
                If distriTarifaCPbool And listaCups.Count > 0 And txtFiltroCiudad.Text <> "" And txtFiltroCiudad.Text <> "Ciudad..." And txtFiltroProvincia.Text <> "" And txtFiltroProvincia.Text <> "Provincia..." Then
                    ' The collected keys become the row set, and only municipioPS cells whose
                    ' value matches the unanchored, case-insensitive city pattern come back. A
                    ' city of "LEON" therefore keeps any code whose city value contains LEON.
                    Dim scanCiudad As ScanSpec = New ScanSpec().AddRow(listaCups)
                    scanCiudad.KeysOnly = True
                    scanCiudad.AddColumn("municipioPS")
                    scanCiudad.ValueRegex = "(?i:" & txtFiltroCiudad.Text & ")"
                    ' The list is replaced, not filtered in place, so codes with no matching city
                    ' disappear; if none match, the empty-result branch below applies.
                    listaCups = New List(Of String)
                    Using s As ITableScanner = table.CreateScanner(scanCiudad)
                        Dim cell As New Cell()
                        While s.Next(cell)
                            listaCups.Add(cell.Key.Row)
                        End While
                    End Using
                    ' These flags send the next block to the province-only branch.
                    distriTarifaCPbool = False
                    distriCiudad = 1
                End If
                ' Also reached when no usable filter was filled. toddo still gets one empty page
                ' numbered 1, the same shape as a filled result.
                If listaCups.Count = 0 Then
                    toddo = New Todo
                    toddo.Paginas = New System.Collections.Generic.List(Of Pagina)
                    toddo.Paginas.Add(New Pagina)
                    toddo.Paginas(0).nPagina = 1
                    toddo.Paginas(0).Abonados = New System.Collections.Generic.List(Of Abonado)
                    Exit Sub
                End If
                ' In the index path scanSpec1 is rebuilt: the row set is the collected keys, with
                ' no MaxRows and no column predicate.
                scanSpec1 = New ScanSpec().AddRow(listaCups)
                scanSpec1.KeysOnly = True
                ' Adding columns limits the scan to those columns, and ValueRegex then keeps only
                ' cells whose value matches. With two columns the pattern is an alternation, so a
                ' row passes on either column.
                If distriTarifaCPbool Then
                    If txtFiltroCiudad.Text <> "" And txtFiltroCiudad.Text <> "Ciudad..." Then
                        scanSpec1.AddColumn("municipioPS")
                        ' With both city and province the codes were already cut to the city above,
                        ' so only one of the patterns is added here. The text goes in unescaped, so
                        ' regex symbols typed by the user take effect.
                        scanSpec1.ValueRegex &= "(?i:" & txtFiltroCiudad.Text & ")"

                    End If
                    ' With only a province filled, ValueRegex becomes "|(?i:28)" for province
                    ' "28", and the leading bar is removed below.
                    If txtFiltroProvincia.Text <> "" And txtFiltroProvincia.Text <> "Provincia..." Then
                        scanSpec1.AddColumn("codigoProvinciaPS")
                        scanSpec1.ValueRegex &= "|(?i:" & txtFiltroProvincia.Text & ")"
                    End If
                ElseIf distriCiudad = 1 Then
                    ' After the city was matched by an index or by the cut above, only the
                    ' province pattern can remain.
                    If txtFiltroProvincia.Text <> "" And txtFiltroProvincia.Text <> "Provincia..." Then
                        scanSpec1.AddColumn("codigoProvinciaPS")
                        scanSpec1.ValueRegex &= "|(?i:" & txtFiltroProvincia.Text & ")"
                    End If

                End If
                ' A pattern starting with "|" has an empty alternative that matches every value,
                ' which would switch the filtering off, so the bar is stripped: "|(?i:28)" becomes
                ' "(?i:28)".
                If scanSpec1.ValueRegex <> "" Then
                    If scanSpec1.ValueRegex.StartsWith("|") Then
                        scanSpec1.ValueRegex = scanSpec1.ValueRegex.Substring(1, scanSpec1.ValueRegex.Length - 1)
                    End If
                End If

            End If
            ' In the CUPS path this is still the first ScanSpec, with its exact row or row pattern
            ' and its MaxRows cap.
            Using sPrincipal As ITableScanner = table.CreateScanner(scanSpec1)
            CargarGridBG.ReportProgress(0, "        Cargando los datos...")
            ' toddo is rebuilt on every completed run, starting with an empty page 1.
            toddo = New Todo
            toddo.Paginas = New System.Collections.Generic.List(Of Pagina)
            toddo.Paginas.Add(New Pagina)
            toddo.Paginas(0).nPagina = 1
            toddo.Paginas(0).Abonados = New System.Collections.Generic.List(Of Abonado)
            Dim paginaORden As Integer = 1
            Dim cellprin As New Cell()
            ' A keys-only scan still yields one cell per returned column, and the cells of one row
            ' arrive one after another. Comparing each key with the previous one keeps one Abonado
            ' per code.
            Dim cupAnterior As String = ""
            While sPrincipal.Next(cellprin)
                ' Keys that do not begin with "ES" are skipped and not counted in conTotal.
                If Not cellprin.Key.Row.StartsWith("ES") Then
                    Continue While
                End If

                If cupAnterior = cellprin.Key.Row Then
                    Continue While
                End If
                ' A page is opened once the last page holds 100 entries. For 250 codes, the 101st
                ' opens page 2 and the 201st opens page 3, giving pages of 100, 100 and 50.
                If toddo.Paginas(toddo.Paginas.Count - 1).Abonados.Count = 100 Then


                    paginaORden += 1
                    toddo.Paginas.Add(New Pagina)
                    toddo.Paginas(toddo.Paginas.Count - 1).nPagina = paginaORden
                    toddo.Paginas(toddo.Paginas.Count - 1).Abonados = New System.Collections.Generic.List(Of Abonado)
                End If
                Dim nAbo As New Abonado
                nAbo.CUPS = cellprin.Key.Row
                cupAnterior = nAbo.CUPS
                ' Counted only for codes actually added, after the prefix and duplicate checks.
                conTotal += 1
                toddo.Paginas(toddo.Paginas.Count - 1).Abonados.Add(nAbo)
            End While
            End Using

            Dim k As Integer = 0


        Catch ex As Exception
            ' An error inside the final loop leaves toddo partly filled, with conTotal counting
            ' only what was added before it.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class

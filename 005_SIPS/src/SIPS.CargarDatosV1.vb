' Builds the first result view's list of supply points by querying a Hypertable namespace from a
' background worker, then splitting the row keys it finds into pages of 100. The filter text boxes
' decide the query. A code filter restricts rows directly. Other field combinations first scan an
' indexed column family for candidate row keys, then narrow those keys with a value regex. The
' final pass reads keys from the LOPD table into toddoV1 and counts them in conTotalV1. Progress
' text and cancellation both go through CargarGridBGV1, and a box left empty or showing its
' placeholder counts as no filter.
Imports Hypertable
Imports C1.Win.C1TrueDBGrid
Imports C1.C1Excel

Partial Public Class SIPS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs under CargarGridBGV1 and always reports percent 0 with a text message. On cancellation
    ''' inside a candidate scan it returns before toddoV1 is rebuilt, so toddoV1 keeps whatever it
    ''' held before this run.
    ''' </summary>
    Private Sub cargarDatosV1()
        Try
            CargarGridBGV1.ReportProgress(0, "Conectando a la base de datos...")
            ' Must run before Client is used on the next lines to open the namespace.
            conectarHT()

            ' Reset before any scan, so an early return leaves the total at 0 instead of the
            ' previous run's count.
            conTotalV1 = 0

            ' Both tables come from the same namespace and are stored in the fields table and
            ' tableLOPD, which the scans below use.
            Dim ns As Hypertable.INamespace = Client.OpenNamespace(Datos.nombreBD)
            table = ns.OpenTable("Datos")
            tableLOPD = ns.OpenTable("LOPD")
            ' This spec serves the candidate scans. In the code-filter path it is also the spec of
            ' the final read. KeysOnly makes each returned cell carry only its key, which is all
            ' the loops use.
            Dim s As New Hypertable.ScanSpec
            s.KeysOnly = True
            s.ScanAndFilter = True
            ' Caps the rows returned by scans built from this spec. The spec rebuilt from
            ' candidate keys further down does not set this cap.
            s.MaxRows = NResultados
            Dim filtrarCUPS As Boolean = False
            Dim filtrarNombre As Boolean = False

            ' A box showing its placeholder text is treated the same as an empty box.
            If Not txtFiltroNombreV1.Text = "" And Not txtFiltroNombreV1.Text = "Nombre..." Then filtrarNombre = True

            If Not txtFiltroCUPSV1.Text = "" And Not txtFiltroCUPSV1.Text = "CUPS..." Then
                filtrarCUPS = True

                ' A 20-character code is taken as a full row key and upper-cased, so "es…" typed
                ' in lower case still finds the "ES…" row.
                If txtFiltroCUPSV1.Text.Length = 20 Then
                    s.AddRow(txtFiltroCUPSV1.Text.ToUpper)
                ElseIf txtFiltroCUPSV1.Text.Length > 20 Then
                    ' Longer input keeps only its first 20 characters. A 22-character entry is
                    ' therefore looked up by its first 20.
                    s.AddRow(txtFiltroCUPSV1.Text.Substring(0, 20).ToUpper)
                Else
                    ' Shorter input becomes a case-insensitive row regex that can match anywhere
                    ' in the key. For example, "es0031" gives "(?i:ES0031)" and matches every row
                    ' key containing that text.
                    s.RowRegex = "(?i:" & txtFiltroCUPSV1.Text.ToUpper & ")"
                End If
            End If

            ' Gathers candidate row keys in the order the scanner returns them. The same key can
            ' appear more than once if a row has several matching cells.
            Dim listAuxV1 As New List(Of String)

            ' With a code given, the name filter scans the LOPD table with a prefix match on the
            ' upper-cased name, and the row restriction set above stays on this scan.
            If filtrarNombre And filtrarCUPS Then
                ' The keys gathered here only feed the progress count. The final read still uses
                ' s, which keeps both the row restriction and this name predicate.
                Dim c As New Hypertable.ColumnPredicate
                c.ColumnFamily = "nombreTitular"
                c.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtFiltroNombreV1.Text.ToUpper)
                c.Match = MatchKind.Prefix
                s.AddColumnPredicate(c)
                Using userScanner As Hypertable.ITableScanner = tableLOPD.CreateScanner(s)
                CargarGridBGV1.ReportProgress(0, "     Filtrando la informacion...")

                Dim cell2 As New Hypertable.Cell
                Do While userScanner.Next(cell2)
                    listAuxV1.Add(cell2.Key.Row)
                    CargarGridBGV1.ReportProgress(0, " Filtrando la informacion...(" & listAuxV1.Count & ")")
                    ' Exit Sub leaves through the Using block, so the scanner is disposed before
                    ' returning.
                    If CargarGridBGV1.CancellationPending Then Exit Sub
                Loop
                End Using
            ElseIf Not filtrarCUPS Then
                ' Records which secondary filters are still needed. It is set to 1 when a city
                ' pair was used, 2 when a province pair was used and 3 for name only, and stays 0
                ' otherwise.
                Dim comparador As Integer
                ' Set when the candidate scan used only distributor, tariff or postal code, so
                ' city, province and name all remain to be applied as a value regex.
                Dim entro As Boolean = False

                ' The combined column is matched exactly against the three texts joined with no
                ' separator. For example, "D", "T" and "28001" become "DT28001". These texts are
                ' not upper-cased, so their case must match the stored value.
                If Not txtDisV1.Text = "" And Not txtDisV1.Text = "Distribuidora..." And Not txtTarifaV1.Text = "" And Not txtTarifaV1.Text = "Tarifa..." And Not txtFiltroCPV1.Text = "" And Not txtFiltroCPV1.Text = "CP..." Then
                    entro = True
                    Dim c As New Hypertable.ColumnPredicate
                    c.ColumnFamily = "distriTarifaCP"
                    c.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtDisV1.Text & txtTarifaV1.Text & txtFiltroCPV1.Text)
                    c.Match = MatchKind.Exact
                    s.AddColumnPredicate(c)
                    Using userScanner As Hypertable.ITableScanner = table.CreateScanner(s)
                    CargarGridBGV1.ReportProgress(0, "     Filtrando la informacion...")

                    Dim cell2 As New Hypertable.Cell
                    Do While userScanner.Next(cell2)
                        listAuxV1.Add(cell2.Key.Row)
                        CargarGridBGV1.ReportProgress(0, " Filtrando la informacion...(" & listAuxV1.Count & ")")
                        If CargarGridBGV1.CancellationPending Then Exit Sub
                    Loop
                    End Using
                ElseIf Not txtDisV1.Text = "" And Not txtTarifaV1.Text = "" And Not txtDisV1.Text = "Distribuidora..." And Not txtTarifaV1.Text = "Tarifa..." Then
                    entro = True
                    Dim c As New Hypertable.ColumnPredicate
                    ' The pairs are tried in the order distributor+tariff, distributor+CP,
                    ' tariff+CP. They are only reached when not all three fields are filled,
                    ' because the three-field branch catches that case first.
                    c.ColumnFamily = "distriTarifa"
                    c.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtDisV1.Text & txtTarifaV1.Text)
                    c.Match = MatchKind.Exact
                    s.AddColumnPredicate(c)
                    Using userScanner As Hypertable.ITableScanner = table.CreateScanner(s)
                    CargarGridBGV1.ReportProgress(0, "     Filtrando la informacion...")

                    Dim cell2 As New Hypertable.Cell
                    Do While userScanner.Next(cell2)
                        listAuxV1.Add(cell2.Key.Row)
                        CargarGridBGV1.ReportProgress(0, " Filtrando la informacion...(" & listAuxV1.Count & ")")
                        If CargarGridBGV1.CancellationPending Then Exit Sub
                    Loop
                    End Using
                ElseIf Not txtDisV1.Text = "" And Not txtFiltroCPV1.Text = "" And Not txtDisV1.Text = "Distribuidora..." And Not txtFiltroCPV1.Text = "CP..." Then
                    entro = True
                    Dim c As New Hypertable.ColumnPredicate
                    c.ColumnFamily = "distriCP"
                    c.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtDisV1.Text & txtFiltroCPV1.Text)
                    c.Match = MatchKind.Exact
                    s.AddColumnPredicate(c)
                    Using userScanner As Hypertable.ITableScanner = table.CreateScanner(s)
                    CargarGridBGV1.ReportProgress(0, "     Filtrando la informacion...")

                    Dim cell2 As New Hypertable.Cell
                    Do While userScanner.Next(cell2)
                        listAuxV1.Add(cell2.Key.Row)
                        CargarGridBGV1.ReportProgress(0, " Filtrando la informacion...(" & listAuxV1.Count & ")")
                        If CargarGridBGV1.CancellationPending Then Exit Sub
                    Loop
                    End Using
                ElseIf Not txtTarifaV1.Text = "" And Not txtFiltroCPV1.Text = "" And Not txtTarifaV1.Text = "Tarifa..." And Not txtFiltroCPV1.Text = "CP..." Then
                    entro = True
                    Dim c As New Hypertable.ColumnPredicate
                    c.ColumnFamily = "tarifaCP"
                    c.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtTarifaV1.Text & txtFiltroCPV1.Text)
                    c.Match = MatchKind.Exact
                    s.AddColumnPredicate(c)
                    Using userScanner As Hypertable.ITableScanner = table.CreateScanner(s)
                    CargarGridBGV1.ReportProgress(0, "     Filtrando la informacion...")

                    Dim cell2 As New Hypertable.Cell
                    Do While userScanner.Next(cell2)
                        listAuxV1.Add(cell2.Key.Row)
                        CargarGridBGV1.ReportProgress(0, " Filtrando la informacion...(" & listAuxV1.Count & ")")
                        If CargarGridBGV1.CancellationPending Then Exit Sub
                    Loop
                    End Using
                End If

                ' Reached only when no distributor/tariff/CP combination applied. City or province
                ' pairs come first, then single fields, then the name alone.
                If Not entro Then
                    If Not txtDisV1.Text = "" And Not txtFiltroCiudadV1.Text = "" And Not txtDisV1.Text = "Distribuidora..." And Not txtFiltroCiudadV1.Text = "Ciudad..." Then
                        ' The city is handled by this predicate, so only province and name can
                        ' remain for the value regex.
                        comparador = 1
                        Dim c As New Hypertable.ColumnPredicate
                        c.ColumnFamily = "distriCiudad"
                        ' Only the city part is upper-cased. The distributor text goes in as
                        ' typed.
                        c.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtDisV1.Text & txtFiltroCiudadV1.Text.ToUpper)
                        c.Match = MatchKind.Exact
                        s.AddColumnPredicate(c)
                        Using userScanner As Hypertable.ITableScanner = table.CreateScanner(s)
                        CargarGridBGV1.ReportProgress(0, "     Filtrando la informacion...")

                        Dim cell2 As New Hypertable.Cell
                        Do While userScanner.Next(cell2)
                            listAuxV1.Add(cell2.Key.Row)
                            CargarGridBGV1.ReportProgress(0, " Filtrando la informacion...(" & listAuxV1.Count & ")")
                            If CargarGridBGV1.CancellationPending Then Exit Sub
                        Loop
                        End Using
                    ElseIf Not txtDisV1.Text = "" And Not txtFiltroProvinciaV1.Text = "" And Not txtDisV1.Text = "Distribuidora..." And Not txtFiltroProvinciaV1.Text = "Provincia..." Then
                        ' Reached only when the city box is empty, since the distributor+city
                        ' branch comes first. That leaves only the name as a possible secondary
                        ' filter.
                        comparador = 2
                        Dim c As New Hypertable.ColumnPredicate
                        c.ColumnFamily = "distriProvincia"
                        c.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtDisV1.Text & txtFiltroProvinciaV1.Text.ToUpper)
                        c.Match = MatchKind.Exact
                        s.AddColumnPredicate(c)
                        Using userScanner As Hypertable.ITableScanner = table.CreateScanner(s)
                        CargarGridBGV1.ReportProgress(0, "     Filtrando la informacion...")

                        Dim cell2 As New Hypertable.Cell
                        Do While userScanner.Next(cell2)
                            listAuxV1.Add(cell2.Key.Row)
                            CargarGridBGV1.ReportProgress(0, " Filtrando la informacion...(" & listAuxV1.Count & ")")
                            If CargarGridBGV1.CancellationPending Then Exit Sub
                        Loop
                        End Using
                    ElseIf Not txtTarifaV1.Text = "" And Not txtFiltroCiudadV1.Text = "" And Not txtTarifaV1.Text = "Tarifa..." And Not txtFiltroCiudadV1.Text = "Ciudad..." Then
                        ' Same role as the distributor+city branch, reached when the distributor
                        ' box is empty.
                        comparador = 1
                        Dim c As New Hypertable.ColumnPredicate
                        c.ColumnFamily = "tarifaCiudad"
                        c.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtTarifaV1.Text & txtFiltroCiudadV1.Text.ToUpper)
                        c.Match = MatchKind.Exact
                        s.AddColumnPredicate(c)
                        Using userScanner As Hypertable.ITableScanner = table.CreateScanner(s)
                        CargarGridBGV1.ReportProgress(0, "     Filtrando la informacion...")

                        Dim cell2 As New Hypertable.Cell
                        Do While userScanner.Next(cell2)
                            listAuxV1.Add(cell2.Key.Row)
                            CargarGridBGV1.ReportProgress(0, " Filtrando la informacion...(" & listAuxV1.Count & ")")
                            If CargarGridBGV1.CancellationPending Then Exit Sub
                        Loop
                        End Using
                    ElseIf Not txtTarifaV1.Text = "" And Not txtFiltroProvinciaV1.Text = "" And Not txtTarifaV1.Text = "Tarifa..." And Not txtFiltroProvinciaV1.Text = "Provincia..." Then
                        ' With the city box empty here, the name is the only secondary filter
                        ' left.
                        comparador = 2
                        Dim c As New Hypertable.ColumnPredicate
                        c.ColumnFamily = "tarifaProvincia"
                        c.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtTarifaV1.Text & txtFiltroProvinciaV1.Text.ToUpper)
                        c.Match = MatchKind.Exact
                        s.AddColumnPredicate(c)
                        Using userScanner As Hypertable.ITableScanner = table.CreateScanner(s)
                        CargarGridBGV1.ReportProgress(0, "     Filtrando la informacion...")

                        Dim cell2 As New Hypertable.Cell
                        Do While userScanner.Next(cell2)
                            listAuxV1.Add(cell2.Key.Row)
                            CargarGridBGV1.ReportProgress(0, " Filtrando la informacion...(" & listAuxV1.Count & ")")
                            If CargarGridBGV1.CancellationPending Then Exit Sub
                        Loop
                        End Using
                    ElseIf Not txtFiltroCPV1.Text = "" And Not txtFiltroCiudadV1.Text = "" And Not txtFiltroCPV1.Text = "CP..." And Not txtFiltroCiudadV1.Text = "Ciudad..." Then
                        ' The predicate value is the postal code followed by the upper-cased city
                        ' text, for example "28001" and "madrid" give "28001MADRID".
                        comparador = 1
                        Dim c As New Hypertable.ColumnPredicate
                        c.ColumnFamily = "cpCiudad"
                        Dim cp As String = txtFiltroCPV1.Text
                        Dim cod As String = getCodigoCiudad(txtFiltroCiudadV1.Text.ToUpper)
                        c.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtFiltroCPV1.Text & txtFiltroCiudadV1.Text.ToUpper)
                        c.Match = MatchKind.Exact
                        s.AddColumnPredicate(c)
                        Using userScanner As Hypertable.ITableScanner = table.CreateScanner(s)
                        CargarGridBGV1.ReportProgress(0, "     Filtrando la informacion...")

                        Dim cell2 As New Hypertable.Cell
                        Do While userScanner.Next(cell2)
                            listAuxV1.Add(cell2.Key.Row)
                            CargarGridBGV1.ReportProgress(0, " Filtrando la informacion...(" & listAuxV1.Count & ")")
                            If CargarGridBGV1.CancellationPending Then Exit Sub
                        Loop
                        End Using
                    ElseIf Not txtFiltroCPV1.Text = "" And Not txtFiltroProvinciaV1.Text = "" And Not txtFiltroCPV1.Text = "CP..." And Not txtFiltroProvinciaV1.Text = "Provincia..." Then
                        ' Province consumed here, city box empty, so only the name can follow.
                        comparador = 2
                        Dim c As New Hypertable.ColumnPredicate
                        c.ColumnFamily = "cpProvincia"
                        c.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtFiltroCPV1.Text & txtFiltroProvinciaV1.Text.ToUpper)
                        c.Match = MatchKind.Exact
                        s.AddColumnPredicate(c)
                        Using userScanner As Hypertable.ITableScanner = table.CreateScanner(s)
                        CargarGridBGV1.ReportProgress(0, "     Filtrando la informacion...")

                        Dim cell2 As New Hypertable.Cell
                        Do While userScanner.Next(cell2)
                            listAuxV1.Add(cell2.Key.Row)
                            CargarGridBGV1.ReportProgress(0, " Filtrando la informacion...(" & listAuxV1.Count & ")")
                            If CargarGridBGV1.CancellationPending Then Exit Sub
                        Loop
                        End Using
                    ElseIf Not txtDisV1.Text = "" And Not txtDisV1.Text = "Distribuidora..." Then
                        ' The city and province boxes are empty here, because the pairs with
                        ' distributor come first. The later value regex can therefore only add the
                        ' name.
                        entro = True
                        Dim c As New Hypertable.ColumnPredicate
                        c.ColumnFamily = "nombreEmpresaDistribuidora"
                        c.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtDisV1.Text)
                        c.Match = MatchKind.Exact
                        s.AddColumnPredicate(c)
                        Using userScanner As Hypertable.ITableScanner = table.CreateScanner(s)
                        CargarGridBGV1.ReportProgress(0, "     Filtrando la informacion...")

                        Dim cell2 As New Hypertable.Cell
                        Do While userScanner.Next(cell2)
                            listAuxV1.Add(cell2.Key.Row)
                            CargarGridBGV1.ReportProgress(0, " Filtrando la informacion...(" & listAuxV1.Count & ")")
                            If CargarGridBGV1.CancellationPending Then Exit Sub
                        Loop
                        End Using
                    ElseIf Not txtTarifaV1.Text = "" And Not txtTarifaV1.Text = "Tarifa..." Then
                        ' Reached with the distributor, city and province boxes empty. Any name is
                        ' applied later through the value regex.
                        entro = True
                        Dim c As New Hypertable.ColumnPredicate
                        c.ColumnFamily = "codigoTarifaATREnVigor"
                        c.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtTarifaV1.Text)
                        c.Match = MatchKind.Exact
                        s.AddColumnPredicate(c)
                        Using userScanner As Hypertable.ITableScanner = table.CreateScanner(s)
                        CargarGridBGV1.ReportProgress(0, "     Filtrando la informacion...")
                        Dim cell2 As New Hypertable.Cell
                        Do While userScanner.Next(cell2)
                            listAuxV1.Add(cell2.Key.Row)
                            CargarGridBGV1.ReportProgress(0, " Filtrando la informacion...(" & listAuxV1.Count & ")")
                            If CargarGridBGV1.CancellationPending Then Exit Sub
                        Loop
                        End Using
                    ElseIf Not txtFiltroCPV1.Text = "" And Not txtFiltroCPV1.Text = "CP..." Then
                        ' Reached with the distributor, tariff, city and province boxes empty.
                        entro = True
                        Dim c As New Hypertable.ColumnPredicate
                        c.ColumnFamily = "codigoPostalPS"
                        c.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtFiltroCPV1.Text)
                        c.Match = MatchKind.Exact
                        s.AddColumnPredicate(c)
                        Using userScanner As Hypertable.ITableScanner = table.CreateScanner(s)
                        CargarGridBGV1.ReportProgress(0, "     Filtrando la informacion...")
                        Dim cell2 As New Hypertable.Cell
                        Do While userScanner.Next(cell2)
                            listAuxV1.Add(cell2.Key.Row)
                            CargarGridBGV1.ReportProgress(0, " Filtrando la informacion...(" & listAuxV1.Count & ")")
                            If CargarGridBGV1.CancellationPending Then Exit Sub
                        Loop
                        End Using
                    ElseIf Not txtFiltroNombreV1.Text = "" And Not txtFiltroNombreV1.Text = "Nombre..." Then
                        ' The name alone is matched as an upper-cased prefix on the LOPD table.
                        ' For example, "garcia" matches "GARCIA LOPEZ". Value 3 adds no further
                        ' regex.
                        comparador = 3
                        Dim c As New Hypertable.ColumnPredicate
                        c.ColumnFamily = "nombreTitular"
                        c.SearchValue = System.Text.Encoding.UTF8.GetBytes(txtFiltroNombreV1.Text.ToUpper)
                        c.Match = MatchKind.Prefix
                        s.AddColumnPredicate(c)
                        Using userScanner As Hypertable.ITableScanner = tableLOPD.CreateScanner(s)
                        CargarGridBGV1.ReportProgress(0, "     Filtrando la informacion...")

                        Dim cell2 As New Hypertable.Cell
                        Do While userScanner.Next(cell2)
                            listAuxV1.Add(cell2.Key.Row)
                            CargarGridBGV1.ReportProgress(0, " Filtrando la informacion...(" & listAuxV1.Count & ")")
                            If CargarGridBGV1.CancellationPending Then Exit Sub
                        Loop
                        End Using
                    End If
                End If

                ' No candidates, which includes the case of no filter at all, produces a single
                ' empty page 1. conTotalV1 stays 0.
                If listAuxV1.Count = 0 Then
                    toddoV1 = New Todo
                    toddoV1.Paginas = New List(Of Pagina)
                    toddoV1.Paginas.Add(New Pagina)
                    toddoV1.Paginas(0).nPagina = 1
                    toddoV1.Paginas(0).Abonados = New List(Of Abonado)
                    Exit Sub
                End If

                ' A fresh spec lists every candidate key. The first spec's predicates, row regex,
                ' cap and filter flag do not carry over.
                s = (New Hypertable.ScanSpec).AddRow(listAuxV1)
                s.KeysOnly = True

                If entro Then
                    ' Each added column contributes one case-insensitive alternative joined with
                    ' "|". A row therefore passes if any listed column matches any of the texts.
                    ' For example, city "Madrid" with name "Perez" gives "(?i:Madrid)|(?i:Perez)".
                    If Not txtFiltroCiudadV1.Text = "" And Not txtFiltroCiudadV1.Text = "Ciudad..." Then
                        s.AddColumn("municipioPS")
                        s.ValueRegex &= "(?i:" & txtFiltroCiudadV1.Text & ")"
                    End If

                    If Not txtFiltroProvinciaV1.Text = "" And Not txtFiltroProvinciaV1.Text = "Provincia..." Then
                        s.AddColumn("codigoProvinciaPS")
                        ' When the city box is empty, the regex starts with "|". That bar is
                        ' removed before the scan.
                        s.ValueRegex &= "|(?i:" & txtFiltroProvinciaV1.Text & ")"
                    End If

                    If Not txtFiltroNombreV1.Text = "" And Not txtFiltroNombreV1.Text = "Nombre..." Then
                        s.AddColumn("nombreTitular")
                        ' Unlike the prefix predicate, this is a case-insensitive match anywhere
                        ' in the value, and the text is not upper-cased.
                        s.ValueRegex &= "|(?i:" & txtFiltroNombreV1.Text & ")"
                    End If
                Else
                    ' Value 1 left the province and name unhandled. Value 2 leaves only the name,
                    ' and values 3 and 0 add nothing.
                    If comparador = 1 Then
                        If Not txtFiltroProvinciaV1.Text = "" And Not txtFiltroProvinciaV1.Text = "Provincia..." Then
                            s.AddColumn("codigoProvinciaPS")
                            s.ValueRegex &= "|(?i:" & txtFiltroProvinciaV1.Text & ")"
                        End If
                        If Not txtFiltroNombreV1.Text = "" And Not txtFiltroNombreV1.Text = "Nombre..." Then
                            s.AddColumn("nombreTitular")
                            s.ValueRegex &= "|(?i:" & txtFiltroNombreV1.Text & ")"
                        End If
                    ElseIf comparador = 2 Then
                        If Not txtFiltroNombreV1.Text = "" And Not txtFiltroNombreV1.Text = "Nombre..." Then
                            s.AddColumn("nombreTitular")
                            s.ValueRegex &= "|(?i:" & txtFiltroNombreV1.Text & ")"
                        End If
                    End If
                End If

                ' A leading bar would add an empty alternative. For example, "|(?i:PEREZ)" becomes
                ' "(?i:PEREZ)".
                If Not s.ValueRegex = "" Then
                    If s.ValueRegex.StartsWith("|") Then s.ValueRegex = s.ValueRegex.Substring(1, s.ValueRegex.Length - 1)
                End If
            End If

            ' Both scanners are built from the same spec, but only the LOPD scanner is iterated.
            ' The Datos scanner is just disposed when its Using block ends.
            Using scanner As Hypertable.ITableScanner = table.CreateScanner(s)
            Using userScanner2 As Hypertable.ITableScanner = tableLOPD.CreateScanner(s)

            CargarGridBGV1.ReportProgress(0, "        Cargando los datos...")

            ' The previous results are replaced only at this point, after every candidate scan has
            ' finished.
            toddoV1 = New Todo
            toddoV1.Paginas = New List(Of Pagina)
            toddoV1.Paginas.Add(New Pagina)
            toddoV1.Paginas(0).nPagina = 1
            toddoV1.Paginas(0).Abonados = New List(Of Abonado)

            Dim nP As Integer = 1
            Dim cell As New Hypertable.Cell
            ' Holds the last key added, so repeated cells of the same row can be recognised.
            Dim antListo As String = ""

            ' The rows read here come from the LOPD table.
            Do While userScanner2.Next(cell)
                ' Keys not starting with "ES" are neither added nor counted.
                If Not cell.Key.Row.StartsWith("ES") Then Continue Do
                ' A keys-only scan returns one cell per column, and a row's cells arrive together.
                ' Comparing each key with the previous one keeps a single entry per row.
                If antListo = cell.Key.Row Then Continue Do

                ' A new page opens whenever the current one holds 100 entries. For example, 250
                ' rows give pages 1, 2 and 3 holding 100, 100 and 50, with nP ending at 3.
                If toddoV1.Paginas(toddoV1.Paginas.Count - 1).Abonados.Count = 100 Then
                    nP += 1
                    toddoV1.Paginas.Add(New Pagina)
                    toddoV1.Paginas(toddoV1.Paginas.Count - 1).nPagina = nP
                    toddoV1.Paginas(toddoV1.Paginas.Count - 1).Abonados = New List(Of Abonado)
                End If

                Dim abonadoAct As New Abonado
                abonadoAct.CUPS = cell.Key.Row
                antListo = abonadoAct.CUPS
                ' After the loop this equals the total number of entries across all pages.
                conTotalV1 += 1
                toddoV1.Paginas(toddoV1.Paginas.Count - 1).Abonados.Add(abonadoAct)
            Loop
            End Using
            End Using

            Dim l As Integer = 0

        Catch ex As Exception
            ' Any failure is only shown to the user. If it happens during the final loop, toddoV1
            ' keeps the pages filled up to that point.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class

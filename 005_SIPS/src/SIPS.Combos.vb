' Backs the main form with lookup data, date cleanup, spreadsheet column naming, a detail query
' and the Excel export buttons. The two filter loaders build fixed code/name tables. Each keeps a
' copy without a placeholder row in a shared field and gives each of its two combos its own copy
' that has the placeholder. RepasarFechasConsumos fills date gaps in a consumption table in place
' and counts the tables it changed in traspasados. The info exports show a confirmation, start a
' BackgroundWorker and lock the tab; the worker's completion handler unlocks it. The V1 handlers
' repeat that flow with their own controls.
Imports C1.C1Excel
Imports SIPS.Datos

Partial Public Class SIPS

    Inherits System.Windows.Forms.Form

#Region "Combos"
    ''' <summary>
    ''' Builds a two-column table of tariff codes and display names. For example, code "001" shows
    ''' as "2.0.A", and the rows keep the order they are added in. A placeholder row is inserted
    ''' only after the plain copy has been stored.
    ''' </summary>
    Private Sub cargarComboTarifa()
        Try
            Dim dr As DataRow
            Dim dtaux As New DataTable
            ' Columns added by name alone are typed as String, so codes such as "001" keep their
            ' leading zeros when read back through ValueMember.
            dtaux.Columns.Add("Codigo")
            dtaux.Columns.Add("Tarifa")
            dr = dtaux.NewRow
            dr.Item("Codigo") = "001"
            dr.Item("Tarifa") = "2.0.A"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "003"
            dr.Item("Tarifa") = "3.0A"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "004"
            dr.Item("Tarifa") = "2.0DHA"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "005"
            dr.Item("Tarifa") = "2.1.A"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "006"
            dr.Item("Tarifa") = "2.1.DHA"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "007"
            dr.Item("Tarifa") = "2.0 DHS"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "008"
            dr.Item("Tarifa") = "2.1 DHS"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "011"
            dr.Item("Tarifa") = "3.1A"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "012"
            dr.Item("Tarifa") = "6.1A"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "013"
            dr.Item("Tarifa") = "6.2"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "014"
            dr.Item("Tarifa") = "6.3"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "015"
            dr.Item("Tarifa") = "6.4"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "016"
            dr.Item("Tarifa") = "6.5"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "017"
            dr.Item("Tarifa") = "6.1B"
            dtaux.Rows.Add(dr)

            ' Copied before the placeholder is inserted, so dtcodigoEmpresaDistribuidoras holds
            ' only real tariffs, 14 rows, with no entry lacking a Codigo.
            dtcodigoEmpresaDistribuidoras = dtaux.Copy()

            ' The placeholder's Codigo is never set, so it stays DBNull. Selecting "Tarifa..."
            ' therefore gives a DBNull SelectedValue rather than a code.
            dr = dtaux.NewRow
            dr.Item("Tarifa") = "Tarifa..."
            ' Inserting at index 0 makes the placeholder the first item, which the combo shows
            ' when it is first bound.
            dtaux.Rows.InsertAt(dr, 0)

            ' Each combo gets its own Copy. Two combos on the same form bound to one table would
            ' share a binding position, and choosing a tariff in one would move the other.
            cmbFiltroTarifa.DataSource = dtaux.Copy()
            cmbFiltroTarifa.ValueMember = "Codigo"
            cmbFiltroTarifa.DisplayMember = "Tarifa"

            ' Same rows as cmbFiltroTarifa, as a separate table so the V1 filter selects on its
            ' own.
            cmbFiltroTarifaV1.DataSource = dtaux.Copy()
            cmbFiltroTarifaV1.ValueMember = "Codigo"
            cmbFiltroTarifaV1.DisplayMember = "Tarifa"

        Catch ex As Exception
            ' Any failure is only shown to the user. The method then returns normally, and the
            ' combos and the shared field may be left unset.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the tariff loader, with two-digit province codes from "01" to "52" paired
    ''' with province names.
    ''' </summary>
    Private Sub cargarComboProvincia()
        Try
            Dim dr As DataRow
            Dim dtaux As New DataTable
            dtaux.Columns.Add("Codigo")
            dtaux.Columns.Add("Provincia")
            dr = dtaux.NewRow
            dr.Item("Codigo") = "01"
            dr.Item("Provincia") = "Álaba"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "02"
            dr.Item("Provincia") = "Albacete"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "03"
            dr.Item("Provincia") = "Alicante"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "04"
            dr.Item("Provincia") = "Almería"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "05"
            dr.Item("Provincia") = "Ávila"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "06"
            dr.Item("Provincia") = "Badajoz"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "07"
            dr.Item("Provincia") = "Balears, Illes"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "08"
            dr.Item("Provincia") = "Barcelona"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "09"
            dr.Item("Provincia") = "Burgos"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "10"
            dr.Item("Provincia") = "Cáceres"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "11"
            dr.Item("Provincia") = "Cádiz"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "12"
            dr.Item("Provincia") = "Castellón"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "13"
            dr.Item("Provincia") = "Ciudad Real"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "14"
            dr.Item("Provincia") = "Córdoba"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "15"
            dr.Item("Provincia") = "Coruña, A"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "16"
            dr.Item("Provincia") = "Cuenca"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "17"
            dr.Item("Provincia") = "Girona"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "18"
            dr.Item("Provincia") = "Granada"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "19"
            dr.Item("Provincia") = "Guadalajara"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "20"
            dr.Item("Provincia") = "Gipuzkoa"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "21"
            dr.Item("Provincia") = "Huelva"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "22"
            dr.Item("Provincia") = "Huesca"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "23"
            dr.Item("Provincia") = "Jaén"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "24"
            dr.Item("Provincia") = "León"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "25"
            dr.Item("Provincia") = "Lleida"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "26"
            dr.Item("Provincia") = "Rioja, La"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "27"
            dr.Item("Provincia") = "Lugo"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "28"
            dr.Item("Provincia") = "Madrid"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "29"
            dr.Item("Provincia") = "Málaga"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "30"
            dr.Item("Provincia") = "Murcia"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "31"
            dr.Item("Provincia") = "Navarra"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "32"
            dr.Item("Provincia") = "Ourense"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "33"
            dr.Item("Provincia") = "Asturias"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "34"
            dr.Item("Provincia") = "Palencia"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "35"
            dr.Item("Provincia") = "Palmas, Las"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "36"
            dr.Item("Provincia") = "Pontevedra"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "37"
            dr.Item("Provincia") = "Salamanca"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "38"
            dr.Item("Provincia") = "Santa Cruz de Tenerife"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "39"
            dr.Item("Provincia") = "Cantabria"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "40"
            dr.Item("Provincia") = "Segovia"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "41"
            dr.Item("Provincia") = "Sevilla"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "42"
            dr.Item("Provincia") = "Soria"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "43"
            dr.Item("Provincia") = "Tarragona"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "44"
            dr.Item("Provincia") = "Teruel"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "45"
            dr.Item("Provincia") = "Toledo"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "46"
            dr.Item("Provincia") = "València"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "47"
            dr.Item("Provincia") = "Valladolid"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "48"
            dr.Item("Provincia") = "Bizkaia"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "49"
            dr.Item("Provincia") = "Zamora"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "50"
            dr.Item("Provincia") = "Zaragoza"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "51"
            dr.Item("Provincia") = "Ceuta"
            dtaux.Rows.Add(dr)
            dr = dtaux.NewRow
            dr.Item("Codigo") = "52"
            dr.Item("Provincia") = "Melilla"
            dtaux.Rows.Add(dr)

            ' Stored before the "Provincia..." row is added, so dtcodigoEmpresaProvincias has
            ' exactly the 52 coded provinces.
            dtcodigoEmpresaProvincias = dtaux.Copy()

            ' Placeholder with a DBNull Codigo, placed first so that no province is chosen by
            ' default.
            dr = dtaux.NewRow
            dr.Item("Provincia") = "Provincia..."
            dtaux.Rows.InsertAt(dr, 0)

            ' Separate copies again keep cmbFiltroProvincia and cmbFiltroProvinciaV1 from sharing
            ' a selection.
            cmbFiltroProvincia.DataSource = dtaux.Copy()
            cmbFiltroProvincia.ValueMember = "Codigo"
            cmbFiltroProvincia.DisplayMember = "Provincia"

            cmbFiltroProvinciaV1.DataSource = dtaux.Copy()
            cmbFiltroProvinciaV1.ValueMember = "Codigo"
            cmbFiltroProvinciaV1.DisplayMember = "Provincia"
        Catch ex As Exception
            ' Errors are reported in a message box and the method returns without rethrowing.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Rewrites FechaInicial, Año and Periodo in the given table and returns that same instance.
    ''' The loop walks consumos.Rows in the table's own row order. It carries the last parsed
    ''' FechaFinal forward in fechaanterior. entroCuandoDebe records whether any row was changed, so
    ''' traspasados rises by at most one per call.
    ''' </summary>
    Private Function RepasarFechasConsumos(consumos As DataTable) As DataTable
        Dim fechafin, fechaanterior As DateTime
        Dim meses As Long
        Dim entroCuandoDebe As Boolean = False
        Try
            Dim dview As New DataView(consumos)
            dview.Table.Select("", "FechaFinal")
            consumos.Select("", "FechaFinal")
            ' An empty table skips the loop, leaves entroCuandoDebe False and comes back
            ' unchanged.
            For i = 0 To consumos.Rows.Count - 1
                If i > 0 Then
                    If Date.TryParse(consumos.Rows(i).Item("FechaFinal"), fechafin) Then
                        ' DateDiff by month counts calendar month boundaries crossed, not elapsed
                        ' days. For example, 31 Jan to 1 Apr gives 3, while 15 Jan to 20 May gives
                        ' 4.
                        meses = DateDiff(DateInterval.Month, fechaanterior, fechafin)
                        ' Under four months, the period is taken to start at the previous row's
                        ' end. From four months on, or when no earlier date was parsed
                        ' (fechaanterior is still DateTime.MinValue), it is set to one month
                        ' before this row's end. A negative difference, when the previous date is
                        ' later, also takes this branch.
                        If meses < 4 Then
                            ' For rows after the first, FechaInicial is overwritten whenever
                            ' FechaFinal parses, even if it already had a value. Any table with
                            ' two parseable rows therefore counts as changed.
                            consumos.Rows(i).Item("FechaInicial") = fechaanterior
                        Else
                            consumos.Rows(i).Item("FechaInicial") = fechafin.AddMonths(-1)
                        End If
                        ' A row whose FechaFinal does not parse leaves fechaanterior unchanged.
                        ' The next parseable row then measures from the last good date.
                        fechaanterior = fechafin
                        entroCuandoDebe = True
                    End If
                Else
                    If Date.TryParse(consumos.Rows(i).Item("FechaFinal"), fechafin) Then
                        ' The first row has no predecessor, so it is changed only when
                        ' FechaInicial is missing or after FechaFinal. Then it gets a one-month
                        ' period, for example FechaFinal 15 Mar gives FechaInicial 15 Feb.
                        If consumos.Rows(i).Item("FechaInicial") Is DBNull.Value OrElse Date.Parse(consumos.Rows(i).Item("FechaInicial")) > fechafin Then
                            consumos.Rows(i).Item("FechaInicial") = fechafin.AddMonths(-1)
                            entroCuandoDebe = True
                        End If
                        fechaanterior = fechafin
                    End If

                End If
                ' Año and Periodo are filled from FechaFinal only when they are DBNull. Date.Parse
                ' throws on an unparseable FechaFinal, which ends the loop in the Catch.
                If consumos.Rows(i).Item("Año") Is DBNull.Value Then
                    consumos.Rows(i).Item("Año") = Date.Parse(consumos.Rows(i).Item("FechaFinal")).Year
                    entroCuandoDebe = True
                End If
                If consumos.Rows(i).Item("Periodo") Is DBNull.Value Then
                    consumos.Rows(i).Item("Periodo") = Date.Parse(consumos.Rows(i).Item("FechaFinal")).Month
                    entroCuandoDebe = True
                End If
            Next
            ' Incremented once per table, not per row, and only if some row was written.
            If entroCuandoDebe Then traspasados += 1
            Return consumos
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            ' On any error the caller gets a new empty table. Rows already processed in consumos
            ' keep the changes made before the failure.
            Return (New DataTable)
        End Try

    End Function

    ''' <summary>
    ''' Maps a 1-based column number to its spreadsheet letters through a lookup array built on
    ''' every call. For example, 1 gives "A", 27 gives "AA", 28 gives "AB" and 256 gives "IV". Index
    ''' 0 is never assigned, so 0 returns Nothing. Any number below 0 or above 256 throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function nombreColumna(numero As Integer) As String
        Dim columna(256) As String
        columna(1) = "A"
        columna(2) = "B"
        columna(3) = "C"
        columna(4) = "D"
        columna(5) = "E"
        columna(6) = "F"
        columna(7) = "G"
        columna(8) = "H"
        columna(9) = "I"
        columna(10) = "J"
        columna(11) = "K"
        columna(12) = "L"
        columna(13) = "M"
        columna(14) = "N"
        columna(15) = "O"
        columna(16) = "P"
        columna(17) = "Q"
        columna(18) = "R"
        columna(19) = "S"
        columna(20) = "T"
        columna(21) = "U"
        columna(22) = "V"
        columna(23) = "W"
        columna(24) = "X"
        columna(25) = "Y"
        columna(26) = "Z"
        columna(27) = "AA"
        columna(28) = "AB"
        columna(29) = "AC"
        columna(30) = "AD"
        columna(31) = "AE"
        columna(32) = "AF"
        columna(33) = "AG"
        columna(34) = "AH"
        columna(35) = "AI"
        columna(36) = "AJ"
        columna(37) = "AK"
        columna(38) = "AL"
        columna(39) = "AM"
        columna(40) = "AN"
        columna(41) = "AO"
        columna(42) = "AP"
        columna(43) = "AQ"
        columna(44) = "AR"
        columna(45) = "AS"
        columna(46) = "AT"
        columna(47) = "AU"
        columna(48) = "AV"
        columna(49) = "AW"
        columna(50) = "AX"
        columna(51) = "AY"
        columna(52) = "AZ"
        columna(53) = "BA"
        columna(54) = "BB"
        columna(55) = "BC"
        columna(56) = "BD"
        columna(57) = "BE"
        columna(58) = "BF"
        columna(59) = "BG"
        columna(60) = "BH"
        columna(61) = "BI"
        columna(62) = "BJ"
        columna(63) = "BK"
        columna(64) = "BL"
        columna(65) = "BM"
        columna(66) = "BN"
        columna(67) = "BO"
        columna(68) = "BP"
        columna(69) = "BQ"
        columna(70) = "BR"
        columna(71) = "BS"
        columna(72) = "BT"
        columna(73) = "BU"
        columna(74) = "BV"
        columna(75) = "BW"
        columna(76) = "BX"
        columna(77) = "BY"
        columna(78) = "BZ"
        columna(79) = "CA"
        columna(80) = "CB"
        columna(81) = "CC"
        columna(82) = "CD"
        columna(83) = "CE"
        columna(84) = "CF"
        columna(85) = "CG"
        columna(86) = "CH"
        columna(87) = "CI"
        columna(88) = "CJ"
        columna(89) = "CK"
        columna(90) = "CL"
        columna(91) = "CM"
        columna(92) = "CN"
        columna(93) = "CO"
        columna(94) = "CP"
        columna(95) = "CQ"
        columna(96) = "CR"
        columna(97) = "CS"
        columna(98) = "CT"
        columna(99) = "CU"
        columna(100) = "CV"
        columna(101) = "CW"
        columna(102) = "CX"
        columna(103) = "CY"
        columna(104) = "CZ"
        columna(105) = "DA"
        columna(106) = "DB"
        columna(107) = "DC"
        columna(108) = "DD"
        columna(109) = "DE"
        columna(110) = "DF"
        columna(111) = "DG"
        columna(112) = "DH"
        columna(113) = "DI"
        columna(114) = "DJ"
        columna(115) = "DK"
        columna(116) = "DL"
        columna(117) = "DM"
        columna(118) = "DN"
        columna(119) = "DO"
        columna(120) = "DP"
        columna(121) = "DQ"
        columna(122) = "DR"
        columna(123) = "DS"
        columna(124) = "DT"
        columna(125) = "DU"
        columna(126) = "DV"
        columna(127) = "DW"
        columna(128) = "DX"
        columna(129) = "DY"
        columna(130) = "DZ"
        columna(131) = "EA"
        columna(132) = "EB"
        columna(133) = "EC"
        columna(134) = "ED"
        columna(135) = "EE"
        columna(136) = "EF"
        columna(137) = "EG"
        columna(138) = "EH"
        columna(139) = "EI"
        columna(140) = "EJ"
        columna(141) = "EK"
        columna(142) = "EL"
        columna(143) = "EM"
        columna(144) = "EN"
        columna(145) = "EO"
        columna(146) = "EP"
        columna(147) = "EQ"
        columna(148) = "ER"
        columna(149) = "ES"
        columna(150) = "ET"
        columna(151) = "EU"
        columna(152) = "EV"
        columna(153) = "EW"
        columna(154) = "EX"
        columna(155) = "EY"
        columna(156) = "EZ"
        columna(157) = "FA"
        columna(158) = "FB"
        columna(159) = "FC"
        columna(160) = "FD"
        columna(161) = "FE"
        columna(162) = "FF"
        columna(163) = "FG"
        columna(164) = "FH"
        columna(165) = "FI"
        columna(166) = "FJ"
        columna(167) = "FK"
        columna(168) = "FL"
        columna(169) = "FM"
        columna(170) = "FN"
        columna(171) = "FO"
        columna(172) = "FP"
        columna(173) = "FQ"
        columna(174) = "FR"
        columna(175) = "FS"
        columna(176) = "FT"
        columna(177) = "FU"
        columna(178) = "FV"
        columna(179) = "FW"
        columna(180) = "FX"
        columna(181) = "FY"
        columna(182) = "FZ"
        columna(183) = "GA"
        columna(184) = "GB"
        columna(185) = "GC"
        columna(186) = "GD"
        columna(187) = "GE"
        columna(188) = "GF"
        columna(189) = "GG"
        columna(190) = "GH"
        columna(191) = "GI"
        columna(192) = "GJ"
        columna(193) = "GK"
        columna(194) = "GL"
        columna(195) = "GM"
        columna(196) = "GN"
        columna(197) = "GO"
        columna(198) = "GP"
        columna(199) = "GQ"
        columna(200) = "GR"
        columna(201) = "GS"
        columna(202) = "GT"
        columna(203) = "GU"
        columna(204) = "GV"
        columna(205) = "GW"
        columna(206) = "GX"
        columna(207) = "GY"
        columna(208) = "GZ"
        columna(209) = "HA"
        columna(210) = "HB"
        columna(211) = "HC"
        columna(212) = "HD"
        columna(213) = "HE"
        columna(214) = "HF"
        columna(215) = "HG"
        columna(216) = "HH"
        columna(217) = "HI"
        columna(218) = "HJ"
        columna(219) = "HK"
        columna(220) = "HL"
        columna(221) = "HM"
        columna(222) = "HN"
        columna(223) = "HO"
        columna(224) = "HP"
        columna(225) = "HQ"
        columna(226) = "HR"
        columna(227) = "HS"
        columna(228) = "HT"
        columna(229) = "HU"
        columna(230) = "HV"
        columna(231) = "HW"
        columna(232) = "HX"
        columna(233) = "HY"
        columna(234) = "HZ"
        columna(235) = "IA"
        columna(236) = "IB"
        columna(237) = "IC"
        columna(238) = "ID"
        columna(239) = "IE"
        columna(240) = "IF"
        columna(241) = "IG"
        columna(242) = "IH"
        columna(243) = "II"
        columna(244) = "IJ"
        columna(245) = "IK"
        columna(246) = "IL"
        columna(247) = "IM"
        columna(248) = "IN"
        columna(249) = "IO"
        columna(250) = "IP"
        columna(251) = "IQ"
        columna(252) = "IR"
        columna(253) = "IS"
        columna(254) = "IT"
        columna(255) = "IU"
        columna(256) = "IV"
        ' Assigning to the function name sets the return value. No bounds check is made before
        ' indexing.
        nombreColumna = columna(numero)
    End Function

    ''' <summary>
    ''' Replaces dtDet with every CLIE_DATOS_CLI row for one cup. It adds a computed nombre column
    ''' made of the first name, a space and the surname.
    ''' </summary>
    Private Sub CargarDetalle(cup As String)
        Try
            Dim Command As SqlClient.SqlCommand
            Dim SQL As String
            ' isnull guards only nom_tit. Under SQL Server's default concatenation rules, a NULL
            ' ape_tit still makes nombre NULL.
            SQL = "select *, isnull(nom_tit,'') + ' ' + ape_tit as nombre from CLIE_DATOS_CLI where cup = @cup"
            Command = New SqlClient.SqlCommand(SQL, dbTraspaso)
            ' The cup goes in as a parameter instead of being spliced into the SQL text. A Nothing
            ' cup is sent as an empty string, so that case matches no NULL cup rows.
            Command.Parameters.AddWithValue("@cup", If(cup, ""))
            ' A CommandTimeout of 0 lets the query run with no time limit.
            Command.CommandTimeout = 0
            Dim da As New SqlClient.SqlDataAdapter(Command)
            ' dtDet is replaced before Fill, so a failing Fill leaves an empty table rather than
            ' the previous cup's rows. Fill opens and closes dbTraspaso itself if it is closed.
            dtDet = New DataTable
            da.Fill(dtDet)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Toggles the export options panel. It is placed at a fixed point and brought to the front so
    ''' it draws over sibling controls.
    ''' </summary>
    Private Sub btnExportar_Click(sender As Object, e As EventArgs)
        If Not pnlExportar.Visible Then
            pnlExportar.Location = New System.Drawing.Point(440, 128)
            pnlExportar.Visible = True
            pnlExportar.BringToFront()
        Else
            pnlExportar.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Acts only when conTotal is positive. The consumption export runs synchronously on the UI
    ''' thread, unlike the info export, so the form does not respond until ExportarConsumosExcel
    ''' returns.
    ''' </summary>
    Private Sub btnExportarConsumos_Click(sender As Object, e As EventArgs) Handles btnExportarConsumos.Click
        If conTotal > 0 Then
            If MessageBox.Show("¿Desea exportar los consumos de los Cups mostrados a Excel?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                ' Hidden before the export starts so the panel does not stay open over the form
                ' during the work.
                pnlExportar.Visible = False
                ExportarConsumosExcel()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts the info export on a background thread after confirmation, only when conTotal is
    ''' positive.
    ''' </summary>
    Private Sub btnExportarInfo_Click(sender As Object, e As EventArgs) Handles btnExportarInfo.Click
        Try
            If conTotal > 0 Then
                If MessageBox.Show("¿Desea exportar la información mostrada a Excel?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    pnlExportar.Visible = False
                    ' A new worker is created on each confirmed click. Because the field is
                    ' declared with WithEvents, assigning it rewires the DoWork, ProgressChanged
                    ' and RunWorkerCompleted handlers to the new instance.
                    ExportarInfoBG = New System.ComponentModel.BackgroundWorker
                    ExportarInfoBG.WorkerSupportsCancellation = True
                    ExportarInfoBG.WorkerReportsProgress = True
                    ' The work starts before the tab is locked. The worker's ProgressChanged and
                    ' RunWorkerCompleted events are raised through the UI thread, so they cannot
                    ' run until this handler returns. By then the lock and the loading panel are
                    ' in place.
                    ExportarInfoBG.RunWorkerAsync()
                    ' Locks the tab while the export runs. RunWorkerCompleted is what unlocks it.
                    bloquearTabTraspaso(True)
                    pnlCargando.Visible = True
                    lblEstado.Text = ""
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread, so ExportarInfoExcel runs off the UI thread. Any direct
    ''' control access inside it would come from that thread.
    ''' </summary>
    Private Sub ExportarInfoBG_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ExportarInfoBG.DoWork
        ExportarInfoExcel()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. The value passed to ReportProgress is shown as a count of exported
    ''' records, not as a percentage.
    ''' </summary>
    Private Sub ExportarInfoBG_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles ExportarInfoBG.ProgressChanged
        pnlCargando.Visible = True
        lblEstado.Text = "     " & e.ProgressPercentage & " registros exportados"
    End Sub

    ''' <summary>
    ''' Raised on the UI thread after DoWork returns or throws. It hides the loading panel and
    ''' releases the tab lock taken when the export started.
    ''' </summary>
    Private Sub ExportarInfoBG_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ExportarInfoBG.RunWorkerCompleted
        pnlCargando.Visible = False
        bloquearTabTraspaso(False)
    End Sub

    ''' <summary>
    ''' Mirrors btnExportarInfo_Click for the V1 view. It uses conTotalV1 as the gate, plus its own
    ''' panel, worker, lock and status label.
    ''' </summary>
    Private Sub btnExportarInfoV1_Click(sender As Object, e As EventArgs) Handles btnExportarInfoV1.Click
        Try
            If conTotalV1 > 0 Then
                If MessageBox.Show("¿Desea exportar la información mostrada a Excel?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    pnlExportarV1.Visible = False
                    ' A new worker each time. WithEvents rebinds the V1 handlers to it before
                    ' RunWorkerAsync is called.
                    ExportarInfoBGV1 = New System.ComponentModel.BackgroundWorker
                    ExportarInfoBGV1.WorkerSupportsCancellation = True
                    ExportarInfoBGV1.WorkerReportsProgress = True
                    ExportarInfoBGV1.RunWorkerAsync()
                    ' Locked here and unlocked in ExportarInfoBGV1_RunWorkerCompleted.
                    bloquearTabTraspasoV1(True)
                    pnlCargandoV1.Visible = True
                    lblEstadoV1.Text = ""
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Runs ExportarInfoExcelV1 on the worker thread.
    ''' </summary>
    Private Sub ExportarInfoBGV1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ExportarInfoBGV1.DoWork
        ExportarInfoExcelV1()
    End Sub

    ''' <summary>
    ''' Shows the reported progress value as a record count on the V1 status label.
    ''' </summary>
    Private Sub ExportarInfoBGV1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles ExportarInfoBGV1.ProgressChanged
        pnlCargandoV1.Visible = True
        lblEstadoV1.Text = "     " & e.ProgressPercentage & " registros exportados"
    End Sub

    ''' <summary>
    ''' Hides the V1 loading panel and unlocks the V1 tab once the worker has finished, whatever the
    ''' outcome.
    ''' </summary>
    Private Sub ExportarInfoBGV1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ExportarInfoBGV1.RunWorkerCompleted
        pnlCargandoV1.Visible = False
        bloquearTabTraspasoV1(False)
    End Sub

End Class

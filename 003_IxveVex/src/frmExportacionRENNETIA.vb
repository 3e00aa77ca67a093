' Exports supply-point records from the SQL Server database into four CSV files: installations,
' contracts, settlement prices and price variables, one per export button, after a password prompt
' when the form loads. Every export follows the same path: check the selection, build a
' parameterised SELECT over either the code range typed in TxtCodDesde/txtCodHasta or the codes
' listed in lb, fill a DataTable, and copy each row into a second DataTable whose columns fix the
' file layout. It then reserves a version number through getVersion and hands the table to
' Rfc4180WriterCV. Whether the range or the list is used depends only on pnlExcel.Visible, which
' Importar sets and btnCerrarExcel clears. The four lookup buttons share one GridBuscar, and the
' grid's position on screen records which pair of text boxes a double-click fills.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.OleDb

''' <summary>
''' The export handlers keep nothing between clicks: they read the selection from the controls each
''' time they run. The only record kept across runs is the version counter that getVersion stores in
''' VersionFichero.
''' </summary>
Public Class frmExportacionRENNETIA
    ''' <summary>
    ''' Runs before the form is shown and asks for a password with InputBox. Any text other than the
    ''' fixed value, a cancelled prompt included, shows a warning and closes the form. An exception
    ''' raised here is shown, but the form stays open.
    ''' </summary>
    Private Sub frmExportacionRENNETIA_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Dim contrasena As String = InputBox("Debe introducir una contraseña para ejecutar esta utilidad", "Welnerio")
            If contrasena <> "CONTRASENA_PLACEHOLDER" Then
                MessageBox.Show("La contraseña no es correcta", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

#Region "Exportaciones"

    ''' <summary>
    ''' Writes the installation file whose name starts with "1INSTALACION_". One output row is made
    ''' per query row: powers are picked per tariff, dates are re-formatted, the voltage is reduced
    ''' to a number, and the distributor code is padded.
    ''' </summary>
    Private Sub btnInstalacion_Click(sender As Object, e As EventArgs) Handles btnInstalacion.Click
        Try
            ' Empty code boxes are accepted only while the Excel panel is visible, and then the
            ' list is used instead of the range, and the order check on the next lines is skipped.
            If TxtCodDesde.Text = "" Or txtCodHasta.Text = "" Then
                If pnlExcel.Visible Then

                Else
                    MessageBox.Show("Debe seleccionar un rango de abonados", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
            End If
            ' Compares the codes as numbers, and only in range mode.
            If Not pnlExcel.Visible AndAlso Val(TxtCodDesde.Text) > Val(txtCodHasta.Text) Then
                MessageBox.Show("El abonado final debe ser posterior al de inicio", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            ' Each lookup is a LEFT JOIN, so a supply point with no matching tariff, voltage,
            ' province or category row is still exported, with those columns empty. The six
            ' POTMAXP columns are empty literals in the query. CUPS is selected three times: cut
            ' to 20 characters for the first column and whole for the next two.
            Dim sql As String = "SELECT LEFT(CUPS,20) AS CUPS20, CUPS as CUPSDistri, CUPS as CUPSMedidas, left(tipocliente.descripcion, 50) as Descripcion, POT1, POT2, POT3, POT4, POT5, POT6, '' AS POTMAXP1,'' AS POTMAXP2,'' AS POTMAXP3,'' AS POTMAXP4,'' AS POTMAXP5,'' AS POTMAXP6, PCKW_AB as PotenciaInstalada,unidadprogramacion AS CODUNIDFISICA, A.FECHAALTA as fechaInicio, vencimientocontrato as fechaFin, " &
                " TARIFASPEAJES.Texto as CodTarifa, CNAE, TENSIONSUMINISTRO.DESCRIPCION as Tension, Tablaprovincias.CodigoINE as CodProvincia, " &
                " NIF as CIF, NOMBREABONADO as RazonSocial, EMPPEAJE as Distribuidora, categoriascompra.texto AS CuentaNegociadora " &
                " FROM ABONADOS A LEFT JOIN CIUDADES C ON A.EMPRESA=c.EMPRESA AND A.CIUDAD=C.CODIGO " &
                " left join DOMICILIOS D ON A.EMPRESA=D.EMPRESA AND A.CIUDAD=D.CIUDAD AND A.DOMICILIO=D.CODIGO " &
                " LEFT JOIN TABLAFPAGO P ON A.EMPRESA=P.[fpa-emp]	and a.tipocobro=p.[fpa-cod] " &
                " LEFT JOIN CIUDADES CE ON A.EMPRESA=cE.EMPRESA AND A.CIUDADenvio=CE.CODIGO " &
                " left join Tablaprovincias on a.empresa = Tablaprovincias.[prov-emp] and a.provinciasum = Tablaprovincias.[prov-cod] " &
                " left join DOMICILIOS DE ON A.EMPRESA=De.EMPRESA AND A.CIUDADenvio=De.CIUDAD AND A.calleenvio=De.CODIGO " &
                " left join TARIFASPEAJES on a.empresa = TARIFASPEAJES.Empresa and a.tarifapeaje = TARIFASPEAJES.Codigo " &
                " left join TENSIONSUMINISTRO on a.empresa = TENSIONSUMINISTRO.Empresa and a.tension = TENSIONSUMINISTRO.CODIGO " &
                " left join categoriascompra on A.empresa = categoriascompra.empresa and A.CategoriaCompra = categoriascompra.codigo " &
                " left join tipocliente on A.empresa = tipocliente.empresa and A.tipocli = tipocliente.codigo "
            ' The command runs on the form's shared connection db. The WHERE clause and its
            ' parameters are appended below according to the selection mode.
            Dim comando As New SqlCommand()
            comando.Connection = db
            If Not pnlExcel.Visible Then
                ' In range mode both bounds are inclusive. The text box values are given to Int
                ' parameters, so text that cannot convert fails when the query runs, and the Catch
                ' below then shows the message.
                sql = sql & " where a.codabonado >= @desde and a.codabonado <= @hasta"
                comando.Parameters.Add("@desde", SqlDbType.Int).Value = TxtCodDesde.Text
                comando.Parameters.Add("@hasta", SqlDbType.Int).Value = txtCodHasta.Text
            Else
                Dim cadena As String = ""
                sql = sql & " where a.codabonado in ("
                ' In list mode each item in lb becomes its own parameter. The name is built from
                ' Parameters.Count before the Add, so the placeholder in the SQL and the parameter
                ' always share a number. No other parameter exists yet, so three items give "in
                ' (@p0,@p1,@p2," with numbering from zero.
                For Each str As String In lb.Items
                    sql = sql & "@p" & comando.Parameters.Count & ","
                    comando.Parameters.Add("@p" & comando.Parameters.Count, SqlDbType.Int).Value = str
                Next
                ' Drops the comma after the last placeholder and closes the list. lb must hold at
                ' least one item here, or the last comma found is one inside the SELECT list.
                sql = sql.Remove(sql.LastIndexOf(","), 1)
                sql = sql & ")"
            End If
            comando.CommandText = sql
            Dim adp As New SqlDataAdapter(comando)
            Dim dt As New DataTable
            ' Fill opens the connection if it is closed and afterwards leaves it in the state it
            ' found it.
            adp.Fill(dt)
            ' The output table's column order and names become the file's columns and header.
            ' Columns added by name alone are String columns, so every value stored in them is
            ' text.
            Dim d As New DataTable
            d.Columns.Add("CUPS")
            d.Columns.Add("CUPSDistri")
            d.Columns.Add("CUPSMedidas")
            d.Columns.Add("Descripcion")
            d.Columns.Add("Pot1")
            d.Columns.Add("Pot2")
            d.Columns.Add("Pot3")
            d.Columns.Add("Pot4")
            d.Columns.Add("Pot5")
            d.Columns.Add("Pot6")
            d.Columns.Add("PotMax1")
            d.Columns.Add("PotMax2")
            d.Columns.Add("PotMax3")
            d.Columns.Add("PotMax4")
            d.Columns.Add("PotMax5")
            d.Columns.Add("PotMax6")
            d.Columns.Add("PotenciaInstalada")
            d.Columns.Add("CodUnidad")
            d.Columns.Add("FechaInicio")
            d.Columns.Add("FechaFin")
            d.Columns.Add("CodTarifa")
            d.Columns.Add("CNAE")
            d.Columns.Add("Tension")
            d.Columns.Add("CodProvincia")
            d.Columns.Add("CIF")
            d.Columns.Add("RazonSocial")
            d.Columns.Add("Distribuidora")
            d.Columns.Add("CuentaNegociadora")
            ' Copies each query row into the output layout. The two tables use different column
            ' names (CUPS20 becomes CUPS, POT1 becomes Pot1), so every column is mapped by hand.
            For Each dr As DataRow In dt.Rows
                Dim dw As DataRow = d.NewRow
                dw("CUPS") = dr("CUPS20").ToString
                dw("CUPSDistri") = dr("CUPSDistri").ToString
                dw("CUPSMedidas") = dr("CUPSMedidas").ToString()
                dw("Descripcion") = dr("Descripcion").ToString.ToUpper()
                ' Picks which power columns go out, based on the tariff text. An empty tariff, and
                ' any tariff not named below, copies POT1 to POT6 into Pot1 to Pot6. "2.0 A" and
                ' "2.1 A" fill only Pot1, from POT2. "2.0DHA" and "2.1DHA" fill Pot1 from POT1 and
                ' Pot2 from POT3. Columns not assigned stay null. In every case a value whose text
                ' is exactly "0" becomes empty and a decimal comma becomes a dot, so 3,45 is
                ' written as 3.45 while 0,00 is kept as 0.00.
                Select Case dr("CodTarifa").ToString
                    Case ""
                        dw("Pot1") = IIf(dr("POT1").ToString <> "0", dr("POT1").ToString.Replace(",", "."), "")
                        dw("Pot2") = IIf(dr("POT2").ToString <> "0", dr("POT2").ToString.Replace(",", "."), "")
                        dw("Pot3") = IIf(dr("POT3").ToString <> "0", dr("POT3").ToString.Replace(",", "."), "")
                        dw("Pot4") = IIf(dr("POT4").ToString <> "0", dr("POT4").ToString.Replace(",", "."), "")
                        dw("Pot5") = IIf(dr("POT5").ToString <> "0", dr("POT5").ToString.Replace(",", "."), "")
                        dw("Pot6") = IIf(dr("POT6").ToString <> "0", dr("POT6").ToString.Replace(",", "."), "")
                    Case "2.0 A", "2.1 A"
                        dw("Pot1") = IIf(dr("POT2").ToString <> "0", dr("POT2").ToString.Replace(",", "."), "")
                    Case "2.0DHA", "2.1DHA"
                        dw("Pot1") = IIf(dr("POT1").ToString <> "0", dr("POT1").ToString.Replace(",", "."), "")
                        dw("Pot2") = IIf(dr("POT3").ToString <> "0", dr("POT3").ToString.Replace(",", "."), "")
                    Case Else
                        dw("Pot1") = IIf(dr("POT1").ToString <> "0", dr("POT1").ToString.Replace(",", "."), "")
                        dw("Pot2") = IIf(dr("POT2").ToString <> "0", dr("POT2").ToString.Replace(",", "."), "")
                        dw("Pot3") = IIf(dr("POT3").ToString <> "0", dr("POT3").ToString.Replace(",", "."), "")
                        dw("Pot4") = IIf(dr("POT4").ToString <> "0", dr("POT4").ToString.Replace(",", "."), "")
                        dw("Pot5") = IIf(dr("POT5").ToString <> "0", dr("POT5").ToString.Replace(",", "."), "")
                        dw("Pot6") = IIf(dr("POT6").ToString <> "0", dr("POT6").ToString.Replace(",", "."), "")
                End Select
                ' These six values come from the empty literals in the query, so the PotMax
                ' columns are always empty.
                dw("PotMax1") = dr("POTMAXP1").ToString
                dw("PotMax2") = dr("POTMAXP2").ToString
                dw("PotMax3") = dr("POTMAXP3").ToString
                dw("PotMax4") = dr("POTMAXP4").ToString
                dw("PotMax5") = dr("POTMAXP5").ToString
                dw("PotMax6") = dr("POTMAXP6").ToString
                ' The decimal comma becomes a dot, as for the powers, but a zero installed power
                ' is kept rather than blanked.
                dw("PotenciaInstalada") = dr("PotenciaInstalada").ToString.Replace(",", ".")
                dw("CodUnidad") = "NLUZC01"
                ' A null start date, or one that does not parse, leaves FechaInicio empty. A
                ' parsed date is written with ToShortDateString, so its layout follows the current
                ' culture.
                If dr("fechaInicio").ToString <> "" Then
                    Dim fecha As Date
                    If Date.TryParse(dr("fechaInicio"), fecha) Then
                        dw("FechaInicio") = fecha.ToShortDateString
                    Else
                        dw("FechaInicio") = ""
                    End If
                Else
                    dw("FechaInicio") = ""
                End If
                ' The end date is the start date plus 20 years, parsed back from the text just
                ' written, in the same culture. A start of day d, month m, year y ends on
                ' d/m/(y+20); AddYears turns a 29 February start into 28 February. With no start
                ' date the end is empty too.
                If dw("FechaInicio").ToString <> "" Then
                    dw("FechaFin") = Date.Parse(dw("FechaInicio")).AddYears(20).ToShortDateString
                Else
                    dw("FechaFin") = ""
                End If
                ' The tariff text is copied unchanged, so the power mapping above and this column
                ' use the same value.
                dw("CodTarifa") = dr("CodTarifa").ToString
                dw("CNAE") = dr("CNAE").ToString.ToUpper()
                ' Reduces the voltage description to a number. Empty text stays empty, and any
                ' text containing "380" becomes "380". Text of at most two characters once spaces
                ' are removed is copied unchanged. Longer text has its number taken from the end,
                ' as below, and becomes empty if those characters do not parse.
                Dim ten As String = ""
                If dr("Tension").ToString <> "" Then
                    If dr("Tension").ToString.ToUpper.Contains("380") Then
                        ten = "380"
                    Else
                        ten = dr("Tension")
                        If ten.ToString.Replace(" ", "").Length > 2 Then
                            Dim numero As Double = 0.0
                            ' When the value ends in a letter, the three characters before it are
                            ' read, so "230 V" becomes "230V" and gives 230. With exactly three
                            ' characters, the two before the letter are read.
                            If Not IsNumeric(ten.ToString.Substring(ten.ToString.Length - 1, 1)) Then
                                Dim largo As Integer = dr("Tension").ToString.Replace(" ", "").Length
                                If Double.TryParse(dr("Tension").ToString.Replace(" ", "").Substring(Math.Max(largo - 4, 0), Math.Min(largo - 1, 3)), numero) Then
                                    ' Double.Parse turns the characters into a number. Assigning
                                    ' it to the String ten converts it back to text in the current
                                    ' culture, and the Replace when the column is written turns
                                    ' any decimal comma into a dot.
                                    ten = Double.Parse(dr("Tension").ToString.Replace(" ", "").Substring(Math.Max(largo - 4, 0), Math.Min(largo - 1, 3)))
                                Else
                                    ten = ""
                                End If
                            Else
                                ' When the text ends in a digit, the last three characters are
                                ' parsed, so "400" gives 400 and "3x400" also gives 400.
                                Dim largo As Integer = dr("Tension").ToString.Replace(" ", "").Length
                                If Double.TryParse(dr("Tension").ToString.Replace(" ", "").Substring(largo - 3, 3), numero) Then
                                    ten = Double.Parse(dr("Tension").ToString.Replace(" ", "").Substring(largo - 3, 3))
                                Else
                                    ten = ""
                                End If
                            End If
                        End If
                    End If
                End If
                ' The voltage is written with a dot as decimal separator. "380" and empty text
                ' pass through unchanged.
                dw("Tension") = ten.ToString.Replace(",", ".")
                dw("CodProvincia") = dr("CodProvincia").ToString
                dw("CIF") = ""
                dw("RazonSocial") = ""
                ' Pads the distributor code to four characters with leading zeros, so 31 becomes
                ' 0031. Longer codes are kept whole, and an empty one becomes 0000.
                dw("Distribuidora") = dr("Distribuidora").ToString.PadLeft(4, "0")
                dw("CuentaNegociadora") = dr("CuentaNegociadora").ToString.ToUpper
                d.Rows.Add(dw)
            Next
            ' getVersion records and returns the next version for this exact file name. The name
            ' includes today's date in yyyyMMdd form, so numbering restarts at 1 each day. Padding
            ' to two characters turns 3 into 03, giving a name like 1INSTALACION_<yyyyMMdd>03.csv.
            ' The number is reserved before the file is written, so a later failure still uses it
            ' up.
            Dim version As String = getVersion("1INSTALACION_" & Now.ToString("yyyyMMdd")).PadLeft(2, "0")
            Dim archivo As String = AppPath(True) & "1INSTALACION_" & Now.ToString("yyyyMMdd") & version & ".csv"
            ' False overwrites any file of the same name instead of appending. Encoding.ASCII
            ' replaces each character outside ASCII, such as accented letters and Ñ, with a
            ' question mark. All four exports pass their table and True to
            ' Rfc4180WriterCV.WriteDataTable.
            Using sw As New StreamWriter(archivo, False, System.Text.Encoding.ASCII)
                Rfc4180WriterCV.WriteDataTable(d, sw, True)
            End Using
            ' Reached only when every step above succeeded. An exception anywhere skips this
            ' message and shows the error text instead, and if it happens before the StreamWriter
            ' opens, no file is written.
            MessageBox.Show("Proceso completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' The toolbar button closes the form without any export.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the contract file whose name starts with "2Cont_ret_unif_". Besides the main query,
    ''' each returned row runs further queries through getContratoPadre, getConsumos, getMedidasFact
    ''' and getSAE_MA, plus getDescripcionContratoPadre and getIndiceReferencia when they apply. The
    ''' time taken therefore grows with the number of rows.
    ''' </summary>
    Private Sub btnContrato_Click(sender As Object, e As EventArgs) Handles btnContrato.Click
        Try
            If TxtCodDesde.Text = "" Or txtCodHasta.Text = "" Then
                If pnlExcel.Visible Then

                Else
                    MessageBox.Show("Debe seleccionar un rango de abonados", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
            End If
            If Not pnlExcel.Visible AndAlso Val(TxtCodDesde.Text) > Val(txtCodHasta.Text) Then
                MessageBox.Show("El abonado final debe ser posterior al de inicio", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            ' The joins are nested in parentheses, one level per join, and all are LEFT JOINs, so
            ' every selected supply point appears even without its lookup rows. Addresses are
            ' built from street, number, extension and clarifier with isnull around each part, so
            ' a missing part adds an empty string but keeps its separating space. The Contadores
            ' join compares tipoaparato and claseaparato with abonados.empresa - abonados.empresa
            ' + 1, which is 1 for any non-null company. A supply point with several such meters
            ' therefore yields one query row, and one output row, per meter.
            Dim sql As String = " Select Abonados.codabonado as CodigoContrato, Abonados.nombretitular, Abonados.CUPS," &
            "TiposCualificados.Indexada as TipoContrato, Tar.texto as CodigoMatriz, '' NoAplicaNumeroPeriodos," &
            " '' as ContratoPadreReferencia, categoriascompra.texto as DescripcionContratoPadre, Abonados.nif as CIF, '' as IndiceReferencia, " &
            " '' as ConsumoContratado, '' as ConsumoAnual, '' as NoAplicaConsumoHorario, '' as NoAplicaBandaFijaContratosMixtos, " &
            " Abonados.fechaaltacomer as FechaFirmaContrato, " &
            " (isnull(DomiciliosTit.NombreCalle, '') + ' ' + isnull(convert(nvarchar(10),Abonados.NumeroTitular),'') + ' ' + " &
            " isnull(Abonados.ExtensionTitular,'') + ' ' + isnull(Abonados.AclaradorTitular,'')) as DF_CALLE, " &
            " CiudadesTit.[texto-ciudad] as DF_CIUDAD, " &
            " Abonados.CodigoPostalTitular as DF_CODPOSTAL, " &
            " abonados.fechaalta as fechaInicioContrato, abonados.fechaaltacomer as fechaActivacion, abonados.fechabaja as fechaFinContrato, " &
            " Abonados.FechaBaja as fechaFinDefinitiva, Abonados.condabo as ContratoATR, '' as MedidasFactATR, '' as NoAplicaTakePay, " &
            " '' as AplicaCAE, propiedades.Descripcion as AplicaAlquiler, Abonados.NombreTitular as nombreContacto, " &
            " abonados.emailtitular as emailContacto, 0 as AplicaServicioLectura, '' as AplicaImpuestoMunicipal, '' as TPAplicaImpuestoElectrico, " &
            " '' as TEAplicaImpuestoElectrico, Abonados.unificarfactura as FacturaAgrupada, '' as PermitirDescuentoFijo, '' as NoAplicaCongelTP, '' as NoAplicaCongelTE, " &
            " '' as NoAplicaDesglote, Abonados.plazodevolucion as DiasReenvioFactura, " &
            " (isnull(Domicilios.NombreCalle, '') + ' ' + isnull(convert(nvarchar(10),Abonados.NumDomicilio),'') + ' ' + " &
            " isnull(Abonados.ExtNumeroDomici1, '') + ' ' + isnull(Abonados.AmpExtension1,'')) as DS_CALLE, " &
            " Ciudades.[texto-ciudad] as DS_POBLACION, " &
            " Ciudades.[texto-ciudad] as DS_MUNICIPIO, " &
            " Ciudades.[texto-ciudad] as DS_CIUDAD, " &
            " Abonados.Distripostal as DS_CODPOSTAL, " &
            " p.[fpa-text] as FormaPago, Abonados.IBAN as IBAN, " &
            " '' as DiasVencimiento, abonados.nombreenvio as DE_RAZONSOCIAL, " &
            " (isnull(DomiciliosEnv.NombreCalle, '') + ' ' + isnull(convert(nvarchar(10),Abonados.NumeroEnvio),'') + ' ' + " &
            " isnull(Abonados.ExtensionEnvio,'')) as DE_CALLE, " &
            " CiudadesEnv.[texto-ciudad] as DE_POBLACION, " &
            " CiudadesEnv.[texto-ciudad] as DE_MUNICIPIO, " &
            " provinciasEnv.[prov-nom] as DE_PROVINCIA, " &
            " abonados.codpostalenvio as DE_CODPOSTAL, " &
            " Abonados.impresionfactura as TipoEnvio, abonados.telefonotitular, '' as SAE_MA, Abonados.Agente as Agente " &
            " from ((((((((((((((Abonados left join Empresa on Abonados.Empresa=Empresa.codigoempresa ) " &
            " left join categoriascompra on Abonados.empresa = categoriascompra.empresa and Abonados.CategoriaCompra = categoriascompra.codigo)" &
            " left join Domicilios on Abonados.empresa=Domicilios.empresa and Abonados.Domicilio=Domicilios.Codigo and Abonados.Ciudad=Domicilios.Ciudad ) " &
            " left join Ciudades on Abonados.Empresa=Ciudades.Empresa and Abonados.Ciudad=Ciudades.Codigo ) " &
            " left join Domicilios as DomiciliosTit on Abonados.empresa=DomiciliosTit.empresa and Abonados.CalleTitular=DomiciliosTit.Codigo and Abonados.PoblacionTitular=DomiciliosTit.Ciudad ) " &
            " left join Ciudades as CiudadesTit on Abonados.Empresa=CiudadesTit.Empresa and Abonados.PoblacionTitular=CiudadesTit.Codigo and Abonados.ProvinciaTitular = CiudadesTit.Provincia) " &
            " left join Domicilios as DomiciliosEnv on Abonados.empresa=DomiciliosEnv.empresa and Abonados.CalleEnvio=DomiciliosEnv.Codigo and Abonados.CiudadEnvio=DomiciliosEnv.Ciudad ) " &
            " left join Ciudades as CiudadesEnv on Abonados.Empresa=CiudadesEnv.Empresa and Abonados.CiudadEnvio=CiudadesEnv.Codigo and Abonados.ProvinciaEnvio= CiudadesEnv.Provincia) " &
            " left join tablaprovincias as provinciasEnv on Abonados.empresa = provinciasEnv.[prov-emp] and Abonados.ProvinciaEnvio = provinciasEnv.[prov-cod] ) " &
            " left join tablaprovincias as provinciasTit on Abonados.empresa = provinciastit.[prov-emp] and Abonados.ProvinciaTitular = provinciastit.[prov-cod] ) " &
            " left join TarifasPeajes tar on Abonados.Empresa=tar.empresa and Abonados.TarifaPeaje=tar.codigo ) " &
            " left join contadores on Abonados.empresa = Contadores.EMPRESA and abonados.empresa - abonados.empresa +1 = Contadores.tipoaparato and abonados.empresa - abonados.empresa +1 = contadores.claseaparato and contadores.abonado = Abonados.CodAbonado) " &
            " left join propiedades on abonados.empresa = propiedades.empresa and contadores.propiedad = propiedades.codigo) " &
            " left join TiposCualificados on Abonados.empresa = TiposCualificados.Empresa and Abonados.tipocualificado = TiposCualificados.Codigo) " &
            " LEFT JOIN TABLAFPAGO P ON Abonados.EMPRESA=P.[fpa-emp] and Abonados.tipocobro=p.[fpa-cod] "
            ' Same range-or-list filter as the installation export, here written against
            ' abonados.codabonado.
            Dim comando As New SqlCommand()
            comando.Connection = db
            If Not pnlExcel.Visible Then
                sql = sql & " where abonados.codabonado >= @desde and abonados.codabonado <= @hasta"
                comando.Parameters.Add("@desde", SqlDbType.Int).Value = TxtCodDesde.Text
                comando.Parameters.Add("@hasta", SqlDbType.Int).Value = txtCodHasta.Text
            Else
                Dim cadena As String = ""
                sql = sql & " where abonados.codabonado in ("
                ' Placeholders are numbered from Parameters.Count, so the SQL text and the
                ' parameter collection stay in step.
                For Each str As String In lb.Items
                    sql = sql & "@p" & comando.Parameters.Count & ","
                    comando.Parameters.Add("@p" & comando.Parameters.Count, SqlDbType.Int).Value = str
                Next
                sql = sql.Remove(sql.LastIndexOf(","), 1)
                sql = sql & ")"
            End If
            comando.CommandText = sql
            Dim adp As New SqlDataAdapter(comando)
            Dim dt As New DataTable
            adp.Fill(dt)
            ' Output layout for the contract file. Several names differ from the query aliases,
            ' such as CUPSInstalacion, FechaFirma and NumeroPeriodos, so the loop below maps each
            ' one explicitly.
            Dim d As New DataTable
            d.Columns.Add("CodigoContrato")
            d.Columns.Add("NombreTitular")
            d.Columns.Add("CUPSInstalacion")
            d.Columns.Add("TipoContrato")
            d.Columns.Add("CodigoMatriz")
            d.Columns.Add("NumeroPeriodos")
            d.Columns.Add("ContratoPadreReferencia")
            d.Columns.Add("DescripcionCotratoReferencia")
            d.Columns.Add("CIF")
            d.Columns.Add("IndiceReferencia")
            d.Columns.Add("ConsumoContratado")
            d.Columns.Add("ConsumoAnual")
            d.Columns.Add("ConsumoHorario")
            d.Columns.Add("BandaFija")
            d.Columns.Add("FechaFirma")
            d.Columns.Add("DF_CALLE")
            d.Columns.Add("DF_CIUDAD")
            d.Columns.Add("DF_CodPostal")
            d.Columns.Add("FechaInicioContrato")
            d.Columns.Add("FechaActivacionContrato")
            d.Columns.Add("FechaFinalContrato")
            d.Columns.Add("FechaFinalDefinitiva")
            d.Columns.Add("ContratoATR")
            d.Columns.Add("MedidasFact")
            d.Columns.Add("TakePay")
            d.Columns.Add("CAE")
            d.Columns.Add("AlquilerContador")
            d.Columns.Add("NombreContacto")
            d.Columns.Add("EmailContacto")
            d.Columns.Add("ServicioLectura")
            d.Columns.Add("ImpuestoMunicipal")
            d.Columns.Add("TPImpuestoElectrico")
            d.Columns.Add("TEImpuestoElectrico")
            d.Columns.Add("FacturaAgrupada")
            d.Columns.Add("PermitirDescuentoFijo")
            d.Columns.Add("CongelTP")
            d.Columns.Add("CongelTE")
            d.Columns.Add("Desglote")
            d.Columns.Add("DiasReenvioFactura")
            d.Columns.Add("DS_CALLE")
            d.Columns.Add("DS_POBLACION")
            d.Columns.Add("DS_MUNICIPIO")
            d.Columns.Add("DS_CIUDAD")
            d.Columns.Add("DS_CodPostal")
            d.Columns.Add("FormaPago")
            d.Columns.Add("IBAN")
            d.Columns.Add("IncFechaVencimiento")
            d.Columns.Add("DE_RAZONSOCIAL")
            d.Columns.Add("DE_CALLE")
            d.Columns.Add("DE_POBLACION")
            d.Columns.Add("DE_MUNICIPIO")
            d.Columns.Add("DE_PROVINCIA")
            d.Columns.Add("DE_CodPostal")
            d.Columns.Add("TipoEnvio")
            d.Columns.Add("TELF_Contacto")
            d.Columns.Add("SAE_MA")
            d.Columns.Add("Agente")
            ' Declared outside the loop so both end-date branches can reuse the start date parsed
            ' for the current row. They read it only when this row's FechaInicioContrato is
            ' non-empty, and that column is filled only after a successful parse, so a value left
            ' by an earlier row is never used.
            Dim fechaInicio As Date
            ' One output row per query row. The per-row helpers each run their own query on db.
            For Each dr As DataRow In dt.Rows
                Dim dw As DataRow = d.NewRow
                ' A contract code is "ENL" plus the supply-point code padded to nine digits, so
                ' 1234 becomes ENL000001234. The parent contract, settlement and price files use
                ' the same format.
                dw("CodigoContrato") = "ENL" & dr("CodigoContrato").ToString.PadLeft(9, "0")
                ' Names, addresses, emails and category texts are upper-cased in the current
                ' culture before being written.
                dw("NombreTitular") = dr("nombretitular").ToString.ToUpper
                ' Keeps at most the first 20 characters of the CUPS. A shorter or empty CUPS is
                ' kept as it is.
                dw("CUPSInstalacion") = Strings.Left(dr("CUPS").ToString, 20)
                ' "S" in TiposCualificados.Indexada marks the contract as I. Any other value, and
                ' a missing row, gives F. IndiceReferencia further down depends on this result.
                If dr("TipoContrato").ToString <> "" Then
                    If dr("TipoContrato").ToString = "S" Then
                        dw("TipoContrato") = "I"
                    Else
                        dw("TipoContrato") = "F"
                    End If
                Else
                    dw("TipoContrato") = "F"
                End If
                ' An unknown or empty tariff gives an empty matrix code.
                dw("CodigoMatriz") = getCodigoMatriz(dr("CodigoMatriz").ToString())
                dw("NumeroPeriodos") = dr("NoAplicaNumeroPeriodos").ToString()
                ' getContratoPadre returns the raw code of the lowest-coded earlier supply point
                ' with the same NIF. padreCod keeps that raw code for the description lookup,
                ' while padre is reformatted as ENL plus nine digits. With no parent both stay
                ' empty, and the description falls back to this supply point's own purchase
                ' category.
                Dim padre As String = getContratoPadre(dr("CodigoContrato").ToString(), dr("CIF").ToString())
                Dim padreCod As String = ""
                If padre <> "" Then
                    padreCod = padre
                    padre = "ENL" & padre.PadLeft(9, "0")
                End If
                dw("ContratoPadreReferencia") = padre
                If padre <> "" Then
                    dw("DescripcionCotratoReferencia") = getDescripcionContratoPadre(padreCod).ToUpper()
                Else
                    dw("DescripcionCotratoReferencia") = dr("DescripcionContratoPadre").ToString.ToUpper
                End If
                dw("CIF") = dr("CIF").ToString
                ' The reference index is looked up only for indexed contracts. Types "VA" and "PV"
                ' map to fixed index codes. Any other non-empty type leaves the column unassigned,
                ' so it stays null rather than empty text.
                If dw("TipoContrato").ToString = "I" Then
                    Dim indice As String = getIndiceReferencia(dr("CodigoContrato").ToString())
                    If indice <> "" Then
                        If indice = "VA" Then
                            dw("IndiceReferencia") = "PR_OMEL_H"
                        ElseIf indice = "PV" Then
                            dw("IndiceReferencia") = "PVPC_PR_PVPC_H"
                        End If
                    Else
                        dw("IndiceReferencia") = ""
                    End If
                Else
                    dw("IndiceReferencia") = ""
                End If
                ' getConsumos returns the last year's period consumptions summed and divided by
                ' 1000. Its text follows the current culture, so a decimal comma is turned into a
                ' dot: 2,5 becomes 2.5.
                dw("ConsumoContratado") = getConsumos(dr("CodigoContrato").ToString()).ToString.Replace(",", ".")
                dw("ConsumoAnual") = ""
                dw("ConsumoHorario") = dr("NoAplicaConsumoHorario").ToString()
                dw("BandaFija") = dr("NoAplicaBandaFijaContratosMixtos").ToString()
                ' Same pattern as the other dates: null or unparseable values give empty text, and
                ' parsed ones use the current culture's short date form.
                If dr("FechaFirmaContrato").ToString <> "" Then
                    Dim fecha As Date
                    If Date.TryParse(dr("FechaFirmaContrato"), fecha) Then
                        dw("FechaFirma") = fecha.ToShortDateString
                    Else
                        dw("FechaFirma") = ""
                    End If
                Else
                    dw("FechaFirma") = ""
                End If
                dw("DF_CALLE") = dr("DF_CALLE").ToString.ToUpper()
                dw("DF_CIUDAD") = dr("DF_CIUDAD").ToString.ToUpper()
                dw("DF_CodPostal") = dr("DF_CODPOSTAL").ToString()
                ' The start date is parsed into the shared fechaInicio so the end-date branches
                ' can add a year to it.
                If dr("fechaInicioContrato").ToString <> "" Then
                    If Date.TryParse(dr("fechaInicioContrato"), fechaInicio) Then
                        dw("FechaInicioContrato") = fechaInicio.ToShortDateString()
                    Else
                        dw("FechaInicioContrato") = ""
                    End If
                Else
                    dw("FechaInicioContrato") = ""
                End If
                If dr("fechaActivacion").ToString <> "" Then
                    Dim fecha As Date
                    If Date.TryParse(dr("fechaActivacion"), fecha) Then
                        dw("FechaActivacionContrato") = fecha.ToShortDateString()
                    Else
                        dw("FechaActivacionContrato") = ""
                    End If
                Else
                    dw("FechaActivacionContrato") = ""
                End If
                ' When the end date parses, it fills both the contract end and the definitive end
                ' with the same value.
                If dr("fechaFinContrato").ToString <> "" Then
                    Dim fecha As Date
                    If Date.TryParse(dr("fechaFinContrato"), fecha) Then
                        dw("FechaFinalContrato") = fecha.ToShortDateString()
                        dw("FechaFinalDefinitiva") = fecha.ToShortDateString()
                    Else
                        ' Whenever the end date is missing or cannot be parsed, both end columns
                        ' get this row's start date plus one year, when that start date was read.
                        If dw("FechaInicioContrato").ToString <> "" Then
                            dw("FechaFinalContrato") = fechaInicio.AddYears(1).ToShortDateString()
                            dw("FechaFinalDefinitiva") = fechaInicio.AddYears(1).ToShortDateString()
                        End If
                    End If
                Else
                    ' With no usable start date, the two end columns stay null, since neither
                    ' branch assigns them.
                    If dw("FechaInicioContrato").ToString <> "" Then
                        dw("FechaFinalContrato") = fechaInicio.AddYears(1).ToShortDateString()
                        dw("FechaFinalDefinitiva") = fechaInicio.AddYears(1).ToShortDateString()
                    End If
                End If
                ' Every contract gets the same fixed values for ContratoATR, CAE,
                ' AlquilerContador, the service and tax flags, the discount and freeze flags, and
                ' IncFechaVencimiento, whatever the database holds.
                dw("ContratoATR") = "1"
                ' The value is "1" when the company has at least one meter row for this supply
                ' point, "2" when it has none, and empty text if the lookup fails.
                dw("MedidasFact") = getMedidasFact(dr("CodigoContrato").ToString())
                dw("TakePay") = dr("NoAplicaTakePay").ToString()
                dw("CAE") = "0"
                dw("AlquilerContador") = "2"
                dw("NombreContacto") = dr("nombreContacto").ToString.ToUpper
                dw("EmailContacto") = dr("emailContacto").ToString.ToUpper
                dw("ServicioLectura") = "0"
                dw("ImpuestoMunicipal") = "1"
                dw("TPImpuestoElectrico") = "0"
                dw("TEImpuestoElectrico") = "0"
                ' Only the text "N" gives 0. "S", empty text and null all give 1.
                dw("FacturaAgrupada") = IIf(dr("FacturaAgrupada").ToString = "N", "0", "1")
                dw("PermitirDescuentoFijo") = "0"
                dw("CongelTP") = "0"
                dw("CongelTE") = "0"
                dw("Desglote") = "0"
                ' A value of 0 days becomes 30. Null gives empty text, which is not "0", so it
                ' stays empty. Other values are copied as read.
                dw("DiasReenvioFactura") = IIf(dr("DiasReenvioFactura").ToString <> "0", dr("DiasReenvioFactura").ToString(), "30")
                dw("DS_CALLE") = dr("DS_CALLE").ToString.ToUpper()
                dw("DS_POBLACION") = dr("DS_POBLACION").ToString.ToUpper()
                dw("DS_MUNICIPIO") = dr("DS_MUNICIPIO").ToString.ToUpper()
                dw("DS_CIUDAD") = dr("DS_CIUDAD").ToString.ToUpper().ToUpper()
                dw("DS_CodPostal") = dr("DS_CODPOSTAL").ToString()
                dw("FormaPago") = dr("FormaPago").ToString()
                dw("IBAN") = dr("IBAN").ToString()
                dw("IncFechaVencimiento") = "7"
                dw("DE_RAZONSOCIAL") = dr("DE_RAZONSOCIAL").ToString.ToUpper()
                dw("DE_CALLE") = dr("DE_CALLE").ToString.ToUpper()
                dw("DE_POBLACION") = dr("DE_POBLACION").ToString.ToUpper()
                dw("DE_MUNICIPIO") = dr("DE_MUNICIPIO").ToString.ToUpper()
                dw("DE_PROVINCIA") = dr("DE_PROVINCIA").ToString.ToUpper()
                dw("DE_CodPostal") = dr("DE_CODPOSTAL").ToString()
                If dr("TipoEnvio").ToString <> "" Then
                    If dr("TipoEnvio").ToString = "E" Then
                        dw("TipoEnvio") = "0"
                    ElseIf dr("TipoEnvio").ToString = "I" Then
                        dw("TipoEnvio") = "1"
                    Else
                        dw("TipoEnvio") = "2"
                    End If
                Else
                    dw("TipoEnvio") = "2"
                End If
                dw("TELF_Contacto") = dr("telefonotitular").ToString
                ' Takes the first description found in LineasFacturaEspecial for this customer in
                ' the current calendar year and month, upper-cased, or empty text when there is
                ' none.
                dw("SAE_MA") = getSAE_MA(dr("CodigoContrato").ToString()).ToUpper()
                ' An agent code gets the AE prefix and four digits: agent 7 becomes AE0007, and a
                ' missing agent AE0000.
                dw("Agente") = "AE" & dr("Agente").ToString.PadLeft(4, "0")
                d.Rows.Add(dw)
            Next
            ' Version and file name are built as for the installation file, under this file's own
            ' counter key.
            Dim version As String = getVersion("2Cont_ret_unif_" & Now.ToString("yyyyMMdd")).PadLeft(2, "0")
            Dim archivo As String = AppPath(True) & "2Cont_ret_unif_" & Now.ToString("yyyyMMdd") & version & ".csv"
            Using sw As New StreamWriter(archivo, False, System.Text.Encoding.ASCII)
                Rfc4180WriterCV.WriteDataTable(d, sw, True)
            End Using
            MessageBox.Show("Proceso completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the settlement-price file whose name starts with "5PAR_LIQUI_". The query returns one
    ''' row per tariff concept for the current month. The loop folds these into one output row per
    ''' supply point, with each concept's energy price placed in PrecioPer1, PrecioPer2 and so on.
    ''' </summary>
    Private Sub btnLiquidacion_Click(sender As Object, e As EventArgs) Handles btnLiquidacion.Click
        Try
            If TxtCodDesde.Text = "" Or txtCodHasta.Text = "" Then
                If pnlExcel.Visible Then

                Else
                    MessageBox.Show("Debe seleccionar un rango de abonados", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
            End If
            If Not pnlExcel.Visible AndAlso Val(TxtCodDesde.Text) > Val(txtCodHasta.Text) Then
                MessageBox.Show("El abonado final debe ser posterior al de inicio", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            ' The current year and month are concatenated into the SQL as integers. Because the
            ' WHERE tests TarifasMLConceptos columns, supply points without a concept row for this
            ' month are dropped despite the LEFT JOIN. Concepts are matched on the supply point's
            ' toll tariff and its GrupoML group.
            Dim sql As String = "select abonados.codabonado, TARIFASPEAJES.Texto, TiposCualificados.Indexada, TarifasMLConceptos.GrupoTarifa, " &
                " TarifasMLConceptos.Concepto, TarifasMLConceptos.PrecioEnergia, Abonados.fechaaltacomer " &
                " from abonados " &
                " left join TiposCualificados on Abonados.empresa = TiposCualificados.Empresa and  Abonados.tipocualificado = TiposCualificados.Codigo " &
                " left join TarifasMLConceptos on Abonados.empresa = TarifasMLConceptos.Empresa and Abonados.Tarifapeaje = TarifasMLConceptos.TarifaML  and TarifasMLConceptos.GrupoTarifa = Abonados.GrupoML " &
                " left join TARIFASPEAJES on Abonados.empresa = tarifaspeajes.empresa and Abonados.TarifaPeaje = TARIFASPEAJES.Codigo " &
                " where (TarifasMLConceptos.Año = " & Now.Year & " And TarifasMLConceptos.Mes = " & Now.Month & ") "
            Dim comando As New SqlCommand()
            comando.Connection = db
            If Not pnlExcel.Visible Then
                ' The condition is appended with AND because the month condition already opened
                ' the WHERE clause.
                sql = sql & " and  codabonado >= @desde and codabonado <= @hasta"
                comando.Parameters.Add("@desde", SqlDbType.Int).Value = TxtCodDesde.Text
                comando.Parameters.Add("@hasta", SqlDbType.Int).Value = txtCodHasta.Text
            Else
                Dim cadena As String = ""
                sql = sql & " and codabonado in ("
                For Each str As String In lb.Items
                    sql = sql & "@p" & comando.Parameters.Count & ","
                    comando.Parameters.Add("@p" & comando.Parameters.Count, SqlDbType.Int).Value = str
                Next
                sql = sql.Remove(sql.LastIndexOf(","), 1)
                sql = sql & ")"
            End If
            comando.CommandText = sql
            Dim adp As New SqlDataAdapter(comando)
            Dim dt As New DataTable
            adp.Fill(dt)
            Dim d As New DataTable
            d.Columns.Add("CodContrato")
            d.Columns.Add("FechaInicio")
            d.Columns.Add("PrecioPer1")
            d.Columns.Add("PrecioPer2")
            d.Columns.Add("PrecioPer3")
            d.Columns.Add("PrecioPer4")
            d.Columns.Add("PrecioPer5")
            d.Columns.Add("PrecioPer6")
            d.Columns.Add("PrecioPer7")
            d.Columns.Add("PrecioPer8")
            d.Columns.Add("PrecioPer9")
            d.Columns.Add("PrecioPer10")
            d.Columns.Add("PrecioPort1")
            d.Columns.Add("PrecioPort2")
            d.Columns.Add("PrecioPort3")
            d.Columns.Add("PrecioPort4")
            d.Columns.Add("PrecioPort5")
            d.Columns.Add("PrecioPort6")
            d.Columns.Add("PrecioPort7")
            d.Columns.Add("PrecioPort8")
            d.Columns.Add("PrecioPort9")
            d.Columns.Add("PrecioPort10")
            d.Columns.Add("PrecioFijoContrato")
            d.Columns.Add("PrecioFijoContratoPort")
            d.Columns.Add("PrecioAlquiler")
            d.Columns.Add("PrecioMensual")
            ' cod holds the code of the row being built and starts at 0, which tells the loop that
            ' no row is pending yet. i is the next free price slot for that code.
            Dim cod As Integer = 0
            Dim i As Integer = 1
            Dim dw As DataRow = Nothing
            ' Builds one output row per supply point from several concept rows. Rows for the same
            ' codabonado must arrive one after another: a code that shows up again later starts a
            ' second output row. The rows are therefore read sorted by code and concept.
            For Each dr As DataRow In dt.Select("", "codabonado, Concepto")
                ' A change of code closes the pending row and starts a new one at slot 1. Code 5
                ' with concepts A and B, then code 8 with A, gives two rows: code 5 with
                ' PrecioPer1 and PrecioPer2, and code 8 with PrecioPer1. Only ten slots exist, so
                ' an eleventh concept for one code names a missing PrecioPer11 column, and the
                ' resulting exception ends the export.
                If dr("CodAbonado") <> cod Then
                    If cod <> 0 Then d.Rows.Add(dw)
                    i = 1
                    dw = d.NewRow
                End If
                ' Rewritten on every concept row with the same value for a given code.
                dw("CodContrato") = "ENL" & dr("CodAbonado").ToString.PadLeft(9, "0")
                ' The start date defaults to the first day of the current month, built by hand as
                ' day/month/year without leading zeros. The comparison below replaces it with the
                ' activation date in short date form when it comes before that date.
                dw("FechaInicio") = "1/" & Now.Month & "/" & Now.Year
                If dr("fechaaltacomer").ToString <> "" Then
                    If dw("FechaInicio") < dr("fechaaltacomer") Then
                        dw("FechaInicio") = dr("fechaaltacomer").toshortdatestring
                    End If
                End If
                ' The energy price is scaled by 1000 and written with a dot, so 0,05 read from the
                ' table becomes 50.
                dw("PrecioPer" & i) = (Double.Parse(dr("PrecioEnergia")) * 1000).ToString.Replace(",", ".")
                i += 1
                cod = dr("Codabonado")
            Next
            ' The last code's row is still pending when the loop ends, so it is added here. With
            ' no query rows, dw is Nothing and the table stays empty.
            If dw IsNot Nothing Then d.Rows.Add(dw)
            Dim version As String = getVersion("5PAR_LIQUI_" & Now.ToString("yyyyMMdd")).PadLeft(2, "0")
            Dim archivo As String = AppPath(True) & "5PAR_LIQUI_" & Now.ToString("yyyyMMdd") & version & ".csv"
            Using sw As New StreamWriter(archivo, False, System.Text.Encoding.ASCII)
                Rfc4180WriterCV.WriteDataTable(d, sw, True)
            End Using
            MessageBox.Show("Proceso completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the price-variable file whose name starts with "6PAR_PRECIOS_". The main query
    ''' supplies only the code and activation date. Every supply point yields four rows, one per
    ''' variable, and each row's single price comes from its own query.
    ''' </summary>
    Private Sub btnPrecios_Click(sender As Object, e As EventArgs) Handles btnPrecios.Click
        Try
            If TxtCodDesde.Text = "" Or txtCodHasta.Text = "" Then
                If pnlExcel.Visible Then

                Else
                    MessageBox.Show("Debe seleccionar un rango de abonados", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
            End If
            If Not pnlExcel.Visible AndAlso Val(TxtCodDesde.Text) > Val(txtCodHasta.Text) Then
                MessageBox.Show("El abonado final debe ser posterior al de inicio", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            Dim sql As String = " Select Codabonado, fechaaltacomer, '' as DESC_TP, '' as DESC_TE, '' as SVA, 0 as DESC_SVA from abonados "
            Dim comando As New SqlCommand()
            comando.Connection = db
            If Not pnlExcel.Visible Then
                sql = sql & " where codabonado >= @desde and codabonado <= @hasta"
                comando.Parameters.Add("@desde", SqlDbType.Int).Value = TxtCodDesde.Text
                comando.Parameters.Add("@hasta", SqlDbType.Int).Value = txtCodHasta.Text
            Else
                Dim cadena As String = ""
                sql = sql & " where codabonado in ("
                For Each str As String In lb.Items
                    sql = sql & "@p" & comando.Parameters.Count & ","
                    comando.Parameters.Add("@p" & comando.Parameters.Count, SqlDbType.Int).Value = str
                Next
                sql = sql.Remove(sql.LastIndexOf(","), 1)
                sql = sql & ")"
            End If
            comando.CommandText = sql
            Dim adp As New SqlDataAdapter(comando)
            Dim dt As New DataTable
            adp.Fill(dt)
            Dim d As New DataTable
            d.Columns.Add("CodContrato")
            d.Columns.Add("Variable")
            d.Columns.Add("FechaInicio")
            d.Columns.Add("PrecioPer1")
            d.Columns.Add("PrecioPer2")
            d.Columns.Add("PrecioPer3")
            d.Columns.Add("PrecioPer4")
            d.Columns.Add("PrecioPer5")
            d.Columns.Add("PrecioPer6")
            d.Columns.Add("PrecioPer7")
            d.Columns.Add("PrecioPer8")
            d.Columns.Add("PrecioPer9")
            d.Columns.Add("PrecioPer10")
            For Each dr As DataRow In dt.Rows
                ' i from 0 to 3 gives the variables DESC_TP, DESC_TE, SVA and DESC_SVA in that
                ' order through getVariable, so the four rows of each contract appear together.
                For i As Integer = 0 To 3
                    Dim dw As DataRow = d.NewRow
                    dw("CodContrato") = "ENL" & dr("CodAbonado").ToString.PadLeft(9, "0")
                    dw("Variable") = getVariable(i)
                    dw("FechaInicio") = "1/" & Now.Month & "/" & Now.Year
                    If dr("fechaaltacomer").ToString <> "" Then
                        If dw("FechaInicio") < dr("fechaaltacomer") Then
                            dw("FechaInicio") = dr("fechaaltacomer").toshortdatestring
                        End If
                    End If
                    ' Each variable reads a different source. SVA takes the unit price and
                    ' DESC_SVA the discount from LineasFacturaEspecial for the current month.
                    ' DESC_TP and DESC_TE take the power and energy discounts from
                    ' TarifasMLConceptos. Decimal commas become dots.
                    If dw("Variable") = "SVA" Then
                        dw("PrecioPer1") = getPrecioSVA(dr("CodAbonado")).Replace(",", ".")
                    ElseIf dw("Variable") = "DESC_TP" Then
                        dw("PrecioPer1") = getDescuentosTP(dr("CodAbonado")).Replace(",", ".")
                    ElseIf dw("Variable") = "DESC_TE" Then
                        dw("PrecioPer1") = getDescuentosTE(dr("CodAbonado")).Replace(",", ".")
                    Else
                        dw("PrecioPer1") = getDescuentoSVA(dr("CodAbonado")).Replace(",", ".")
                    End If
                    ' No row found, or a failed lookup, gives empty text, which is written as 0
                    ' instead. PrecioPer2 to PrecioPer10 are never set and stay null.
                    If dw("PrecioPer1").ToString = "" Then dw("PrecioPer1") = "0"
                    d.Rows.Add(dw)
                Next
            Next
            Dim version As String = getVersion("6PAR_PRECIOS_" & Now.ToString("yyyyMMdd")).PadLeft(2, "0")
            Dim archivo As String = AppPath(True) & "6PAR_PRECIOS_" & Now.ToString("yyyyMMdd") & version & ".csv"
            Using sw As New StreamWriter(archivo, False, System.Text.Encoding.ASCII)
                Rfc4180WriterCV.WriteDataTable(d, sw, True)
            End Using
            MessageBox.Show("Proceso completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the row index of the price export to a variable name. Any index other than 0, 1 or 2
    ''' gives DESC_SVA.
    ''' </summary>
    Private Function getVariable(ByVal i As Integer) As String
        Try
            Select Case i
                Case 0
                    Return "DESC_TP"
                Case 1
                    Return "DESC_TE"
                Case 2
                    Return "SVA"
                Case Else
                    Return "DESC_SVA"
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Gives the measurement flag for the contract file. The query fetches every meter of the
    ''' supply point in the current company, but only whether any row came back is used. An error
    ''' shows a message and returns empty text, which is then written as it is.
    ''' </summary>
    Private Function getMedidasFact(ByVal abonado As String) As String
        Try
            Dim sql As String = "select * from Contadores where EMPRESA = @empresa and abonado = @abonado"
            Dim cm As New SqlCommand(sql, db)
            cm.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cm.Parameters.Add("@abonado", SqlDbType.Int).Value = abonado
            Dim dp As New SqlDataAdapter(cm)
            Dim dt As New DataTable
            dp.Fill(dt)
            If dt.Rows.Count > 0 Then
                Return "1"
            Else
                Return "2"
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Finds the parent contract among supply points of the current company that have the same NIF,
    ''' a lower code and a condabo other than 'baja'; the ORDER BY makes the lowest code win. If
    ''' codes 100, 250 and 300 share a NIF, 250 and 300 both get 100, and 100 gets empty text. A
    ''' blank or all-space NIF returns empty text without querying.
    ''' </summary>
    Private Function getContratoPadre(ByVal abonado As String, ByVal CIF As String) As String
        Try
            If CIF.Trim = "" Then
                Return ""
            End If
            Dim sql As String = "select * from abonados where empresa = @empresa and NIF = @NIF and codabonado < @abonado and condabo <> 'baja' order by codabonado"
            Dim cm As New SqlCommand(sql, db)
            cm.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cm.Parameters.Add("@NIF", SqlDbType.NVarChar).Value = CIF
            cm.Parameters.Add("@abonado", SqlDbType.Int).Value = abonado
            Dim dp As New SqlDataAdapter(cm)
            Dim dt As New DataTable
            dp.Fill(dt)
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)("codabonado").ToString()
            Else
                Return ""
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the purchase-category text of the given supply point. It returns empty text when the
    ''' supply point is not found, when it has no category, or on error.
    ''' </summary>
    Private Function getDescripcionContratoPadre(ByVal abonado As String) As String
        Try
            Dim sql As String = "select categoriascompra.texto from abonados " &
                " left join categoriascompra on abonados.empresa = categoriascompra.empresa and abonados.categoriacompra = categoriascompra.codigo" &
                " where abonados.empresa = @empresa and abonados.codabonado = @abonado "
            Dim cm As New SqlCommand(sql, db)
            cm.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cm.Parameters.Add("@abonado", SqlDbType.Int).Value = abonado
            Dim dp As New SqlDataAdapter(cm)
            Dim dt As New DataTable
            dp.Fill(dt)
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)("texto").ToString()
            Else
                Return ""
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Adds ConsumoP1 to ConsumoP6 over every AbonadosConsumos row of the supply point whose
    ''' FechaFinal is later than one year before now, skipping nulls, then divides by 1000. One row
    ''' with P1 1200 and P2 800 plus another with P1 500 give 2500, returned as 2.5. No rows give 0,
    ''' and an error shows a message and returns 0.
    ''' </summary>
    Private Function getConsumos(ByVal abonado As String) As Double
        Try
            Dim sql As String = "select ConsumoP1, ConsumoP2, ConsumoP3, ConsumoP4, ConsumoP5, ConsumoP6 from AbonadosConsumos where Empresa = @empresa and Cliente = @abonado and FechaFinal > @fecha"
            Dim cm As New SqlCommand(sql, db)
            cm.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cm.Parameters.Add("@abonado", SqlDbType.Int).Value = abonado
            cm.Parameters.Add("@fecha", SqlDbType.DateTime).Value = Now.AddYears(-1)
            Dim dp As New SqlDataAdapter(cm)
            Dim dt As New DataTable
            dp.Fill(dt)
            Dim acu As Double
            For Each dr As DataRow In dt.Rows
                For i As Integer = 0 To 5
                    ' dr(i) reads columns by position, so the six consumption columns must stay
                    ' first, in period order, in the SELECT.
                    If Not IsDBNull(dr(i)) Then acu += dr(i)
                Next
            Next
            Return (acu / 1000)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Reserves the next version number for a file name in the current company. It reads the stored
    ''' numbers highest first, inserts the highest plus one (or 1 when there is none) and returns
    ''' that number as text. With versions 1 and 2 stored, it inserts 3 and returns "3". Any error
    ''' shows a message and returns "1".
    ''' </summary>
    Private Function getVersion(ByVal fichero As String) As String
        Try
            Dim sql As String = "select * from VersionFichero where Empresa = @empresa and Fichero = @fichero order by Version desc"
            Dim cm As New SqlCommand(sql, db)
            cm.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cm.Parameters.Add("@fichero", SqlDbType.NVarChar).Value = fichero
            Dim dp As New SqlDataAdapter(cm)
            Dim dt As New DataTable
            dp.Fill(dt)
            If dt.Rows.Count > 0 Then
                ' The same command is reused so @empresa and @fichero stay bound for the insert,
                ' while the new number is concatenated into the text. The INSERT lists no columns,
                ' so it depends on VersionFichero holding exactly company, file name and version,
                ' in that order.
                Dim sql2 = "Insert into VersionFichero values(@empresa, @fichero, " & dt.Rows(0)("Version") + 1 & ")"
                cm.CommandText = sql2
                ' Unlike Fill, ExecuteNonQuery does not open the connection, so db must already be
                ' open here.
                cm.ExecuteNonQuery()
                Return dt.Rows(0)("Version") + 1
            Else
                Dim sql2 = "Insert into VersionFichero values(@empresa, @fichero, 1)"
                cm.CommandText = sql2
                cm.ExecuteNonQuery()
                Return "1"
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return "1"
        End Try
    End Function

    ''' <summary>
    ''' Returns the index type of the group that the supply point's GrupoML points to. Filtering on
    ''' Abonados.CodAbonado in the WHERE turns the LEFT JOIN into an inner match, so a supply point
    ''' without a group, or an unknown code, gives empty text.
    ''' </summary>
    Private Function getIndiceReferencia(ByVal Abonado As String) As String
        Try
            Dim sql As String = "select IndexadoGrupo.tipo as Tipo from IndexadoGrupo " &
                " left join abonados on IndexadoGrupo.Empresa = Abonados.empresa and IndexadoGrupo.CodigoGrupo = Abonados.GrupoML " &
                " where IndexadoGrupo.empresa = @empresa and Abonados.CodAbonado = @abonado"
            Dim cm As New SqlCommand(sql, db)
            cm.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cm.Parameters.Add("@abonado", SqlDbType.Int).Value = Abonado
            Dim dp As New SqlDataAdapter(cm)
            Dim dt As New DataTable
            dp.Fill(dt)
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)("Tipo").ToString()
            Else
                Return ""
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Takes the description of the first special invoice line for this customer in the current
    ''' year and month. There is no ORDER BY, so SQL Server decides which row comes first when there
    ''' are several.
    ''' </summary>
    Private Function getSAE_MA(ByVal Abonado As String) As String
        Try
            Dim sql As String = "select Descripcion from LineasFacturaEspecial " &
                " where empresa = @empresa and Cliente = @abonado and AñoAFacturar=" & Now.Year & " and MesAFacturar=" & Now.Month & ""
            Dim cm As New SqlCommand(sql, db)
            cm.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cm.Parameters.Add("@abonado", SqlDbType.Int).Value = Abonado
            Dim dp As New SqlDataAdapter(cm)
            Dim dt As New DataTable
            dp.Fill(dt)
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)("Descripcion").ToString()
            Else
                Return ""
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as getSAE_MA, but returning PrecioUnitario. The price export writes it as the
    ''' SVA price, and turns empty text into 0 there.
    ''' </summary>
    Private Function getPrecioSVA(ByVal Abonado As String) As String
        Try
            Dim sql As String = "select PrecioUnitario from LineasFacturaEspecial " &
                " where empresa = @empresa and Cliente = @abonado and AñoAFacturar=" & Now.Year & " and MesAFacturar=" & Now.Month & ""
            Dim cm As New SqlCommand(sql, db)
            cm.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cm.Parameters.Add("@abonado", SqlDbType.Int).Value = Abonado
            Dim dp As New SqlDataAdapter(cm)
            Dim dt As New DataTable
            dp.Fill(dt)
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)("PrecioUnitario").ToString()
            Else
                Return ""
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Same lookup, returning the Descuento column for the DESC_SVA row.
    ''' </summary>
    Private Function getDescuentoSVA(ByVal Abonado As String) As String
        Try
            Dim sql As String = "select Descuento from LineasFacturaEspecial " &
                " where empresa = @empresa and Cliente = @abonado and AñoAFacturar=" & Now.Year & " and MesAFacturar=" & Now.Month & ""
            Dim cm As New SqlCommand(sql, db)
            cm.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cm.Parameters.Add("@abonado", SqlDbType.Int).Value = Abonado
            Dim dp As New SqlDataAdapter(cm)
            Dim dt As New DataTable
            dp.Fill(dt)
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)("Descuento").ToString()
            Else
                Return ""
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the power discount from the tariff concept row matching the supply point's
    ''' TarifaCualificado and GrupoML for the current month. The settlement export joins on
    ''' TarifaPeaje, but this join uses TarifaCualificado. The month condition in the WHERE means
    ''' that a missing concept for this month gives no row, and so empty text.
    ''' </summary>
    Private Function getDescuentosTP(ByVal Abonado As String) As String
        Try
            Dim sql As String = "SELECT DescuentoPotencia " &
                " FROM Abonados " &
                " left join TarifasMLConceptos conceptos on Abonados.empresa = conceptos.Empresa " &
                " and Abonados.TarifaCualificado = conceptos.TarifaML and Abonados.GrupoML = conceptos.GrupoTarifa " &
                " where Abonados.empresa = @empresa and Abonados.codAbonado = @abonado and conceptos.Año = " & Now.Year & " And conceptos.Mes = " & Now.Month & ""
            Dim cm As New SqlCommand(sql, db)
            cm.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cm.Parameters.Add("@abonado", SqlDbType.Int).Value = Abonado
            Dim dp As New SqlDataAdapter(cm)
            Dim dt As New DataTable
            dp.Fill(dt)
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)("DescuentoPotencia").ToString()
            Else
                Return ""
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Same as getDescuentosTP, but returning DescuentoEnergia for the DESC_TE row.
    ''' </summary>
    Private Function getDescuentosTE(ByVal Abonado As String) As String
        Try
            Dim sql As String = "SELECT DescuentoEnergia " &
                " FROM Abonados " &
                " left join TarifasMLConceptos conceptos on Abonados.empresa = conceptos.Empresa " &
                " and Abonados.TarifaCualificado = conceptos.TarifaML and Abonados.GrupoML = conceptos.GrupoTarifa " &
                " where Abonados.empresa = @empresa and Abonados.codAbonado = @abonado and conceptos.Año = " & Now.Year & " And conceptos.Mes = " & Now.Month & ""
            Dim cm As New SqlCommand(sql, db)
            cm.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cm.Parameters.Add("@abonado", SqlDbType.Int).Value = Abonado
            Dim dp As New SqlDataAdapter(cm)
            Dim dt As New DataTable
            dp.Fill(dt)
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)("DescuentoEnergia").ToString()
            Else
                Return ""
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Maps the toll tariff text to the contract file's matrix code. Texts must match exactly,
    ''' including the space in "2.0 A". The four 6.x tariffs share 6.X, and anything else, empty
    ''' text included, gives an empty code.
    ''' </summary>
    Private Function getCodigoMatriz(ByVal tarifa As String) As String
        Select Case tarifa
            Case "2.0 A", "2.1 A"
                Return "2.X"
            Case "2.0DHA", "2.1DHA"
                Return "2.XDHA"
            Case "3.0"
                Return "3.0P"
            Case "3.1"
                Return "3.1P"
            Case "6.1"
                Return "6.X"
            Case "6.2"
                Return "6.X"
            Case "6.3"
                Return "6.X"
            Case "6.4"
                Return "6.X"
            Case Else
                Return ""
        End Select
    End Function
#End Region

#Region "Selección de Abonados"
    ''' <summary>
    ''' Toggles the lookup grid for the "from" code. The grid's position doubles as its state: at
    ''' (112, 129) it was opened by this button, so a second click hides it; otherwise it is moved
    ''' there and refilled. With text in the box, codes are matched with LIKE '%text%', so 12 finds
    ''' 12, 112 and 1205. An empty box lists every supply point of the company by code.
    ''' </summary>
    Private Sub BtnCodDesde_Click(sender As Object, e As EventArgs) Handles BtnCodDesde.Click
        Try
            If GridBuscar.Visible And GridBuscar.Location.X = 112 And GridBuscar.Location.Y = 129 Then
                GridBuscar.Visible = False
            Else
                GridBuscar.Location = New Point(112, 129)
                Dim Da As New SqlDataAdapter
                Dim Dt As New DataTable
                Dim Cm As SqlCommand
                If Trim(TxtCodDesde.Text) <> "" Then
                    Cm = New SqlCommand("Select codabonado, nombreabonado from abonados where empresa = @empresa and codabonado like @filtro order by codabonado", db)
                    Cm.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                    Cm.Parameters.Add("@filtro", SqlDbType.NVarChar).Value = "%" & TxtCodDesde.Text & "%"
                    Da = New SqlDataAdapter(Cm)
                Else
                    Cm = New SqlCommand("Select codabonado, nombreabonado from abonados where empresa = @empresa order by codabonado", db)
                    Cm.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                    Da = New SqlDataAdapter(Cm)
                End If
                Da.Fill(Dt)
                GridBuscar.SetDataBinding(Dt, "", True)
                GridBuscar.Visible = True
                GridBuscar.BringToFront()
                GridBuscar.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same toggle for the "from" name, at (113, 129). The X differs by one from the code button so
    ''' each button recognises its own opening, while Y 129 still makes a double-click fill the
    ''' "from" boxes. An empty name box lists all supply points by name.
    ''' </summary>
    Private Sub BtnNomDesde_Click(sender As Object, e As EventArgs) Handles BtnNomDesde.Click
        Try
            If GridBuscar.Visible And GridBuscar.Location.X = 113 And GridBuscar.Location.Y = 129 Then
                GridBuscar.Visible = False
            Else
                GridBuscar.Location = New Point(113, 129)
                Dim Dt As New DataTable
                Dim Cm As SqlCommand
                Dim Da As SqlDataAdapter
                If Trim(TxtNomDesde.Text) <> "" Then
                    Cm = New SqlCommand("Select codabonado, nombreabonado from abonados where empresa = @empresa and nombreabonado like @filtro order by codabonado", db)
                    Cm.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                    Cm.Parameters.Add("@filtro", SqlDbType.NVarChar).Value = "%" & TxtNomDesde.Text & "%"
                    Da = New SqlDataAdapter(Cm)
                Else
                    Cm = New SqlCommand("Select codabonado, nombreabonado from abonados where empresa = @empresa order by nombreabonado", db)
                    Cm.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                    Da = New SqlDataAdapter(Cm)
                End If
                Da.Fill(Dt)
                GridBuscar.SetDataBinding(Dt, "", True)
                GridBuscar.Visible = True
                GridBuscar.BringToFront()
                GridBuscar.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Toggle for the "to" code, at (112, 154). Any Y other than 129 makes a double-click fill the
    ''' "to" boxes.
    ''' </summary>
    Private Sub BtnCodHasta_Click(sender As Object, e As EventArgs) Handles BtnCodHasta.Click
        Try
            If GridBuscar.Visible And GridBuscar.Location.X = 112 And GridBuscar.Location.Y = 154 Then
                GridBuscar.Visible = False
            Else
                GridBuscar.Location = New Point(112, 154)
                Dim Da As New SqlDataAdapter
                Dim Dt As New DataTable
                Dim Cm As SqlCommand
                If Trim(txtCodHasta.Text) <> "" Then
                    Cm = New SqlCommand("Select codabonado, nombreabonado from abonados where empresa = @empresa and codabonado like @filtro order by codabonado", db)
                    Cm.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                    Cm.Parameters.Add("@filtro", SqlDbType.NVarChar).Value = "%" & txtCodHasta.Text & "%"
                    Da = New SqlDataAdapter(Cm)
                Else
                    Cm = New SqlCommand("Select codabonado, nombreabonado from abonados where empresa = @empresa order by codabonado", db)
                    Cm.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                    Da = New SqlDataAdapter(Cm)
                End If
                Da.Fill(Dt)
                GridBuscar.SetDataBinding(Dt, "", True)
                GridBuscar.Visible = True
                GridBuscar.BringToFront()
                GridBuscar.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Toggle for the "to" name, at (113, 154), listing by name when the box is empty.
    ''' </summary>
    Private Sub BtnNomHasta_Click(sender As Object, e As EventArgs) Handles BtnNomHasta.Click
        Try
            If GridBuscar.Visible And GridBuscar.Location.X = 113 And GridBuscar.Location.Y = 154 Then
                GridBuscar.Visible = False
            Else
                GridBuscar.Location = New Point(113, 154)
                Dim Dt As New DataTable
                Dim Cm As SqlCommand
                Dim Da As SqlDataAdapter
                If Trim(txtNomHasta.Text) <> "" Then
                    Cm = New SqlCommand("Select codabonado, nombreabonado from abonados where empresa = @empresa and nombreabonado like @filtro order by codabonado", db)
                    Cm.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                    Cm.Parameters.Add("@filtro", SqlDbType.NVarChar).Value = "%" & txtNomHasta.Text & "%"
                    Da = New SqlDataAdapter(Cm)
                Else
                    Cm = New SqlCommand("Select codabonado, nombreabonado from abonados where empresa = @empresa order by nombreabonado", db)
                    Cm.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                    Da = New SqlDataAdapter(Cm)
                End If
                Da.Fill(Dt)
                GridBuscar.SetDataBinding(Dt, "", True)
                GridBuscar.Visible = True
                GridBuscar.BringToFront()
                GridBuscar.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the code and name of the current grid row into the "from" boxes when the grid sits at
    ''' Y 129, otherwise into the "to" boxes, then hides the grid.
    ''' </summary>
    Private Sub GridBuscar_DoubleClick(sender As Object, e As EventArgs) Handles GridBuscar.DoubleClick
        Try
            If GridBuscar.Location.Y = 129 Then
                TxtCodDesde.Text = GridBuscar.Columns(0).Text
                TxtNomDesde.Text = GridBuscar.Columns(1).Text
            Else
                txtCodHasta.Text = GridBuscar.Columns(0).Text
                txtNomHasta.Text = GridBuscar.Columns(1).Text
            End If
            GridBuscar.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Enter opens the code lookup and is swallowed so it is not typed. Any key for which
    ''' Datos.compruebaNumero returns 0 is swallowed as well.
    ''' </summary>
    Private Sub TxtCodDesde_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtCodDesde.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                BtnCodDesde.PerformClick()
                e.Handled = True
            End If
            If Datos.compruebaNumero(Asc(e.KeyChar)) = 0 Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same key handling for the "to" code box.
    ''' </summary>
    Private Sub TxtCodHasta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodHasta.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                BtnCodHasta.PerformClick()
                e.Handled = True
            End If
            If Datos.compruebaNumero(Asc(e.KeyChar)) = 0 Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Loads supply-point codes from the first column of the sheet named hoja1 in an Excel file,
    ''' using the ACE OLE DB provider. HDR=NO makes the first row data too, so a header cell would
    ''' become an item. Each item later goes to an Int parameter, so non-numeric text makes the
    ''' export fail. The list is cleared first, and pnlExcel is shown only when rows were read,
    ''' which switches the exports to list mode.
    ''' </summary>
    Private Sub Importar_Click(sender As Object, e As EventArgs) Handles Importar.Click
        Try
            Dim ofd As New OpenFileDialog()
            ofd.InitialDirectory = AppPath(False)
            ofd.Title = "Seleccionar archivos"
            ofd.Filter = "Archivos Excel(*.xls;*.xlsx)|*.xls;*.xlsx|Todos los archivos (*.*)|*.*"
            ofd.Multiselect = False
            If (ofd.ShowDialog() = DialogResult.OK) Then
                Dim dt As DataTable = New DataTable()
                ' IMEX=1 reads mixed-type columns as text, so codes reach the list as strings
                ' whatever their cell format.
                Dim cadena As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + ofd.FileName + ";Extended Properties='Excel 8.0;HDR=NO;IMEX=1'"
                Dim da As OleDbDataAdapter = New OleDbDataAdapter("SELECT * FROM [hoja1$]", cadena)
                da.Fill(dt)
                lb.Items.Clear()
                If dt.Rows.Count > 0 Then
                    For Each dr As DataRow In dt.Rows
                        lb.Items.Add(dr(0).ToString)
                    Next
                    pnlExcel.Visible = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the list panel, which returns every export to code-range mode. The imported codes stay
    ''' in lb until the next import.
    ''' </summary>
    Private Sub btnCerrarExcel_Click(sender As Object, e As EventArgs) Handles btnCerrarExcel.Click
        pnlExcel.Visible = False
    End Sub
End Class

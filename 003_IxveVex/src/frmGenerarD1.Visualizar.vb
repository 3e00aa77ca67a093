' Loads contracts that match the form's filters, adds each contract's remote-management
' (telegestión) status to the rows, filters those rows in memory for the grid, and prepares the
' panel used to generate D1. Visualizar_Click builds SQL conditions from the text boxes, fills the
' shared field dtDatos, adds paired Estado/Fecha columns from EstadoTelegestionCUPS, and then
' calls FiltrarGrid. FiltrarGrid and the checkbox handler reuse dtDatos without querying again, so
' a search must run before they show anything. GenerarD1_Click works as a toggle and opens the
' panel only when the verified year and period labels are filled.
Imports IxveVex.Funciones
Imports WinSCP
Imports Ionic

Partial Public Class frmGenerarD1
    Inherits System.Windows.Forms.Form

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        Try
            ' Clearing the verified year and period labels on every search makes GenerarD1_Click
            ' refuse to open the panel until they are filled again.
            lblAñoComprobado.Text = ""
            lblPeriodoComprobado.Text = ""

            ' dtDatos is replaced rather than cleared, and FiltrarGrid reads this field, so the
            ' grid always reflects the latest search.
            dtDatos = New DataTable

            Dim stextoBusqueda As String = ""
            ' Values pass through Integer.Parse before being joined into the SQL, so non-numeric
            ' text throws and ends in the Catch message instead of reaching the query.
            If txtCodRL.Text <> "" Then stextoBusqueda = " AND O.NumLibreta=" & Integer.Parse(txtCodRL.Text) & " "
            If txtCodCT.Text <> "" Then stextoBusqueda = stextoBusqueda & " AND A.CentroTransformacion=" & Integer.Parse(txtCodCT.Text.Trim) & " "

            ' Each client bound is applied on its own, and zero or non-numeric text means no
            ' bound; for example 100 and 0 give only CodAbonado >= 100.
            If IsNumeric(txtCodCli1.Text) Then
                If Integer.Parse(txtCodCli1.Text) <> 0 Then
                    stextoBusqueda = stextoBusqueda & " AND A.CodAbonado >=" & Integer.Parse(txtCodCli1.Text)
                End If
            End If
            If IsNumeric(txtCodCli2.Text) Then
                If Integer.Parse(txtCodCli2.Text) <> 0 Then
                    stextoBusqueda = stextoBusqueda & " AND A.CodAbonado <=" & Integer.Parse(txtCodCli2.Text)
                End If
            End If
            Dim filtro As String = ""

            ' filtropotencia is a field. In band mode the selected index picks a fixed kW range,
            ' for example index 1 keeps 15 < PCKW_AB <= 50, and no selection (-1) falls to Case
            ' Else with no power filter.
            If rbTipo.Checked Then
                Select Case cbTipoPot.SelectedIndex
                    Case 0
                        filtropotencia = " AND A.PCKW_AB <=15"
                    Case 1
                        filtropotencia = " AND A.PCKW_AB > 15 AND A.PCKW_AB <= 50"
                    Case 2
                        filtropotencia = " AND A.PCKW_AB > 50 AND A.PCKW_AB <= 450"
                    Case 3
                        filtropotencia = " AND A.PCKW_AB > 450 AND A.PCKW_AB <= 10000"
                    Case 4
                        filtropotencia = " AND A.PCKW_AB > 10000"
                    Case Else
                        filtropotencia = ""
                End Select
            Else
                ' Comma is turned into a dot and parsed with the invariant culture, so "12,5" and
                ' "12.5" both read as 12.5. When the minimum exceeds the maximum, the grids are
                ' hidden and the search stops; limpieza stays True only while the focus and grid
                ' changes run.
                If txtPotDesde.Text <> "" And txtPotHasta.Text <> "" Then
                    If (Double.Parse(txtPotDesde.Text.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture) > Double.Parse(txtPotHasta.Text.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)) Then
                        MessageBox.Show("Revise los campos de potencia contratada, el valor mínimo no puede ser superior al valor máximo")
                        limpieza = True
                        txtPotDesde.Focus()
                        Me.txtPotDesde.SelectionStart = 0
                        Me.txtPotDesde.SelectionLength = txtPotDesde.Text.Length
                        gridBusquedas.Visible = False
                        GridClientes.Visible = False
                        limpieza = False
                        Exit Sub
                    End If
                End If
                ' Each bound is added on its own and written back with the invariant culture, so
                ' the SQL always gets a dot decimal, for example " AND A.PCKW_AB >= 12.5".
                filtropotencia = ""
                If txtPotDesde.Text <> "" Then
                    filtropotencia &= " AND A.PCKW_AB >= " & Double.Parse(txtPotDesde.Text.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
                End If
                If txtPotHasta.Text <> "" Then
                    filtropotencia &= " AND A.PCKW_AB <= " & Double.Parse(txtPotHasta.Text.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
                End If
            End If
            stextoBusqueda = stextoBusqueda & filtropotencia
            ' Without ChkBaja3 only contracts whose CondAbo is 'alta' are returned. With it,
            ' contracts with a FechaBaja are also returned when SQL Server's DATEDIFF(yyyy), which
            ' counts calendar-year boundaries crossed, is below 3.
            If Not ChkBaja3.Checked Then
                ' The LEFT JOINs keep contracts that have no route, period or comercializadora,
                ' and those columns come back null. DISTINCT removes only rows that are identical
                ' in every selected column.
                sSql = "SELECT DISTINCT A.Empresa, A.CodAbonado AS Contrato, A.CUPS, A.NombreAbonado as Descripcion, L.Nombre AS RutaLectura, P.Meses, C.Propia as ComerPropia,A.EmpPeaje,A.CodAbonado " & _
                      "FROM Abonados A " & _
                      "LEFT JOIN [orden libretas] O ON A.empresa=O.empresa AND A.codabonado=O.codabonado  " & _
                      "LEFT JOIN Libretas L ON O.Empresa=L.Empresa AND O.NumLibreta=L.Codigo " & _
                      "LEFT JOIN Periodos P ON A.EMPRESA=P.EMPRESA AND A.PeriodoFacturacion=P.Tipo " & _
                      "LEFT JOIN COMERCIALIZADORAS C ON A.EMPRESA=C.EMPRESA AND A.EMPPEAJE=C.CODIGO " & _
                       " WHERE A.empresa=@Empresa" & _
                      " AND A.CondAbo LIKE 'alta'" & stextoBusqueda & _
                      " ORDER BY A.CodAbonado"
            Else
                sSql = "SELECT DISTINCT A.Empresa, A.CodAbonado AS Contrato, A.CUPS, A.NombreAbonado as Descripcion, L.Nombre AS RutaLectura, P.Meses, C.Propia as ComerPropia,A.EmpPeaje,A.CodAbonado " & _
                     "FROM Abonados A " & _
                     "LEFT JOIN [orden libretas] O ON A.empresa=O.empresa AND A.codabonado=O.codabonado  " & _
                     "LEFT JOIN Libretas L ON O.Empresa=L.Empresa AND O.NumLibreta=L.Codigo " & _
                     "LEFT JOIN Periodos P ON A.EMPRESA=P.EMPRESA AND A.PeriodoFacturacion=P.Tipo " & _
                     "LEFT JOIN COMERCIALIZADORAS C ON A.EMPRESA=C.EMPRESA AND A.EMPPEAJE=C.CODIGO " & _
                      " WHERE A.empresa=@Empresa" & _
                     " AND (A.CondAbo LIKE 'alta' or (A.FechaBaja is not null and datediff(yyyy,a.fechabaja,GETDATE())<3  )) " & stextoBusqueda & _
                     " ORDER BY A.CodAbonado"
            End If
            ' The text uses @Empresa, but no parameter is added in this method; the query relies
            ' on cmdBuscar already carrying it.
            cmdBuscar.CommandText = sSql

            daBuscar = New SqlClient.SqlDataAdapter(cmdBuscar)

            daBuscar.Fill(dtDatos)
            'AÑadir columna Estados
            dtDatos.Columns.Add("Estado0", GetType(String))
            dtDatos.Columns.Add("Fecha0", GetType(Date))
            ' Each telegestión state 0–3 gets a code column and a matching date column. The order
            ' in which they are added only sets the column order in the grid.
            dtDatos.Columns.Add("Estado2", GetType(String))
            dtDatos.Columns.Add("Fecha2", GetType(Date))
            dtDatos.Columns.Add("Estado3", GetType(String))
            dtDatos.Columns.Add("Fecha3", GetType(Date))
            dtDatos.Columns.Add("Estado1", GetType(String))
            dtDatos.Columns.Add("Fecha1", GetType(Date))

            dtDatos.Columns.Add("Facturado", GetType(String))

            Dim Telegestionados As New DataTable
            ' All status rows for the company are loaded once, and matching by CUPS is then done
            ' in memory rather than with one query per contract.
            sSql = "Select * FROM EstadoTelegestionCUPS WHERE Empresa=@Empresa"
            cmdBuscar.CommandText = sSql
            daBuscar = New SqlClient.SqlDataAdapter(cmdBuscar)
            daBuscar.Fill(Telegestionados)

            Dim rwselect As New DataTable
            If Telegestionados.Rows.Count <> 0 Then

                ' For each contract, status 0–3 sets the matching EstadoN code and FechaN creation
                ' date. If a CUPS has several rows with the same status, the last one copied wins,
                ' and other Estado values are ignored. Contracts with no match keep null columns,
                ' which is what the "sin" checkbox looks for.
                For Each row In dtDatos.Rows
                    Dim Seleccion = Telegestionados.Select("CUPS='" & row("CUPS") & "'")
                    If Seleccion.Length = 0 Then
                        'Continuamos con el siguiente
                    Else
                        rwselect = Seleccion.CopyToDataTable
                        For Each rw In rwselect.Rows
                            Select Case rw("Estado")
                                Case 0
                                    row("Estado0") = "00"
                                    row("Fecha0") = rw("FechaCreacion")
                                Case 1
                                    row("Estado1") = "01"
                                    row("Fecha1") = rw("FechaCreacion")
                                Case 2
                                    row("Estado2") = "02"
                                    row("Fecha2") = rw("FechaCreacion")
                                Case 3
                                    row("Estado3") = "03"
                                    row("Fecha3") = rw("FechaCreacion")
                            End Select
                        Next
                    End If

                Next
            End If

            FiltrarGrid()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub FiltrarGrid()
        Try
            gridDatos.DataSource = Nothing
            ' With no rows the grid stays unbound and the count shows zero, and no filter is
            ' built.
            If dtDatos.Rows.Count = 0 Then
                lblNumReg.Text = "0 Registros"
                Exit Sub
            End If

            ' Filtro is a DataTable.Select expression, not SQL, evaluated against the columns of
            ' dtDatos.
            Dim Filtro As String = "Empresa = " & Datos.CodigoEmpresa

            ' Each checked box adds one alternative inside a single parenthesis, and an OR is
            ' appended only when a later box is also checked, so the expression never ends with a
            ' dangling OR. For example, "sin" and 03 give "AND ( (all null) OR Estado3 is not
            ' null)". With no box checked there is no status restriction.
            If chbsin.Checked Or chb00.Checked Or chb02.Checked Or chb03.Checked Or chb01.Checked Then
                Filtro &= " AND ("
                If chbsin.Checked Then
                    Filtro &= " (Estado0 is null AND Estado2 is null AND Estado3 is null AND Estado1 is null) "
                    If chb00.Checked Or chb02.Checked Or chb03.Checked Or chb01.Checked Then Filtro &= " OR"
                End If
                If chb00.Checked Then
                    Filtro &= " Estado0 is not null"
                    If chb02.Checked Or chb03.Checked Or chb01.Checked Then Filtro &= " OR"
                End If
                If chb02.Checked Then
                    Filtro &= " Estado2 is not null"
                    If chb03.Checked Or chb01.Checked Then Filtro &= " OR"
                End If
                If chb03.Checked Then
                    Filtro &= " Estado3 is not null"
                    If chb01.Checked Then Filtro &= " OR"
                End If
                If chb01.Checked Then Filtro &= " Estado1 is not null"

                Filtro &= ")"
            End If


            ' A row passes a bound if any one of its four dates meets it. The two bounds are
            ' checked separately, so one date can satisfy Desde while another satisfies Hasta. The
            ' parsed dates are kept in the fields fecha1 and fecha2.
            If TxtDesde.Text <> "" Then
                fecha1 = Date.Parse(TxtDesde.Text)
                Filtro &= " AND (Fecha0 >= '" & fecha1 & "' OR " & _
                                    "Fecha2 >= '" & fecha1 & "' OR " & _
                                    "Fecha3 >= '" & fecha1 & "' OR " & _
                                    "Fecha1 >= '" & fecha1 & "')"
            End If
            If TxtHasta.Text <> "" Then
                fecha2 = Date.Parse(TxtHasta.Text)
                Filtro &= " AND (Fecha0 <= '" & fecha2 & "' OR " & _
                                    "Fecha2 <= '" & fecha2 & "' OR " & _
                                    "Fecha3 <= '" & fecha2 & "' OR " & _
                                    "Fecha1 <= '" & fecha2 & "')"
            End If


            ' Index 0 means any period. Index 1 keeps Meses=2, and any higher index keeps Meses=1.
            If cmbTipoPeriodo.SelectedIndex > 0 Then Filtro &= " AND MESES=" & IIf(cmbTipoPeriodo.SelectedIndex = 1, 2, 1) & " "

            Dim dtResultado As New DataTable
            ' CopyToDataTable throws on an empty set, so an empty match binds a Clone that keeps
            ' the columns with no rows. A match runs Select again to sort by Contrato.
            Dim seleccion = dtDatos.Select(Filtro)
            If seleccion.ToArray.Length = 0 Then
                dtResultado = dtDatos.Clone
            Else
                dtResultado = dtDatos.Select(Filtro, "Contrato ASC").CopyToDataTable
            End If

            gridDatos.SetDataBinding(dtResultado, "", True)

            ' The count shown is the count after filtering, not the total loaded into dtDatos.
            lblNumReg.Text = dtResultado.Rows.Count & " Registros"
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    Private Sub cbOpciones_CheckedChanged(sender As Object, e As EventArgs) Handles chbsin.CheckedChanged, chb01.CheckedChanged, chb03.CheckedChanged, chb02.CheckedChanged, chb00.CheckedChanged
        Try
            ' While ini is False, changes to the checkboxes do not refilter the grid.
            If Not ini Then Exit Sub
            FiltrarGrid()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub GenerarD1_Click(sender As Object, e As EventArgs) Handles GenerarD1.Click

        Try
            ' A second click only hides the panel and repeats none of the checks.
            If pnlXML.Visible Then
                pnlXML.Visible = False
            Else

                If lblAñoComprobado.Text = "" Then
                    MessageBox.Show("Primero debe Verificar Facturación", "Welnerio")
                    Exit Sub
                End If

                ' The table must hold at least one row for the official codes 00–03, and each
                ' returned row needs a non-empty CodigoOficial and Codigo. The check does not
                ' require all four codes to be present.
                Dim cmdSituaciones As SqlClient.SqlCommand = New SqlClient.SqlCommand("SELECT * FROM SITUACIONESTELEGESTION WHERE EMPRESA=@EMPRESA and (CodigoOficial in ('00','01','02','03'))", Datos.db)
                cmdSituaciones.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
                Dim DaSituaciones As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdSituaciones)
                Dim dtSituaciones As New DataTable
                DaSituaciones.Fill(dtSituaciones)
                If dtSituaciones.Rows.Count = 0 Then
                    MessageBox.Show("Tabla Situación Telegestión Incompleta", "Welnerio")
                    Exit Sub
                End If
                For x = 0 To dtSituaciones.Rows.Count - 1
                    If dtSituaciones.Rows(x)("CodigoOficial").ToString = "" OrElse dtSituaciones.Rows(x)("Codigo").ToString = "" Then
                        MessageBox.Show("Tabla Situación Telegestión Incompleta", "Welnerio")
                        Exit Sub
                    End If
                Next

                ' Grid selection is checked only after the table check, so an incomplete table is
                ' reported first.
                If gridDatos.SelectedRows.Count = 0 Then
                    MessageBox.Show("No tiene seleccionado ningún registro", "Welnerio")
                    Exit Sub
                End If
                lbLoading.Visible = True
                ' Only monthly (Meses=1) periods marked Vigente fill cbTipoPer. Ver joins Tipo and
                ' Descripcion for display, and index -1 leaves no period chosen.
                sSql = "SELECT Tipo, Descripcion, Meses, Tipo + ' - ' + Descripcion AS Ver FROM Periodos WHERE Empresa=@Empresa AND Meses=1 AND Vigente = 'S'"
                Dim cmdConsulta As SqlClient.SqlCommand = New SqlClient.SqlCommand(sSql, Datos.db)
                Dim dtPeriodos As New DataTable
                Dim daConsulta As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdConsulta)
                cmdConsulta.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
                daConsulta.Fill(dtPeriodos)

                cbTipoPer.DataSource = dtPeriodos
                cbTipoPer.DisplayMember = "Ver"
                cbTipoPer.ValueMember = "Tipo"
                cbTipoPer.SelectedIndex = -1

                ' The year is taken after a 6-character prefix of the label and the period number
                ' after a 9-character prefix. The month is period*2+1, so period 3 gives month 7,
                ' and period 6 gives 13, which wraps below to month 1 of the following year.
                txtAño.Text = lblAñoComprobado.Text.Substring(6)
                txtMes.Text = (Int32.Parse(lblPeriodoComprobado.Text.Substring(9)) * 2) + 1

                If Integer.Parse(txtMes.Text) = 13 Then
                    txtMes.Text = 1
                    txtAño.Text = Integer.Parse(txtAño.Text) + 1

                End If


                ' The panel is centred using the form's outer Width and Height.
                pnlXML.Location = New Point(Me.Width / 2 - pnlXML.Width / 2, Me.Height / 2 - pnlXML.Height / 2)
                pnlXML.Visible = True
                pnlXML.BringToFront()

                chkMantenerPer.Checked = False
                ' lbLoading is shown only after every early exit has passed, so hiding it here and
                ' in Catch covers every path that showed it.
                lbLoading.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
            lbLoading.Visible = False
        End Try
    End Sub

End Class

' Builds the lists of active subscribers (CondAbo 'alta') that feed a from/to client range on the
' form. The list can be narrowed by reading route, by transformer centre or by neither, and also
' by contracted-power limits. The text-box handlers set the shared index to mark which field
' changed: 0 route, 1 centre, 2 range start, 3 range end. They clear paired fields while limpieza
' is True, so that the TextChanged handler ignores its own edits, and then call FiltrarClientes.
' FiltrarClientes_OLD picks navegarPor from the route and centre boxes and enables or disables
' controls through BloquearNav. It then queries Abonados into dtCli and derives dtCliDesde and
' dtCliHasta so that each end of the range respects the other. The lost-focus handlers check a
' typed route or centre code against the database before refiltering.
Imports System.Data.Common
Imports C1.Win.C1TrueDBGrid
Imports System.Data.SqlClient

Partial Public Class frmGenerarD1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works as a pipeline of steps: choose the navigation mode, build the power condition, run one
    ''' of three queries into dtCli, limit each range end by the row picked at the other end, and
    ''' finally narrow the end given by index by CUPS, name or code. A failed text match sets
    ''' falloFiltrarClientes and leaves focus on the offending box. Any exception is shown in a
    ''' message box.
    ''' </summary>
    Private Sub FiltrarClientes_OLD()
        Try


            ' A change to the route or centre makes any chosen client range meaningless, so both
            ' ends are emptied and the row pointers reset to -1. limpieza stops the TextChanged
            ' handler from reacting to each of these clears.
            If index = 0 Or index = 1 Then
                limpieza = True
                txtCodCli1.Text = ""
                txtNomCli1.Text = ""
                txtCUPSDesde.Text = ""
                txtCodCli2.Text = ""
                txtNomCli2.Text = ""
                txtCUPSHasta.Text = ""
                filaDesde = -1
                filaHasta = -1
                limpieza = False
            End If

            ' Mode 0 means no route or centre filter. The first/previous/next/last buttons are
            ' disabled and both route and centre controls stay enabled.
            If txtCodCT.Text = "" AndAlso txtCodRL.Text = "" Then
                navegarPor = 0

                'Bloquear navegación
                BloquearNav(0, False)
                BloquearNav(1, True)
                BloquearNav(2, True)
            Else
                ' When both boxes hold a value, the route wins. Mode 1 disables and clears the
                ' centre controls, and mode 2 does the same to the route controls.
                If txtCodRL.Text <> "" Then
                    navegarPor = 1

                    'Bloquear navegación
                    BloquearNav(0, True)
                    BloquearNav(1, True)
                    BloquearNav(2, False)
                Else
                    If txtCodCT.Text <> "" Then
                        navegarPor = 2

                        'Bloquear navegación
                        BloquearNav(0, True)
                        BloquearNav(1, False)
                        BloquearNav(2, True)
                    End If
                End If
            End If

            Dim Pref As String = ""
            ' Only the route query (mode 1) joins two tables and aliases Abonados as "a". The
            ' power column must carry that prefix there, giving for example " AND a.PCKW_AB <=
            ' 15".
            If navegarPor = 1 Then
                Pref = "a."
            End If

            Dim found As Boolean

            ' Bracket mode maps the combo index to fixed kW bands. Index 2, for example, gives "
            ' AND PCKW_AB > 50 AND PCKW_AB <= 450". Any other index, including -1 when nothing is
            ' selected, adds no power condition.
            If rbTipo.Checked Then
                Select Case cbTipoPot.SelectedIndex
                    Case 0
                        filtropotencia = " AND " & Pref & "PCKW_AB <=15"
                    Case 1
                        filtropotencia = " AND " & Pref & "PCKW_AB > 15 AND " & Pref & "PCKW_AB <= 50"
                    Case 2
                        filtropotencia = " AND " & Pref & "PCKW_AB > 50 AND " & Pref & "PCKW_AB <= 450"
                    Case 3
                        filtropotencia = " AND " & Pref & "PCKW_AB > 450 AND " & Pref & "PCKW_AB <= 10000"
                    Case 4
                        filtropotencia = " AND " & Pref & "PCKW_AB > 10000"
                    Case Else
                        filtropotencia = ""
                End Select
            Else
                ' Both limits are parsed with a comma turned into a dot, so "12,5" and "12.5" both
                ' read as 12.5. A minimum above the maximum hides both grids and stops before any
                ' query runs.
                If txtPotDesde.Text <> "" And txtPotHasta.Text <> "" Then
                    If Double.Parse(txtPotDesde.Text.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture) > Double.Parse(txtPotHasta.Text.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture) Then
                        MessageBox.Show("Revise los campos de potencia contratada, el valor mínimo no puede ser superior al valor máximo")

                        limpieza = True
                        txtPotDesde.Focus()
                        txtPotDesde.SelectionStart = 0
                        txtPotDesde.SelectionLength = txtPotDesde.Text.Length
                        gridBusquedas.Visible = False
                        GridClientes.Visible = False
                        limpieza = False
                        Exit Sub
                    End If
                End If

                ' Each limit is optional and is written back in invariant culture. The SQL
                ' therefore always gets a dot as decimal separator: "12,5" becomes " AND PCKW_AB
                ' >= 12.5", and an empty maximum adds nothing.
                filtropotencia = ""
                If txtPotDesde.Text <> "" Then
                    filtropotencia &= " AND " & Pref & "PCKW_AB >= " & Double.Parse(txtPotDesde.Text.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
                End If

                If txtPotHasta.Text <> "" Then
                    filtropotencia &= " AND " & Pref & "PCKW_AB <= " & Double.Parse(txtPotHasta.Text.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
                End If

            End If


            found = False
            ' All three queries return the same columns, Codigo, Nombre and CUPS, so the later
            ' DataTable filters work whichever mode ran. The power condition always comes before
            ' ORDER BY.
            Select Case navegarPor
                Case 0
                    sSql = "SELECT CodAbonado as Codigo, NombreAbonado AS Nombre, CUPS FROM Abonados WHERE Empresa = @Empresa AND CondAbo LIKE 'alta' "

                    sSql = sSql & filtropotencia
                    ' The sort follows the active search key: CUPS first, otherwise name when
                    ' alfab is set, otherwise subscriber code.
                    If porCUPS Then
                        sSql = sSql & " ORDER BY CUPS"
                    Else
                        sSql = sSql & " ORDER BY " & If(alfab, "NombreAbonado", "CodAbonado")
                    End If


                    cmdBuscar.CommandText = sSql
                    daBuscar = New SqlDataAdapter(cmdBuscar)
                Case 1
                    ' The typed route code must match a row already loaded in dtRutaLec. If it
                    ' does not, the method leaves without querying and dtCli keeps its previous
                    ' content.
                    For i = 0 To dtRutaLec.Rows.Count - 1
                        If txtCodRL.Text = dtRutaLec(i)("Codigo").ToString Then
                            found = True
                            Exit For
                        End If
                    Next
                    If Not found Then Exit Sub

                    ' Route mode reaches the subscribers through the [orden libretas] table,
                    ' matched on both company and subscriber code. The route number is parsed as
                    ' an integer and written straight into the SQL.
                    sSql = "SELECT a.CodAbonado AS Codigo, a.NombreAbonado AS Nombre, a.CUPS AS CUPS " &
                           "FROM [orden libretas] o INNER JOIN Abonados a ON o.empresa=a.empresa AND o.codabonado=a.codabonado " &
                                   "WHERE o.empresa=@Empresa AND a.CondAbo LIKE 'alta' AND numlibreta=" & Integer.Parse(txtCodRL.Text.Trim)

                    sSql = sSql & filtropotencia

                    If porCUPS Then
                        sSql = sSql & " ORDER BY a.CUPS"
                    Else
                        sSql = sSql & " ORDER BY " & If(alfab, "a.NombreAbonado", "a.CodAbonado")
                    End If

                    cmdBuscar.CommandText = sSql
                    daBuscar = New SqlDataAdapter(cmdBuscar)

                Case 2
                    ' Same check as in route mode, against the centre codes loaded in dtCT.
                    For i = 0 To dtCT.Rows.Count - 1
                        If txtCodCT.Text = dtCT(i)("Codigo").ToString Then
                            found = True
                            Exit For
                        End If
                    Next
                    If Not found Then Exit Sub

                    sSql = "SELECT CodAbonado AS Codigo, NombreAbonado AS Nombre, CUPS " &
                           "FROM Abonados " &
                                   "WHERE Empresa=@Empresa AND CondAbo LIKE 'alta' AND " &
                                            "CentroTransformacion=" & Integer.Parse(txtCodCT.Text.Trim)
                    sSql = sSql & filtropotencia
                    If porCUPS Then
                        sSql = sSql & " ORDER BY CUPS"
                    Else
                        sSql = sSql & " ORDER BY " & If(alfab, "NombreAbonado", "CodAbonado")
                    End If

                    cmdBuscar.CommandText = sSql
                    daBuscar = New SqlDataAdapter(cmdBuscar)
            End Select

            ' A fresh table on every run keeps rows from an earlier filter out of the result.
            dtCli = New DataTable
            daBuscar.Fill(dtCli)

            ' A range end keeps its current list while the opposite end is being selected.
            ' Otherwise it is rebuilt below from dtCli.
            If Not selCliHasta Then dtCliDesde = New DataTable
            If Not selCliDesde Then dtCliHasta = New DataTable
            found = False

            ' With no matching subscribers, both ends get an empty table that still has the
            ' query's columns, and the range fields are blanked.
            If dtCli.Rows.Count = 0 Then
                dtCliDesde = dtCli.Copy
                txtCodCli1.Text = ""
                txtNomCli1.Text = ""
                txtCUPSDesde.Text = ""
                dtCliHasta = dtCli.Copy
                txtCodCli2.Text = ""
                txtNomCli2.Text = ""
                txtCUPSHasta.Text = ""
            Else
                ' filaDesde is a row index into dtCli. The end list keeps only codes at or above
                ' the chosen start; for example, a start code of 120 leaves rows with Codigo >=
                ' 120 in dtCliHasta.
                If filaDesde <> -1 Then
                    Dim Fila = dtCli.Select("Codigo >= " & Int32.Parse(dtCli(filaDesde).Item("Codigo")))
                    dtCliHasta = Fila.CopyToDataTable
                Else
                    dtCliHasta = dtCli.Copy
                End If

                ' Mirror of the step above: a chosen end code caps the start list, so a start can
                ' never be picked beyond the end.
                If filaHasta <> -1 Then
                    Dim Fila = dtCli.Select("Codigo <= " & Int32.Parse(dtCli(filaHasta).Item("Codigo")))
                    dtCliDesde = Fila.CopyToDataTable
                Else
                    dtCliDesde = dtCli.Copy
                End If
            End If

            ' The narrowing below acts only on the end named by index (2 start, 3 end). The match
            ' is a substring match, since the * wildcards on both sides let a partial CUPS match.
            If porCUPS Then

                'filtrar por Cups Desde
                If index = 2 Then
                    If txtCUPSDesde.Text <> "" Then
                        Dim Fila = dtCliDesde.Select("CUPS LIKE '*" & txtCUPSDesde.Text & "*'")

                        If Fila.Length = 0 Then
                            MessageBox.Show("El CUPS introducido no está en la base de datos", "Welnerio")
                            falloFiltrarClientes = True
                            txtCUPSDesde.Focus()
                            txtCUPSDesde.SelectionStart = 0
                            txtCUPSDesde.SelectionLength = txtCUPSDesde.Text.Length

                            Exit Sub
                        Else
                            dtCliDesde = Fila.CopyToDataTable
                        End If
                    End If
                End If

                'filtrar por cups Hasta
                If index = 3 Then
                    If txtCUPSHasta.Text <> "" Then
                        Dim Fila = dtCliHasta.Select("CUPS LIKE '*" & txtCUPSHasta.Text & "*'")

                        If Fila.Length = 0 Then
                            MessageBox.Show("El CUPS introducido no está en la base de datos", "Welnerio")
                            falloFiltrarClientes = True
                            txtCUPSHasta.Focus()
                            txtCUPSHasta.SelectionStart = 0
                            txtCUPSHasta.SelectionLength = txtCUPSHasta.Text.Length
                            Exit Sub
                        Else
                            dtCliHasta = Fila.CopyToDataTable
                        End If
                    End If
                End If
            End If

            ' In name mode, single quotes are doubled so that a name such as O'Neill stays a valid
            ' filter literal. A start list that is already empty is left untouched.
            If alfab Then
                'filtrar por Nombre Cliente Desde
                If index = 2 Then
                    If txtNomCli1.Text <> "" Then
                        If dtCliDesde.Rows.Count > 0 Then
                            Dim Fila = dtCliDesde.Select("Nombre LIKE '*" & txtNomCli1.Text.Replace("'", "''") & "*'")

                            If Fila.Length = 0 Then
                                MessageBox.Show("El Nombre de Cliente introducido no está en la base de datos", "Welnerio")
                                falloFiltrarClientes = True
                                txtNomCli1.Focus()
                                txtNomCli1.SelectionStart = 0
                                txtNomCli1.SelectionLength = txtNomCli1.Text.Length

                                Exit Sub
                            Else
                                dtCliDesde = Fila.CopyToDataTable
                            End If
                        End If
                    End If
                End If

                'filtrar por Nombre de Cliente Hasta
                If index = 3 Then
                    If txtNomCli2.Text <> "" Then
                        If dtCliHasta.Rows.Count > 0 Then
                            Dim Fila = dtCliHasta.Select("Nombre LIKE '*" & txtNomCli2.Text.Replace("'", "''") & "*'")

                            If Fila.Length = 0 Then
                                MessageBox.Show("El Nombre de Cliente introducido no está en la base de datos", "Welnerio")
                                falloFiltrarClientes = True
                                txtNomCli2.Focus()
                                txtNomCli2.SelectionStart = 0
                                txtNomCli2.SelectionLength = txtNomCli2.Text.Length

                                Exit Sub
                            Else
                                dtCliHasta = Fila.CopyToDataTable
                            End If
                        End If
                    End If
                End If
            Else
                'filtrar por Codigo Abonado Desde
                If index = 2 Then
                    ' In code mode, the code is compared as text, so "12" also matches 112 or
                    ' 1200. Int32.Parse removes leading zeros first, so "0012" searches for "12".
                    ' Non-digit input raises an exception, which the outer Catch reports.
                    If txtCodCli1.Text <> "" Then
                        If dtCliDesde.Rows.Count > 0 Then
                            Dim Fila = dtCliDesde.Select("CONVERT(Codigo, System.String)  LIKE '*" & Int32.Parse(txtCodCli1.Text) & "*'")

                            If Fila.Length = 0 Then
                                MessageBox.Show("El Código de Cliente introducido no está en la base de datos", "Welnerio")
                                falloFiltrarClientes = True
                                txtCodCli1.Focus()
                                txtCodCli1.SelectionStart = 0
                                txtCodCli1.SelectionLength = txtCodCli1.Text.Length

                                Exit Sub
                            Else
                                dtCliDesde = Fila.CopyToDataTable
                            End If
                        End If
                    End If
                End If

                'filtrar por Codigo de Cliente Hasta
                If index = 3 Then
                    If txtCodCli2.Text <> "" Then
                        If dtCliHasta.Rows.Count > 0 Then
                            Dim Fila = dtCliHasta.Select("CONVERT(Codigo, System.String) LIKE '*" & Int32.Parse(txtCodCli2.Text) & "*'")

                            If Fila.Length = 0 Then
                                MessageBox.Show("El Código de Cliente introducido no está en la base de datos", "Welnerio")
                                falloFiltrarClientes = True
                                txtCodCli2.Focus()
                                txtCodCli2.SelectionStart = 0
                                txtCodCli2.SelectionLength = txtCodCli2.Text.Length

                                Exit Sub
                            Else
                                dtCliHasta = Fila.CopyToDataTable
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' p1 chooses the control group: 0 the record navigation buttons, 1 the reading-route controls,
    ''' 2 the transformer-centre controls. p2 becomes their Enabled value. Disabling group 1 or 2
    ''' also blanks its code and name, so a locked filter cannot keep affecting the query.
    ''' </summary>
    Private Sub BloquearNav(p1 As Integer, p2 As Boolean)
        Try
            Select Case p1
                Case 0
                    Primero.Enabled = p2
                    Anterior.Enabled = p2
                    Siguiente.Enabled = p2
                    Ultimo.Enabled = p2
                Case 1
                    txtCodRL.Enabled = p2
                    txtNomRL.Enabled = p2
                    btnRLec.Enabled = p2
                    If Not p2 Then txtCodRL.Text = ""
                    If Not p2 Then txtNomRL.Text = ""

                Case 2
                    txtCodCT.Enabled = p2
                    txtNomCT.Enabled = p2
                    btnCT.Enabled = p2
                    If Not p2 Then txtCodCT.Text = ""
                    If Not p2 Then txtNomCT.Text = ""

            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Shared by ten boxes, and uses late binding on sender to read Text and Name. KeyPress fires
    ''' before the key changes the text, so Text = "" here means the box was already empty when
    ''' Backspace or Delete was pressed.
    ''' </summary>
    Private Sub txtCodRL_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNomCli2.KeyPress, txtCodCli2.KeyPress, txtNomCli1.KeyPress, txtCodCli1.KeyPress, txtNomCT.KeyPress, txtCodCT.KeyPress, txtNomRL.KeyPress, txtCodRL.KeyPress, txtCUPSHasta.KeyPress, txtCUPSDesde.KeyPress
        Try
            If e.KeyChar = Chr(Keys.Back) Or e.KeyChar = Chr(127) Then
                If sender.Text = "" Then
                    ' Each case clears the partner field and sets index to the field group. A
                    ' cleared route also restores dtRutaLec2 from dtRutaLec. limpieza is held True
                    ' until the refilter ends, so the clears do not fire the TextChanged logic
                    ' again.
                    limpieza = True
                    Select Case sender.Name
                        Case "txtCodRL"
                            txtNomRL.Text = ""
                            index = 0
                            dtRutaLec2 = dtRutaLec


                        Case "txtCodCT"
                            txtNomCT.Text = ""
                            index = 1

                        Case "txtCodCli1"
                            txtNomCli1.Text = ""
                            index = 2

                        Case "txtCodCli2"
                            txtNomCli2.Text = ""
                            index = 3

                        Case "txtNomRL"
                            txtCodRL.Text = ""
                            index = 0
                            dtRutaLec2 = dtRutaLec

                        Case "txtNomCT"
                            txtCodCT.Text = ""
                            index = 1

                        Case "txtNomCli1"
                            txtCodCli1.Text = ""
                            txtCUPSDesde.Text = ""
                            index = 2

                        Case "txtNomCli2"
                            txtCodCli2.Text = ""
                            txtCUPSHasta.Text = ""
                            index = 3

                        Case "txtCUPSDesde"
                            txtCodCli1.Text = ""
                            txtNomCli1.Text = ""
                            index = 2

                        Case "txtCUPSHasta"
                            txtCodCli2.Text = ""
                            txtNomCli2.Text = ""
                            index = 3
                    End Select

                    FiltrarClientes()

                    limpieza = False
                End If
            ElseIf e.KeyChar = Chr(Keys.Enter) Then
                e.Handled = True
                Me.SelectNextControl(TryCast(sender, Control), True, True, True, True)
            ElseIf Not IsNumeric(e.KeyChar) Then
                Select Case sender.Name
                    Case "txtCodRL", "txtCodCT", "txtCodCli1", "txtCodCli2"
                        e.Handled = True
                    Case Else
                        e.Handled = False
                End Select
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' An empty box only needs a refilter. A numeric code is looked up in LIBRETAS for the current
    ''' company, and a non-numeric one is left as typed.
    ''' </summary>
    Private Sub txtCodRL_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodRL.LostFocus
        Try
            If txtCodRL.Text.Trim = "" Then
                FiltrarClientes()
                Exit Sub
            End If

            If IsNumeric(txtCodRL.Text) Then
                Dim cmLibre As New SqlCommand("SELECT CODIGO, NOMBRE FROM LIBRETAS WHERE EMPRESA=@EMPRESA AND CODIGO=@CODIGO", db)
                cmLibre.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                cmLibre.Parameters.Add("@CODIGO", SqlDbType.Int).Value = Integer.Parse(txtCodRL.Text)
                Dim dt As DataTable
                Dim da As New SqlDataAdapter(cmLibre)
                dt = New DataTable
                da.Fill(dt)
                ' An unknown route code blanks both route boxes. The emptied text then fires the
                ' TextChanged handler, which resets index to 0 and refilters.
                If dt.Rows.Count = 0 Then
                    txtCodRL.Text = ""
                    txtNomRL.Text = ""
                    Exit Sub
                End If
                ' The code box is rewritten from the database value, so input such as "007" shows
                ' as 7 next to its route name.
                txtCodRL.Text = dt.Rows(0)("CODIGO")
                txtNomRL.Text = dt.Rows(0)("NOMBRE").ToString
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "WelneRio")
        Finally
            ' Finally runs on every way out of the Try, including both Exit Sub branches and after
            ' an error, so the client lists are always refreshed when focus leaves the box.
            FiltrarClientes()
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the route box, but the code is checked against CENTROS using CODCENTRO and
    ''' NOMCENTRO.
    ''' </summary>
    Private Sub txtCodCT_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodCT.LostFocus
        Try
            If txtCodCT.Text.Trim = "" Then
                FiltrarClientes()
                Exit Sub
            End If

            If IsNumeric(txtCodCT.Text) Then
                Dim cmLibre As New SqlCommand("SELECT CODCENTRO, NOMCENTRO FROM CENTROS WHERE EMPRESA=@EMPRESA AND CODCENTRO=@CODIGO", db)
                cmLibre.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                cmLibre.Parameters.Add("@CODIGO", SqlDbType.Int).Value = Integer.Parse(txtCodCT.Text)
                Dim dt As DataTable
                Dim da As New SqlDataAdapter(cmLibre)
                dt = New DataTable
                da.Fill(dt)
                ' An unknown centre code blanks both centre boxes. Clearing them fires the
                ' TextChanged path for index 1.
                If dt.Rows.Count = 0 Then
                    txtCodCT.Text = ""
                    txtNomCT.Text = ""
                    Exit Sub
                End If
                txtCodCT.Text = dt.Rows(0)("CODCENTRO")
                txtNomCT.Text = dt.Rows(0)("NOMCENTRO").ToString
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "WelneRio")
        Finally
            FiltrarClientes()
        End Try

    End Sub
    ''' <summary>
    ''' Reacts to any change that leaves one of the ten boxes empty, whether typed or set from code.
    ''' Edits made while limpieza is True are ignored, which keeps the clears done here, in KeyPress
    ''' and in the filter from calling back into this handler.
    ''' </summary>
    Private Sub txtCodRL_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNomCli2.TextChanged, txtCodCli2.TextChanged, txtNomCli1.TextChanged, txtCodCli1.TextChanged, txtNomCT.TextChanged, txtCodCT.TextChanged, txtNomRL.TextChanged, txtCodRL.TextChanged, txtCUPSHasta.TextChanged, txtCUPSDesde.TextChanged
        Try
            If limpieza Then Exit Sub
            If sender.Text = "" Then
                limpieza = True
                Select Case sender.Name
                    Case "txtCodRL"
                        txtNomRL.Text = ""
                        index = 0
                        dtRutaLec2 = dtRutaLec


                    ' Unlike the KeyPress handler, an emptied centre field here also restores
                    ' dtCT2 from dtCT, in the same way a route field restores dtRutaLec2.
                    Case "txtCodCT"
                        txtNomCT.Text = ""
                        index = 1
                        dtCT2 = dtCT


                    Case "txtCodCli1"
                        txtNomCli1.Text = ""
                        index = 2

                    Case "txtCodCli2"
                        txtNomCli2.Text = ""
                        index = 3

                    Case "txtNomRL"
                        txtCodRL.Text = ""
                        index = 0
                        dtRutaLec2 = dtRutaLec


                    Case "txtNomCT"
                        txtCodCT.Text = ""
                        index = 1
                        dtCT2 = dtCT


                    ' Clearing the name of a range end also clears that end's code and CUPS, so
                    ' none of the three can keep pointing to a different client.
                    Case "txtNomCli1"
                        txtCodCli1.Text = ""
                        txtCUPSDesde.Text = ""
                        index = 2

                    Case "txtNomCli2"
                        txtCodCli2.Text = ""
                        txtCUPSHasta.Text = ""
                        index = 3

                    Case "txtCUPSDesde"
                        txtCodCli1.Text = ""
                        txtNomCli1.Text = ""
                        index = 2

                    Case "txtCUPSHasta"
                        txtCodCli2.Text = ""
                        txtNomCli2.Text = ""
                        index = 3
                End Select

                ' Refilters with index naming the cleared group, then drops limpieza so that later
                ' user edits are handled again.
                FiltrarClientes()

                limpieza = False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class

' Lets the user pick one of the current company's IE communities and move through them, refreshing
' the displayed data whenever both date boxes hold valid dates. The Load handler fills dtBuscar
' from IEComunidades, and the combo box, the pop-up search grid, the navigation buttons and the
' typing filters all read from that table. The current choice is kept in two shared fields:
' FilaSeleccionada, which is the row index, and CodCom, which is the code. Typing in TxtCom
' filters dtBuscar with a contains match, and the date boxes stay in step with their
' DateTimePickers and with Fecha1 and Fecha2. Load must run first, because every other handler
' dereferences dtBuscar.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Imports Ionic
Imports System.Data.Odbc
Imports System.Linq
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Public Class frmConsulFacturasIE
    Inherits System.Windows.Forms.Form

    Private WithEvents GridDatos As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    ''' <summary>
    ''' WithEvents is what allows GridBuscar_DoubleClick to attach through its Handles clause. This
    ''' grid is the pop-up list, bound either to dtBuscar or to a filtered copy of it.
    ''' </summary>
    Private WithEvents GridBuscar As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Private WithEvents GridDatosResumen As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    ''' <summary>
    ''' The query is parameterised on CodigoEmpresa, so only this company's communities are loaded.
    ''' The dtBuscar created here becomes the shared source for every other handler in the form.
    ''' </summary>
    Private Sub frmConsulFacturasIE_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        sql = "SELECT Codigo, Descripcion FROM IEComunidades WHERE Empresa=@EMPRESA"
        cmd = New SqlClient.SqlCommand(sql, db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        da = New SqlClient.SqlDataAdapter(cmd)
        dtBuscar = New DataTable

        da.Fill(dtBuscar)
        cbCom.DataSource = dtBuscar
        cbCom.DisplayMember = "Descripcion"
        cbCom.ValueMember = "Codigo"
        ' An empty result clears the grid's binding instead of binding a table that has no rows.
        If dtBuscar.Rows.Count = 0 Then
            GridBuscar.DataSource = Nothing
        Else
            GridBuscar.SetDataBinding(dtBuscar, "")
        End If

    End Sub

    ''' <summary>
    ''' Moves one row forward. At the last index, Count - 1, it shows a message and leaves the
    ''' selection unchanged; for example, with 3 rows and FilaSeleccionada = 2 nothing moves. Data
    ''' is reloaded only when both date boxes parse as dates, so with an empty date box this handler
    ''' just changes the selection.
    ''' </summary>
    Private Sub Siguiente_Click(sender As Object, e As EventArgs) Handles Siguiente.Click
        ' Resume Next in the handler continues at the statement after the one that failed, once
        ' the error text has been shown.
        On Error GoTo Err_Renamed
        If dtBuscar.Rows.Count = 0 Then
            Exit Sub
        End If
        If FilaSeleccionada = dtBuscar.Rows.Count - 1 Then
            MessageBox.Show("No hay mas registros")
            Exit Sub
        End If
        FilaSeleccionada = FilaSeleccionada + 1
        TxtCom.Text = dtBuscar.Rows(FilaSeleccionada).Item("Descripcion")
        CodCom = dtBuscar.Rows(FilaSeleccionada).Item("Codigo")

        If IsDate(TxtDesde.Text) AndAlso IsDate(TxtHasta.Text) Then
            MostrarDatos()
        End If
        Exit Sub

Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Mirror of Siguiente_Click. Index 0 is the lower bound where it stops and shows the message.
    ''' </summary>
    Private Sub Anterior_Click(sender As Object, e As EventArgs) Handles Anterior.Click
        On Error GoTo Err_Renamed
        If dtBuscar.Rows.Count = 0 Then
            Exit Sub
        End If
        If FilaSeleccionada = 0 Then
            MessageBox.Show("No hay mas registros")
            Exit Sub
        End If
        FilaSeleccionada = FilaSeleccionada - 1
        TxtCom.Text = dtBuscar.Rows(FilaSeleccionada).Item("Descripcion")
        CodCom = dtBuscar.Rows(FilaSeleccionada).Item("Codigo")

        If IsDate(TxtDesde.Text) AndAlso IsDate(TxtHasta.Text) Then
            MostrarDatos()
        End If
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Jumps to row 0. An empty table exits before any row is indexed.
    ''' </summary>
    Private Sub Primero_Click(sender As Object, e As EventArgs) Handles Primero.Click
        On Error GoTo Err_Renamed
        If dtBuscar.Rows.Count = 0 Then
            Exit Sub
        End If
        FilaSeleccionada = 0
        TxtCom.Text = dtBuscar.Rows(FilaSeleccionada).Item("Descripcion")
        CodCom = dtBuscar.Rows(FilaSeleccionada).Item("Codigo")
        If IsDate(TxtDesde.Text) AndAlso IsDate(TxtHasta.Text) Then
            MostrarDatos()
        End If
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Jumps to the last row, Count - 1. The empty check first keeps this from becoming -1.
    ''' </summary>
    Private Sub Ultimo_Click(sender As Object, e As EventArgs) Handles Ultimo.Click
        On Error GoTo Err_Renamed
        If dtBuscar.Rows.Count = 0 Then
            Exit Sub
        End If
        FilaSeleccionada = dtBuscar.Rows.Count - 1
        TxtCom.Text = dtBuscar.Rows(FilaSeleccionada).Item("Descripcion")
        CodCom = dtBuscar.Rows(FilaSeleccionada).Item("Codigo")
        If IsDate(TxtDesde.Text) AndAlso IsDate(TxtHasta.Text) Then
            MostrarDatos()
        End If
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Enter (13) moves focus to TxtHasta with its text selected and swallows the key. A slash is
    ''' always accepted. Every other character goes to compruebaNumero, and a result of 0 suppresses
    ''' it.
    ''' </summary>
    Private Sub TxtDesde_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtDesde.KeyPress
        Try

            If Asc(e.KeyChar) = 13 Then
                TxtHasta.Focus()
                TxtHasta.SelectionStart = 0
                TxtHasta.SelectionLength = TxtHasta.Text.Length
                e.Handled = True
                Exit Sub

            Else
                If e.KeyChar = "/" Then
                    Exit Sub

                End If

                If compruebaNumero(Asc(e.KeyChar)) = 0 Then
                    e.Handled = True
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Enter sends focus to TxtCom. This branch does not exit, so the same character then also
    ''' reaches the slash test and the compruebaNumero test below.
    ''' </summary>
    Private Sub TxtHasta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtHasta.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                TxtCom.Focus()
                TxtCom.SelectionStart = 0
                TxtCom.SelectionLength = TxtCom.Text.Length
                e.Handled = True

            End If

            If e.KeyChar = "/" Then
                Exit Sub

            End If

            If compruebaNumero(Asc(e.KeyChar)) = 0 Then
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves both pickers and tells them apart by the upper-cased control name. It
    ''' calls the matching Leave handler directly, so the same normalisation and Fecha update run as
    ''' when the user leaves the text box.
    ''' </summary>
    Private Sub DTPDesde_CloseUp(sender As Object, e As EventArgs) Handles DTPDesde.CloseUp, DTPHasta.CloseUp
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

    Private Sub GridBuscar_DoubleClick(sender As Object, e As EventArgs) Handles GridBuscar.DoubleClick
        ' Column index 1 is Descripcion in the loaded query, so the loop finds the first dtBuscar
        ' row whose description matches. If descriptions are duplicated, the earliest row sets
        ' FilaSeleccionada and CodCom.
        TxtCom.Text = GridBuscar(GridBuscar.Row)("Descripcion")
        For L As Integer = 0 To dtBuscar.Rows.Count - 1
            If dtBuscar.Rows(L).Item("Descripcion") = GridBuscar(GridBuscar.Row)(1) Then
                FilaSeleccionada = L

                CodCom = dtBuscar.Rows(FilaSeleccionada).Item("Codigo")
                GridBuscar.Visible = False
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' A valid date is rewritten as dd/MM/yyyy and pushed to the picker. An invalid one shows a
    ''' message and returns focus with the text selected. An empty box resets Fecha1 to the year-1
    ''' value, which serves as the "no date" marker.
    ''' </summary>
    Private Sub TxtDesde_Leave(sender As Object, e As EventArgs) Handles TxtDesde.Leave
        Try
            If TxtDesde.Text <> "" Then
                If IsDate(TxtDesde.Text) Then
                    TxtDesde.Text = Format(CDate(TxtDesde.Text), "dd/MM/yyyy")
                    DTPDesde.Text = TxtDesde.Text

                    ' Both sides are compared as formatted day strings, so a Fecha1 that differs
                    ' only in its time part is left as it is.
                    If Format(CDate(TxtDesde.Text), "dd/MM/yyyy") <> Format(Fecha1, "dd/MM/yyyy") Then
                        Fecha1 = TxtDesde.Text
                    End If
                Else
                    MsgBox("La Fecha no es correcta")
                    TxtDesde.Focus()
                    TxtDesde.SelectionStart = 0
                    TxtDesde.SelectionLength = TxtDesde.Text.Length
                End If
            Else
                ' "01/01/0001" reads as the first day of year 1 whichever day/month order the
                ' culture uses.
                If Fecha1 <> Date.Parse("01/01/0001") Then
                    Fecha1 = Date.Parse("01/01/0001")
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same rules as TxtDesde_Leave, applied to TxtHasta, DTPHasta and Fecha2.
    ''' </summary>
    Private Sub TxtHasta_Leave(sender As Object, e As EventArgs) Handles TxtHasta.Leave
        Try
            If TxtHasta.Text <> "" Then
                If IsDate(TxtHasta.Text) Then
                    TxtHasta.Text = Format(CDate(TxtHasta.Text), "dd/MM/yyyy")
                    DTPHasta.Text = TxtHasta.Text

                    If Format(CDate(TxtHasta.Text), "dd/MM/yyyy") <> Format(Fecha2, "dd/MM/yyyy") Then
                        Fecha2 = TxtHasta.Text
                    End If
                Else
                    MsgBox("La Fecha no es correcta")
                    TxtHasta.Focus()
                    TxtHasta.SelectionStart = 0
                    TxtHasta.SelectionLength = TxtHasta.Text.Length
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

    Private Sub TxtCom_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtCom.KeyDown
        ' While the grid is shown, the Up and Down arrows move its current row within the range 0
        ' to RowCount - 1, so a row can be chosen without leaving the text box. While it is
        ' hidden, any key reopens it: with the full list when the box is blank, or with the
        ' matches only when more than one row matches.
        If GridBuscar.Visible = True Then

            If e.KeyCode = Keys.Down Then
                If GridBuscar.Row < GridBuscar.RowCount - 1 Then
                    GridBuscar.Row = GridBuscar.Row + 1

                End If
            End If

            If e.KeyCode = Keys.Up Then
                If GridBuscar.Row > 0 Then
                    GridBuscar.Row = GridBuscar.Row - 1
                End If
            End If
        Else
            If TxtCom.Text.Trim <> "" Then
                ' Quotes are doubled and wildcard characters bracketed to keep the Select expression
                ' valid, so a'b becomes 'a''b'. The asterisks make it a contains match.
                Dim StFilter As String = "Descripcion LIKE '*" & EscaparLike(TxtCom.Text) & "*'"

                ' Clone copies only the schema, and ImportRow copies each matching row into it.
                ' This leaves dtBuscar unfiltered, so the navigation buttons still see every row.
                Dim FilaArray As DataRow() = dtBuscar.Select(StFilter)
                Dim TBN As New DataTable
                TBN = dtBuscar.Clone
                For Each DR As DataRow In FilaArray
                    TBN.ImportRow(DR)
                Next
                If TBN.Rows.Count > 1 Then
                    GridBuscar.SetDataBinding(TBN, "")
                    GridBuscar.Refresh()

                    GridBuscar.Size = New System.Drawing.Size(308, 230)

                    GridBuscar.Visible = True
                    GridBuscar.BringToFront()
                End If
            Else
                GridBuscar.SetDataBinding(dtBuscar, "")

                GridBuscar.Size = New System.Drawing.Size(308, 230)

                GridBuscar.Visible = True
                GridBuscar.BringToFront()
            End If
        End If
    End Sub

    Private Sub TxtCom_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtCom.KeyPress
        ' Enter hands focus to the toolbar and selects Visualizar. Character code 46 and backspace
        ' (8) clear the whole text in one keystroke when it still equals the selected row's
        ' description; otherwise they behave normally.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            ToolBar.Focus()
            Visualizar.Select()
        ElseIf Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
            ' The row-count test comes first, and AndAlso skips the row lookup entirely when the
            ' table is empty.
            If dtBuscar.Rows.Count > 0 AndAlso TxtCom.Text = dtBuscar(FilaSeleccionada).Item("Descripcion").ToString Then
                e.Handled = True
                TxtCom.Text = ""
            Else
                e.Handled = False
            End If

        ElseIf IsNumeric(e.KeyChar) Then
            e.Handled = True
            Exit Sub
        Else
            If dtBuscar.Rows.Count > 0 AndAlso TxtCom.Text = dtBuscar(FilaSeleccionada).Item("Descripcion").ToString Then
                e.Handled = True
            Else
                e.Handled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' With several matches the grid is shown, and with none nothing changes. With exactly one
    ''' match the text is completed to that description, which raises this handler again. On that
    ''' second pass the text equals the match, so the grid is simply hidden. For example, typing
    ''' "abc" when a single description contains it replaces the text with that full description and
    ''' sets FilaSeleccionada and CodCom.
    ''' </summary>
    Private Sub TxtCom_TextChanged(sender As Object, e As EventArgs) Handles TxtCom.TextChanged
        Try
            If TxtCom.Text.Trim <> "" Then
                Dim StFilter As String = "Descripcion LIKE '*" & EscaparLike(TxtCom.Text) & "*'"

                Dim FilaArray As DataRow() = dtBuscar.Select(StFilter)
                Dim TBN As New DataTable

                TBN = dtBuscar.Clone
                For Each DR As DataRow In FilaArray
                    TBN.ImportRow(DR)
                Next
                If TBN.Rows.Count > 1 Then


                    GridBuscar.SetDataBinding(TBN, "")
                    GridBuscar.Refresh()

                    GridBuscar.Size = New System.Drawing.Size(308, 230)

                    GridBuscar.Visible = True
                    GridBuscar.BringToFront()
                Else
                    If TBN.Rows.Count = 0 Then
                        Exit Sub
                    End If
                    ' This equality test is what stops the re-entry caused by the assignment
                    ' below.
                    If TxtCom.Text = TBN.Rows(0).Item("Descripcion") Then
                        GridBuscar.Visible = False
                    Else
                        TxtCom.Text = TBN.Rows(0).Item("Descripcion")
                        For L As Integer = 0 To dtBuscar.Rows.Count - 1
                            If dtBuscar.Rows(L).Item("Descripcion") = TBN.Rows(0).Item("Descripcion") Then
                                FilaSeleccionada = L
                                GridBuscar.Visible = False
                                CodCom = dtBuscar.Rows(FilaSeleccionada).Item("Codigo")
                                Exit For

                            End If
                        Next
                    End If
                End If
            Else
                ' A blank or whitespace-only text hides the grid without changing the selection.
                GridBuscar.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the result one character at a time, for example turning a*b into a[*]b and 50% into
    ''' 50[%], so that Select treats them literally. Both callers pass it only text that is not
    ''' blank.
    ''' </summary>
    Private Function EscaparLike(ByVal Texto As String) As String
        Dim Sb As New System.Text.StringBuilder
        For Each C As Char In Texto
            Select Case C
                Case "*"c, "%"c, "["c, "]"c
                    Sb.Append("[").Append(C).Append("]")
                Case "'"c
                    Sb.Append("''")
                Case Else
                    Sb.Append(C)
            End Select
        Next
        Return Sb.ToString
    End Function

    ''' <summary>
    ''' The first press hides the report viewer crv when it is showing, which returns the user to
    ''' the form. The form closes only when the viewer is already hidden.
    ''' </summary>
    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        If crv.Visible = True Then
            crv.Visible = False
        Else
            Me.Close()
        End If
    End Sub

End Class

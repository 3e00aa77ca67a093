' Maintains calendar types for the current company (CodigoEmpresa). Three buttons share one lookup
' grid, gridBuscar, which lists Tipo_Calendario codes and descriptions. Each button moves the grid
' to its own X position, 164, 165 or 166, so a second click on the same button can tell the grid
' is its own and hide it. Double-clicking a row copies its code and description into TxtTipo1 and
' TxtTipo2. On load, the form reads all of the company's types into dtMover, presets the year and
' month, and blanks the 42 day panels. It then shows the first type and raises Primero's click.
Imports C1.Win.C1TrueDBGrid
Imports System.Data.SqlClient

Partial Public Class frmMantCalendario
    Inherits System.Windows.Forms.Form

    Friend WithEvents Primero As System.Windows.Forms.ToolStripButton
    Friend WithEvents TxtTipo2 As System.Windows.Forms.TextBox
    Friend WithEvents TxtTipo1 As System.Windows.Forms.TextBox
    Friend WithEvents ComboMes As System.Windows.Forms.ComboBox
    Friend WithEvents TxtAño As System.Windows.Forms.TextBox
    Friend WithEvents gridBuscar As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label

    ''' <summary>
    ''' Every lookup button rebuilds these three objects on each click, so they only ever hold the
    ''' latest lookup.
    ''' </summary>
    Dim cmdBuscar As SqlCommand '* Para buscar
    Dim daBuscar As SqlDataAdapter
    Dim dtBuscar As DataTable
    ''' <summary>
    ''' Holds the company's calendar types in the order the database returns them, since the query
    ''' has no ORDER BY; iMover is the index of the row shown.
    ''' </summary>
    Dim dtMover As DataTable
    Dim cmdMover As SqlCommand
    Dim daMover As SqlDataAdapter
    Dim iMover As Integer
    Dim Y As Single
    ''' <summary>
    ''' Set by num_mes from a month name; a name it does not recognise leaves the previous value in
    ''' place.
    ''' </summary>
    Dim Numero As Integer

    Private Sub BtnCodTipo_Click(sender As Object, e As EventArgs) Handles BtnCodTipo.Click
        Try
            '* Comprobar si el control está visible
            If gridBuscar.Visible = True And gridBuscar.Location.Y = 125 And gridBuscar.Location.X = 164 Then
                '* Ocultar Control
                gridBuscar.Visible = False
                Return
            End If

            gridBuscar.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far '* Alinear contenido a la derecha
            gridBuscar.Splits(0).DisplayColumns(1).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Near '* Alinear contenido a la izquierda

            gridBuscar.Location = New Point(164, 125)

            '* Preguntar por el Codigo
            cmdBuscar = New SqlCommand("Select Tipo_Calendario as Codigo,Descripcion from Tipo_Calendario where empresa=@Empresa order by Tipo_Calendario", db)
            ' The company code string is trimmed and bound as an Int; a non-numeric code fails
            ' when Fill runs, and the Catch shows the message.
            cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
            daBuscar = New SqlDataAdapter(cmdBuscar)
            dtBuscar = New DataTable
            daBuscar.Fill(dtBuscar)
            gridBuscar.SetDataBinding(dtBuscar, "", True)
            gridBuscar.Visible = True
            gridBuscar.BringToFront()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub BtnNomTipo1_Click(sender As Object, e As EventArgs) Handles BtnNomTipo1.Click
        Try
            '* Comprobar si el control está visible
            If gridBuscar.Visible = True And gridBuscar.Location.Y = 125 And gridBuscar.Location.X = 165 Then
                '* Ocultar Control
                gridBuscar.Visible = False
                Return
            End If

            gridBuscar.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far '* Alinear contenido a la derecha
            gridBuscar.Splits(0).DisplayColumns(1).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Near '* Alinear contenido a la izquierda

            gridBuscar.Location = New Point(165, 125)

            '* Preguntar por el nombre
            If TxtTipo2.Text = "" Then
                cmdBuscar = New SqlCommand("Select Tipo_Calendario as Codigo,Descripcion from Tipo_Calendario where empresa=@Empresa order by Descripcion", db)
            Else
                cmdBuscar = New SqlCommand("Select Tipo_Calendario as Codigo,Descripcion from Tipo_Calendario where empresa=@Empresa and Descripcion like @Descripcion order by Descripcion", db)
                ' Wrapped in % on both sides so the text can match anywhere, e.g. "est" matches
                ' "Festivos".
                cmdBuscar.Parameters.AddWithValue("@Descripcion", "%" & TxtTipo2.Text & "%")
            End If

            cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
            daBuscar = New SqlDataAdapter(cmdBuscar)
            dtBuscar = New DataTable
            daBuscar.Fill(dtBuscar)
            gridBuscar.SetDataBinding(dtBuscar, "", True)
            gridBuscar.Visible = True
            gridBuscar.BringToFront()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub BtnNomTipo2_Click(sender As Object, e As EventArgs) Handles BtnNomTipo2.Click
        Try
            '* Comprobar si el control está visible
            If gridBuscar.Visible = True And gridBuscar.Location.Y = 125 And gridBuscar.Location.X = 166 Then
                '* Ocultar Control
                gridBuscar.Visible = False
                Return
            End If

            gridBuscar.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far '* Alinear contenido a la derecha
            gridBuscar.Splits(0).DisplayColumns(1).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Near '* Alinear contenido a la izquierda

            gridBuscar.Location = New Point(166, 125)

            '* Preguntar por el nombre 2
            If TxtTipo2.Text = "" Then
                cmdBuscar = New SqlCommand("Select Tipo_Calendario as Codigo,Descripcion from Tipo_Calendario where empresa=@Empresa order by Descripcion", db)
            Else
                ' Keeps descriptions that sort at or after the typed text under the database
                ' collation, so the list starts at the first match and runs to the end rather than
                ' filtering by substring.
                cmdBuscar = New SqlCommand("Select Tipo_Calendario as Codigo,Descripcion from Tipo_Calendario where empresa=@Empresa and Descripcion >= @Descripcion order by Descripcion", db)
                cmdBuscar.Parameters.AddWithValue("@Descripcion", TxtTipo2.Text)
            End If

            cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
            daBuscar = New SqlDataAdapter(cmdBuscar)
            dtBuscar = New DataTable
            daBuscar.Fill(dtBuscar)
            gridBuscar.SetDataBinding(dtBuscar, "", True)
            gridBuscar.Visible = True
            gridBuscar.BringToFront()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub gridBuscar_DoubleClick(sender As Object, e As EventArgs) Handles gridBuscar.DoubleClick
        Try
            ' All three lookups place the grid at Y = 125, so a pick from any of them fills both
            ' type boxes, then moves focus to the year. The grid is hidden either way.
            If gridBuscar.Location.Y = 125 Then
                TxtTipo1.Text = gridBuscar.Columns(0).Text
                TxtTipo2.Text = gridBuscar.Columns(1).Text
                TxtAño.Focus()
            End If
            gridBuscar.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub frmMantCalendario_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' With Resume Next, a failing statement shows its message and the load goes on with the
        ' following line instead of stopping.
        On Error GoTo Error_Renamed

        dtMover = New DataTable
        cmdMover = New SqlCommand("Select * from Tipo_Calendario where empresa=@Empresa", db)
        ' Uses the same trimmed-string-to-Int binding as the lookups.
        cmdMover.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
        daMover = New SqlDataAdapter(cmdMover)
        daMover.Fill(dtMover)

        TxtAño.Text = Now.Year
        ' Assumes ComboMes lists the months in calendar order from index 0, e.g. March gives index
        ' 2.
        ComboMes.SelectedIndex = Now.Month - 1

        ' Looks up pnl1..pnl42 by name, each holding a Label with the same number. A missing
        ' control raises an error here, which the handler reports before moving on.
        For i As Integer = 1 To 42
            Controls("pnl" & i).BackColor = Color.Gray
            Controls("pnl" & i).Controls("Label" & i).BackColor = Color.Transparent
            Controls("pnl" & i).Controls("Label" & i).Text = ""
        Next

        iMover = 0

        ' The row count is tested as a Boolean, so any nonzero count shows row 0; an empty table
        ' leaves both type boxes unchanged.
        If dtMover.Rows.Count Then
            TxtTipo1.Text = dtMover.Rows(iMover).Item("Tipo_Calendario")
            ' A null description would fail on assignment, so it is shown as empty text.
            If Not IsDBNull(dtMover.Rows(iMover).Item("Descripcion")) Then
                TxtTipo2.Text = dtMover.Rows(iMover).Item("Descripcion")
            Else
                TxtTipo2.Text = ""
            End If
        End If
        ' Runs Primero's click handler once the type, year and month are set.
        Primero.PerformClick()
        Exit Sub
Error_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Sub
    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Matches the Spanish month name exactly, e.g. "Marzo" sets Numero to 3, and returns the
    ''' result only through the Numero field.
    ''' </summary>
    Private Sub num_mes(ByVal Mes As String)
        On Error GoTo Error_Renamed

        Select Case Mes
            Case "Enero"
                Numero = 1
            Case "Febrero"
                Numero = 2
            Case "Marzo"
                Numero = 3
            Case "Abril"
                Numero = 4
            Case "Mayo"
                Numero = 5
            Case "Junio"
                Numero = 6
            Case "Julio"
                Numero = 7
            Case "Agosto"
                Numero = 8
            Case "Septiembre"
                Numero = 9
            Case "Octubre"
                Numero = 10
            Case "Noviembre"
                Numero = 11
            Case "Diciembre"
                Numero = 12
        End Select
        Exit Sub
Error_Renamed:
        MsgBox(Err.Description)
        Resume Next

    End Sub
End Class

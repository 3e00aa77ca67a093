' Shows one month of a stored calendar as a grid of 42 day cells and lets the user change each
' day's status code by clicking it. The load handler runs one query per day and places each day in
' a weekday-aligned cell coloured by its status. It also saves the calendar type in t and the year
' in Y, and the month number is read from Numero. The click handler later uses these values to
' write the new status back, so a month must be loaded before clicking. The four navigation
' buttons step through the rows of dtMover, fill the type boxes and reload the grid.
Imports System.Data.SqlClient
Imports System.Windows.Forms.Control
Imports System.Drawing.Color

Partial Public Class frmMantCalendario
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblMES As System.Windows.Forms.Label
    ''' <summary>
    ''' Whichever of these four options is checked decides the status code and colour that a clicked
    ''' day receives.
    ''' </summary>
    Friend WithEvents rbINACTIVO As System.Windows.Forms.RadioButton
    Friend WithEvents rbVISPERA As System.Windows.Forms.RadioButton
    Friend WithEvents rbFESTIVO As System.Windows.Forms.RadioButton
    Friend WithEvents rbNORMAL As System.Windows.Forms.RadioButton
    Friend WithEvents btnCargar As System.Windows.Forms.Button

    ''' <summary>
    ''' These fields are reused for every per-day query in the load handler and are replaced on each
    ''' pass.
    ''' </summary>
    Dim dt As DataTable
    Dim cmd As SqlCommand
    Dim da As SqlDataAdapter
    ''' <summary>
    ''' The grid cells are pnl1 to pnl42, each holding Label1 to Label42, and they are looked up by
    ''' building the control name from the cell number.
    ''' </summary>
    Private Sub btnCargar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCargar.Click
        ' CARGAR CALENDARIO
        On Error GoTo button1_Click_Error
        Dim iDia As Integer

        Dim i As Integer
        'cargo
        For i = 1 To 42
            CType(Controls("pnl" & i).Controls("Label" & i), Label).Enabled = True
            CType(Controls("pnl" & i).Controls("Label" & i), Label).BackColor = Color.Gainsboro
            CType(Controls("pnl" & i), Panel).BackColor = Color.Gainsboro
            CType(Controls("pnl" & i).Controls("Label" & i), Label).Text = ""

        Next i

        ' The type and year are stored here, before validation, for use by pnl1_Click. They are
        ' stored even if the load then fails.
        If TxtTipo1.Text <> "" Then t = TxtTipo1.Text

        Y = TxtAño.Text
        Dim ult As Integer
        Dim j As Integer
        ult = 0
        i = 0

        ' This check looks at the type box, TxtTipo1, which is the one the query filters on.
        If Trim(ComboMes.Text) = "" Or Trim(TxtAño.Text) = "" Or Trim(TxtTipo1.Text) = "" Then
            MsgBox("Faltan datos en año o mes o tipo de calendario.", MsgBoxStyle.Information)
        Else

            ' The month query below filters on Numero, which is read right after this call with
            ' the combo text.
            num_mes(ComboMes.Text)

            ' Days 1 to 31 are queried one at a time. The loop stops at the first day with no row,
            ' so February ends after 28 or 29 days and shorter months after 30.
            Do While i < 31
                i = i + 1
                cmd = New SqlCommand("Select * from calendario where Cale_emp=@emp and Cale_con=@con and Cale_año=@anio and Cale_mes=@mes and Cale_dia=@dia", db)
                cmd.Parameters.AddWithValue("@emp", CodigoEmpresa)
                cmd.Parameters.AddWithValue("@con", TxtTipo1.Text)
                cmd.Parameters.AddWithValue("@anio", TxtAño.Text)
                cmd.Parameters.AddWithValue("@mes", Numero)
                cmd.Parameters.AddWithValue("@dia", i)
                da = New SqlDataAdapter(cmd)
                dt = New DataTable
                da.Fill(dt)
                If dt.Rows.Count = 0 Then
                    ' A missing day 1 means the month has no rows at all. A missing later day only
                    ' marks the end of the month.
                    If i = 1 Then
                        MessageBox.Show("Mes no encontrado.Debe generarlo", "Welnerio")
                    End If
                    dt = Nothing
                    Exit Do
                Else
                    lblMES.Text = ComboMes.Text & " " & TxtAño.Text
                    'si el mes existe lo recorro
                    Select Case UCase(dt.Rows(0)("cale_dis"))
                        Case "LUNES"
                            iDia = "1"
                        Case "MARTES"
                            iDia = "2"
                        Case "MIERCOLES"
                            iDia = "3"
                        Case "JUEVES"
                            iDia = "4"
                        Case "VIERNES"
                            iDia = "5"
                        Case "SABADO"
                            iDia = "6"
                        Case "DOMINGO"
                            iDia = "7"
                        Case Else
                            ' The date is built from year, month and day. DayOfWeek counts
                            ' Sunday as 0, so Sunday is moved to 7 to keep Monday as 1.
                            iDia = New DateTime(CInt(dt.Rows(0)("cALE_AÑO")), CInt(dt.Rows(0)("cALE_MES")), CInt(dt.Rows(0)("cALE_DIA"))).DayOfWeek
                            If iDia = 0 Then iDia = 7

                    End Select
                    ' Day 1 goes into the cell numbered after its weekday, and each later day goes
                    ' into the next cell. For example, a month starting on a Wednesday puts day 1
                    ' in cell 3 and day 31 in cell 33. A Sunday start puts day 31 in cell 37,
                    ' which is still within the 42 cells.
                    If ult = 0 Then
                        ult = 0 + iDia
                    Else
                        ult = ult + 1
                    End If
                    ' The status codes map to the same colours that pnl1_Click sets for the
                    ' matching option.
                    Select Case dt.Rows(0)("cale_ser")
                        Case "N" ' Laboral
                            CType(Controls("pnl" & ult).Controls("Label" & ult), Label).BackColor = Color.Cyan
                            CType(Controls("pnl" & ult), Panel).BackColor = Color.Cyan
                        Case "F" ' Festivo
                            CType(Controls("pnl" & ult).Controls("Label" & ult), Label).BackColor = Color.HotPink
                            CType(Controls("pnl" & ult), Panel).BackColor = Color.HotPink
                        Case "V" ' Vispera
                            CType(Controls("pnl" & ult).Controls("Label" & ult), Label).BackColor = Color.Red
                            CType(Controls("pnl" & ult), Panel).BackColor = Color.Red
                        Case "S" ' Suspendido
                            CType(Controls("pnl" & ult).Controls("Label" & ult), Label).BackColor = Color.MediumBlue
                            CType(Controls("pnl" & ult), Panel).BackColor = Color.MediumBlue
                        Case Else ' si no hay datos
                            CType(Controls("pnl" & ult).Controls("Label" & ult), Label).BackColor = Color.Gainsboro
                            CType(Controls("pnl" & ult), Panel).BackColor = Color.Gainsboro
                    End Select
                    CType(Controls("pnl" & ult).Controls("Label" & ult), Label).ForeColor = Color.Black
                    ' The label holds the day number. The empty check after the loop and the
                    ' update in pnl1_Click both rely on this text.
                    CType(Controls("pnl" & ult).Controls("Label" & ult), Label).Text = i
                    dt = Nothing
                End If
            Loop
        End If
        'cargo
        For j = 1 To 42
            If CType(Controls("pnl" & j).Controls("Label" & j), Label).Text = "" Then
                CType(Controls("pnl" & j), Panel).Enabled = False
            Else
                CType(Controls("pnl" & j), Panel).Enabled = True
            End If
        Next j

        Exit Sub

button1_Click_Error:
        ' The error is shown, and execution then resumes at the statement after the one that
        ' failed, so the rest of the loop and the grid pass still run.
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Calendar type captured by the last load. Updates use this value, not the current text of
    ''' TxtTipo1.
    ''' </summary>
    Private t As String
    Private Sub pnl1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Label30.Click, Label23.Click, Label31.Click, Label24.Click, Label29.Click, Label22.Click, Label42.Click, Label41.Click, Label40.Click, Label39.Click, Label37.Click, Label38.Click, Label36.Click, Label1.Click, Label2.Click, Label3.Click, Label4.Click, Label5.Click, Label6.Click, Label7.Click, Label8.Click, Label9.Click, Label10.Click, Label11.Click, Label12.Click, Label13.Click, Label14.Click, Label15.Click, Label16.Click, Label17.Click, Label18.Click, Label19.Click, Label20.Click, Label21.Click, Label25.Click, Label26.Click, Label27.Click, Label28.Click, Label32.Click, Label33.Click, Label34.Click, Label35.Click

        '    INACTIVO          SUPENDIDO       AZUL    S
        '    VISPERA           VISPERA         ROJO    V
        '    FESTIVO           FESTIVO         ROSA    F
        '    NORMAL            NORMAL          CYAN    N
        On Error GoTo bton_Click_Error
        Dim dSERV As String
        dSERV = "" 'anulado


        Dim orden As Integer
        orden = 3
        Dim i1 As Integer
        ' The cell number is taken from the sender's name. Names starting with L skip five
        ' characters, as in "Label17", and any other name skips three, as in "pnl17". Either way
        ' the result is 17.
        If sender.Name.Substring(0, 1).ToUpper = "L" Then
            orden = 5
        Else
            orden = 3
        End If
        i1 = Integer.Parse(sender.Name.Substring(orden))

        ' A blank cell has no day, so nothing is coloured or saved.
        If CType(Controls("pnl" & i1).Controls("Label" & i1), Label).Text = "" Then Exit Sub


        ' The options are checked in turn and the cell takes the colour and code of the checked
        ' one. If none is checked, dSERV keeps its initial value.
        If rbNORMAL.Checked = True Then
            CType(Controls("pnl" & i1), Panel).BackColor = Color.Cyan
            CType(Controls("pnl" & i1).Controls("Label" & i1), Label).BackColor = Color.Cyan
            dSERV = "N"
        End If
        If rbFESTIVO.Checked = True Then
            CType(Controls("pnl" & i1), Panel).BackColor = Color.HotPink
            CType(Controls("pnl" & i1).Controls("Label" & i1), Label).BackColor = Color.HotPink
            dSERV = "F"
        End If
        If rbVISPERA.Checked = True Then
            CType(Controls("pnl" & i1), Panel).BackColor = Color.Red
            CType(Controls("pnl" & i1).Controls("Label" & i1), Label).BackColor = Color.Red
            dSERV = "V"
        End If
        If rbINACTIVO.Checked = True Then
            CType(Controls("pnl" & i1), Panel).BackColor = Color.MediumBlue
            CType(Controls("pnl" & i1).Controls("Label" & i1), Label).BackColor = Color.MediumBlue
            dSERV = "S"
        End If
        'grabo
        Dim cmd As New SqlCommand("update calendario set cale_ser=@ser where Cale_emp=@emp and Cale_con=@con and Cale_año=@anio and Cale_mes=@mes and Cale_dia=@dia", db)
        cmd.Parameters.AddWithValue("@ser", dSERV)
        cmd.Parameters.AddWithValue("@emp", CodigoEmpresa)
        cmd.Parameters.AddWithValue("@con", t)
        cmd.Parameters.AddWithValue("@anio", Y)
        cmd.Parameters.AddWithValue("@mes", Numero)
        cmd.Parameters.AddWithValue("@dia", CType(Controls("pnl" & i1).Controls("Label" & i1), Label).Text)
        ' This parses as (db.State = Open) = False, so the connection is opened only when it is
        ' not already open. ExecuteNonQuery needs an open connection.
        If db.State = ConnectionState.Open = False Then db.Open()
        cmd.ExecuteNonQuery()
        dSERV = ""
        Exit Sub

bton_Click_Error:
        MessageBox.Show(Err.Description, "Welnerio")
        ' The message is shown and execution resumes after the failing statement, which can still
        ' reach the update.
        Resume Next

    End Sub
    Private Sub Primero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Primero.Click
        Try
            ' The first row of dtMover is selected. The type boxes are filled only when the table
            ' has rows, and the grid is then reloaded for that type.
            iMover = 0
            If dtMover.Rows.Count <> 0 Then
                TxtTipo1.Text = dtMover.Rows(iMover).Item("Tipo_Calendario")
                If IsDBNull(dtMover.Rows(iMover).Item("Descripcion")) = False Then
                    TxtTipo2.Text = dtMover.Rows(iMover).Item("Descripcion")
                Else
                    TxtTipo2.Text = ""
                End If
            End If
            btnCargar.PerformClick()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Ultimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ultimo.Click
        Try
            ' When dtMover is empty this yields -1, but the row count check below keeps it from
            ' being used as an index.
            iMover = dtMover.Rows.Count - 1
            If dtMover.Rows.Count <> 0 Then
                TxtTipo1.Text = dtMover.Rows(iMover).Item("Tipo_Calendario")
                If IsDBNull(dtMover.Rows(iMover).Item("Descripcion")) = False Then
                    TxtTipo2.Text = dtMover.Rows(iMover).Item("Descripcion")
                Else
                    TxtTipo2.Text = ""
                End If
            End If
            btnCargar.PerformClick()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Anterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Anterior.Click
        Try
            ' The index stops at 0, so pressing this on the first row reloads the same type.
            If iMover > 0 Then iMover -= 1
            If dtMover.Rows.Count <> 0 Then
                TxtTipo1.Text = dtMover.Rows(iMover).Item("Tipo_Calendario")
                If IsDBNull(dtMover.Rows(iMover).Item("Descripcion")) = False Then
                    TxtTipo2.Text = dtMover.Rows(iMover).Item("Descripcion")
                Else
                    TxtTipo2.Text = ""
                End If
            End If
            btnCargar.PerformClick()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Siguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Siguiente.Click
        Try
            ' The index stops at the last row, so pressing this at the end reloads the same type.
            If iMover < dtMover.Rows.Count - 1 Then iMover += 1
            If dtMover.Rows.Count <> 0 Then
                TxtTipo1.Text = dtMover.Rows(iMover).Item("Tipo_Calendario")
                If IsDBNull(dtMover.Rows(iMover).Item("Descripcion")) = False Then
                    TxtTipo2.Text = dtMover.Rows(iMover).Item("Descripcion")
                Else
                    TxtTipo2.Text = ""
                End If
            End If
            btnCargar.PerformClick()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub



    Private Sub pnl1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnl1.Paint

    End Sub

End Class

' Lets the user choose a date range, loads billed readings for the current company, shows them in
' a grid with one row per tariff period, and exports them as an XML file. btnPrevisualizar_Click
' builds two results at once: a flat table bound to gridDatos, and listaRegistros, a nested list
' that btnExportar_Click serializes. Exporting therefore depends on a successful preview having
' run first. The date text boxes and their pickers are kept in step in dd/MM/yyyy form, and Enter
' moves focus from the start date to the end date and then to the preview button.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml.Serialization

Public Class frmExportarLecturasXML

    Dim cmdDatos As SqlCommand
    Dim daDatos As SqlDataAdapter
    ''' <summary>
    ''' Filled by the preview, set to Nothing when the preview fails, and read by the export. The
    ''' export only writes what the most recent successful preview gathered.
    ''' </summary>
    Dim listaRegistros As ListadoXML
    Dim ssql As String

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtDesde_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDesde.KeyPress
        Try
            ' Character 13 is Enter. Marking the key handled stops the text box from processing it
            ' further before focus moves on.
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtHasta.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtHasta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtHasta.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                btnPrevisualizar.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtDesde_LostFocus(sender As Object, e As EventArgs) Handles txtDesde.LostFocus
        Try
            ' A blank box is accepted without any check, and dtpDesde keeps its previous value.
            If txtDesde.Text.Trim <> "" Then
                If IsDate(txtDesde.Text) Then
                    Dim fecha As Date = Date.Parse(txtDesde.Text)
                    ' Rewrites the typed date with a two-digit day and month and a four-digit
                    ' year, so the text passed to the query always has one shape.
                    txtDesde.Text = Format(fecha, "dd/MM/yyyy")
                    dtpDesde.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                    ' Focus goes back to the box so the invalid text has to be corrected before
                    ' the user moves on.
                    txtDesde.Focus()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtHasta_LostFocus(sender As Object, e As EventArgs) Handles txtHasta.LostFocus
        Try
            If txtHasta.Text.Trim <> "" Then
                If IsDate(txtHasta.Text) Then
                    Dim fecha As Date = Date.Parse(txtHasta.Text)
                    txtHasta.Text = Format(fecha, "dd/MM/yyyy")
                    dtpHasta.Value = fecha
                Else
                    MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                    txtHasta.Focus()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub dtpDesde_CloseUp(sender As Object, e As EventArgs) Handles dtpDesde.CloseUp
        Try
            ' Copies the picker's date into the text box in the same format that the LostFocus
            ' handlers produce.
            txtDesde.Text = Format(Date.Parse(dtpDesde.Value), "dd/MM/yyyy")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub dtpHasta_CloseUp(sender As Object, e As EventArgs) Handles dtpHasta.CloseUp
        Try
            txtHasta.Text = Format(Date.Parse(dtpHasta.Value), "dd/MM/yyyy")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub btnPrevisualizar_Click(sender As Object, e As EventArgs) Handles btnPrevisualizar.Click
        On Error GoTo Err_btnPrevisualizar_Click

        ' Joins each receipt row to its toll invoice on company, year, period, subscriber and
        ' invoice number. The aliases P1..P6 ActivaAnterior/ActivaActual and ConsumoP1..P6 are
        ' read below by building the name from the loop index, so renaming any alias breaks that
        ' loop.
        ssql = "SELECT " _
                & "                         R.CUPS, " _
                & "                         R.CodAbonado, " _
                & "                         R.NombreAbonado, " _
                & "                         R.FechaLectura, R.FechaLecturaAnt, " _
                & " F.LecturaP1Ant as P1ActivaAnterior, F.LecturaP1Act as P1ActivaActual, " _
                & " F.LecturaP2Ant as P2ActivaAnterior, F.LecturaP2Act as P2ActivaActual, " _
                & " F.LecturaP3Ant as P3ActivaAnterior, F.LecturaP3Act as P3ActivaActual, " _
                & " F.LecturaP4Ant as P4ActivaAnterior, F.LecturaP4Act as P4ActivaActual, " _
                & " F.LecturaP5Ant as P5ActivaAnterior, F.LecturaP5Act as P5ActivaActual, " _
                & " F.LecturaP6Ant as P6ActivaAnterior, F.LecturaP6Act as P6ActivaActual,  " _
                & " F.ConsumoP1, F.ConsumoP2, F.ConsumoP3, F.ConsumoP4, F.ConsumoP5, F.ConsumoP6 " _
                & "	FROM RECIBOGRAFICO R  " _
                & " INNER JOIN FACTURAPEAJE F            " _
                & "	    ON R.EMPRESA=F.EMPRESA            " _
                & "		AND R.AÑOLECTURA=F.AÑO        " _
                & "		AND R.BIMLECTURA=F.MES        " _
                & "		AND R.CODABONADO=F.CODABONADO " _
                & "		AND R.NUMFACTURA=F.NUMFACTURA " _
                & " WHERE R.EMPRESA=@EMPRESA AND R.FECHA >=@DESDE" _
                & " AND R.FECHA <=@HASTA" _
                & " ORDER BY FECHALECTURA, R.CODABONADO"

        cmdDatos = New SqlCommand(ssql, db)
        cmdDatos.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
        ' Both limits are passed as the text from the boxes, not as Date values.
        cmdDatos.Parameters.Add("@DESDE", SqlDbType.VarChar).Value = txtDesde.Text
        cmdDatos.Parameters.Add("@HASTA", SqlDbType.VarChar).Value = txtHasta.Text
        daDatos = New SqlDataAdapter(cmdDatos)
        Dim dtRegistros As New DataTable
        daDatos.Fill(dtRegistros)

        ' The display table holds one row per period that has readings. The subscriber columns are
        ' filled only on the period 1 row.
        Dim dtLecturas As New DataTable
        dtLecturas.Columns.Add("CUPS")
        dtLecturas.Columns.Add("CodAbonado", Type.GetType("System.Int32"))
        dtLecturas.Columns.Add("NombreAbonado")
        dtLecturas.Columns.Add("FechaLecAnt")
        dtLecturas.Columns.Add("FechaLecAct")
        dtLecturas.Columns.Add("Periodo")
        dtLecturas.Columns.Add("LecturaAnt")
        dtLecturas.Columns.Add("LecturaAct")
        dtLecturas.Columns.Add("Consumo")

        ' Rebuilt from scratch on every preview, so an export never mixes records from earlier
        ' previews.
        listaRegistros = New ListadoXML
        listaRegistros.Lista = New List(Of RegistroLectura)

        For i As Integer = 0 To dtRegistros.Rows.Count - 1
            Dim Registro As New RegistroLectura
            Registro.CUPS = dtRegistros.Rows(i)("CUPS").ToString
            ' When the column is NULL, the property is left at its default value.
            If dtRegistros.Rows(i)("CodAbonado") IsNot DBNull.Value Then
                Registro.CodAbonado = dtRegistros.Rows(i)("CodAbonado")
            End If
            Registro.NombreAbonado = dtRegistros.Rows(i)("NombreAbonado").ToString
            If dtRegistros.Rows(i)("FechaLectura") IsNot DBNull.Value Then
                Registro.FechaLecAct = dtRegistros.Rows(i)("FechaLectura")
            End If
            If dtRegistros.Rows(i)("FechaLecturaAnt") IsNot DBNull.Value Then
                Registro.FechaLecAnt = dtRegistros.Rows(i)("FechaLecturaAnt")
            End If
            Registro.DetalleLecturas = New List(Of Lecturas)

            ' A period is kept only when both readings are non-NULL and at least one is nonzero.
            ' For example, a previous reading of 0 and a current reading of 0 skips the period,
            ' while 0 and 120 keeps it.
            For j As Integer = 1 To 6
                If (dtRegistros.Rows(i)("P" & j & "ActivaActual") IsNot DBNull.Value AndAlso dtRegistros.Rows(i)("P" & j & "ActivaAnterior") IsNot DBNull.Value) AndAlso
                (dtRegistros.Rows(i)("P" & j & "ActivaActual") <> 0 OrElse dtRegistros.Rows(i)("P" & j & "ActivaAnterior") <> 0) Then
                    Dim linea As New Lecturas
                    linea.Periodo = j
                    linea.LecturaAnt = dtRegistros.Rows(i)("P" & j & "ActivaAnterior")
                    linea.LecturaAct = dtRegistros.Rows(i)("P" & j & "ActivaActual")
                    ' Consumption is copied from the invoice as stored, not worked out from the
                    ' difference between the two readings.
                    linea.Consumo = dtRegistros.Rows(i)("ConsumoP" & j)
                    Registro.DetalleLecturas.Add(linea)

                    Dim rowLinea As DataRow = dtLecturas.NewRow
                    ' Identity fields go only on the period 1 row. If period 1 is filtered out,
                    ' that subscriber's rows in the grid carry no code, name or dates.
                    If j = 1 Then
                        rowLinea("CUPS") = dtRegistros.Rows(i)("CUPS").ToString
                        rowLinea("CodAbonado") = dtRegistros.Rows(i)("CodAbonado").ToString
                        rowLinea("NombreAbonado") = dtRegistros.Rows(i)("NombreAbonado").ToString
                        rowLinea("FechaLecAct") = dtRegistros.Rows(i)("FechaLectura").ToString
                        rowLinea("FechaLecAnt") = dtRegistros.Rows(i)("FechaLecturaAnt").ToString
                    End If
                    rowLinea("Periodo") = j.ToString
                    rowLinea("LecturaAnt") = dtRegistros.Rows(i)("P" & j & "ActivaAnterior").ToString
                    rowLinea("LecturaAct") = dtRegistros.Rows(i)("P" & j & "ActivaActual").ToString
                    rowLinea("Consumo") = dtRegistros.Rows(i)("ConsumoP" & j).ToString
                    dtLecturas.Rows.Add(rowLinea)
                End If
            Next

            ' The record is added even when no period passed the filter. Such subscribers then
            ' appear in the XML with an empty DetalleLecturas but have no rows in the grid.
            listaRegistros.Lista.Add(Registro)
        Next

        If dtLecturas.Rows.Count > 0 Then
            Dim dv As DataView = New DataView(dtLecturas)
            gridDatos.SetDataBinding(dv, "", True)
        Else
            ' An empty view is still bound so that results from an earlier preview are cleared
            ' from the grid.
            gridDatos.SetDataBinding(New DataView(dtLecturas), "", True)
            MessageBox.Show("No hay registros que mostrar", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        Exit Sub

' The message is shown, the export list is discarded and the preview stops.
Err_btnPrevisualizar_Click:
        MessageBox.Show(Err.Description, "Welnerio")
        ' Dropping the list makes the Export button do nothing until a preview succeeds.
        listaRegistros = Nothing
        Exit Sub
    End Sub

    Private Sub frmExportarLecturasXML_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ssql = "SELECT * FROM LECTURAS WHERE EMPRESA=@EMPRESA" _
                    & " AND FECHALECACT >= @FECHADESDE" _
                    & " AND FECHALECACT <= @FECHAHASTA"
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub btnExportar_Click(sender As Object, e As EventArgs) Handles btnExportar.Click
        Try

            ' With no preview, or a preview that returned no records, the click does nothing and
            ' shows no message.
            If listaRegistros IsNot Nothing AndAlso listaRegistros.Lista.Count > 0 Then
                Explorador.SelectedPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)
                Dim strFolder As String
                If Explorador.ShowDialog = DialogResult.OK Then
                    strFolder = Explorador.SelectedPath
                Else
                    Exit Sub
                End If

                Dim xmls As New XmlHelper
                ' The serializer is built from the runtime type of the list object, so it covers
                ' ListadoXML together with its nested RegistroLectura and Lecturas items.
                Dim ser As New XmlSerializer(listaRegistros.GetType)
                Dim result As String = xmls.Serialize(ser, listaRegistros)

                ' The file name includes a timestamp down to the second, so each export gets a new
                ' file unless two exports happen within the same second.
                Dim FicheroXml As String = strFolder & "\LecturasExportadas_" & Format(Now, "ddMMyyyyHHmmss") & ".xml"
                Dim MiStreamWriter = New StreamWriter(FicheroXml)
                MiStreamWriter.WriteLine(result)
                MiStreamWriter.Flush()
                MiStreamWriter.Close()
                ' Opens the written file with whatever application the system associates with .xml
                ' files.
                Process.Start(FicheroXml)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub gridDatos_FetchRowStyle(sender As Object, e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles gridDatos.FetchRowStyle
        Try
            ' Only period 1 rows have a subscriber code, so this colours the first row of each
            ' subscriber's group in sky blue.
            If gridDatos.Columns("CodAbonado").CellText(e.Row).ToString <> "" Then
                e.CellStyle.BackColor = Color.SkyBlue
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class

Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel

Public Class frmImportacionMedidas

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Try
            Close()
        Catch exc As Exception
            MessageBox.Show(exc.Message, "Welnerio")
        End Try

    End Sub

    Private Sub btnExplorar_Click(sender As Object, e As EventArgs) Handles btnExplorar.Click
        On Error GoTo L0

        With Explorer
            .Title = "Seleccionar archivos"
            .Filter = "Archivos Excel(*.xls;*.xlsx)|*.xls;*.xlsx|Todos los archivos (*.*)|*.*"
            .Multiselect = False

            ' FileName is empty only before the first successful pick. After that the dialog keeps
            ' its last folder.
            If .FileName = "" Then .InitialDirectory = AppPath(False)
            If .ShowDialog = Windows.Forms.DialogResult.OK Then

                txtRutaExcel.Text = .FileName
                Dim excel01 As Excel.Application
                excel01 = New Excel.Application()
                ' The workbook is opened only to list its sheet names. The data itself is read
                ' later through OleDb.
                excel01.Workbooks.Open(txtRutaExcel.Text)

                ' The list is cleared so a second workbook's sheets do not mix with the first
                ' one's.
                While cmbHojasExcel.Items.Count <> 0
                    cmbHojasExcel.Items.RemoveAt(0)
                End While


                For Each f As Excel.Worksheet In excel01.Sheets
                    cmbHojasExcel.Items.Add(f.Name)
                Next f

                excel01.Quit()

            End If
        End With

        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    Private Sub btnGuardarExcel_Click(sender As Object, e As EventArgs) Handles btnGuardarExcel.Click

        Dim tabla As String
        Dim dt As New DataTable


        On Error GoTo L0

        If Trim(txtRutaExcel.Text) = "" Then
            MessageBox.Show(" La ruta está en blanco")
            Exit Sub
        End If

        If Not System.Windows.Forms.MessageBox.Show("¿Desea Importar los datos seleccionados?", "Welnerio", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            Exit Sub
        End If

        tabla = "TCURVAS"


        Dim strConnectionString As String
        Dim da As System.Data.OleDb.OleDbDataAdapter


        ' HDR=YES makes the first sheet row the column headers, so dt holds only the rows below
        ' it. IMEX=1 makes the ACE provider read mixed-type columns as text.
        strConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & txtRutaExcel.Text & ";Extended Properties='Excel 8.0;HDR=YES;IMEX=1'"

        If cmbHojasExcel.Text.ToString = "" Then
            MessageBox.Show("Debe seleccionar una hoja")
            Exit Sub
        End If

        ' ACE addresses a worksheet as "Name$". The brackets let sheet names with spaces through.
        da = New System.Data.OleDb.OleDbDataAdapter("SELECT * FROM [" & cmbHojasExcel.Text & "$]", strConnectionString)
        da.Fill(dt)

        Dim daMedidas As New DataTable
        daMedidas.Columns.Add("Empresa", Type.GetType("System.Int16"))
        daMedidas.Columns.Add("Cliente", Type.GetType("System.String"))
        daMedidas.Columns.Add("NumSerie", Type.GetType("System.String"))
        daMedidas.Columns.Add("FechaMed", Type.GetType("System.DateTime"))
        daMedidas.Columns.Add("PeriodoMedida", Type.GetType("System.Int16"))
        daMedidas.Columns.Add("Activa", Type.GetType("System.Int32"))
        daMedidas.Columns.Add("ActivaS", Type.GetType("System.Int32"))
        daMedidas.Columns.Add("ReActiva1", Type.GetType("System.Int32"))
        daMedidas.Columns.Add("ReActiva2", Type.GetType("System.Int32"))
        daMedidas.Columns.Add("ReActiva3", Type.GetType("System.Int32"))
        daMedidas.Columns.Add("ReActiva4", Type.GetType("System.Int32"))
        daMedidas.Columns.Add("EPOCA", Type.GetType("System.Int32"))


        Dim auxFechaMed As Date = "01/01/1999"
        Dim pedido_Ant As Integer = -1

        For i As Integer = 0 To dt.Rows.Count - 1

            If i = dt.Rows.Count - 1 Then

            End If

            ' Rows whose second column is empty or not a date are skipped. Columns 3 to 9 carry
            ' the readings and column 2 is not read.
            If dt.Rows(i).Item(1) Is DBNull.Value OrElse Not IsDate(dt.Rows(i).Item(1)) Then Continue For

            ' Column 0 holds the Id_Pm. A -1 result leaves the sub before any database write,
            ' because inserts only start after this loop has read every row. So one unmatched
            ' Id_Pm cancels the whole import.
            Dim cliente As Integer = DameCliente(CInt(dt.Rows(i).Item(0)))
            If cliente = -1 Then
                Exit Sub
            End If

            Dim drdaMed = daMedidas.NewRow
            drdaMed("Empresa") = CodigoEmpresa
            drdaMed("Cliente") = cliente

            drdaMed("NumSerie") = DameContador(CInt(dt.Rows(i).Item(0)))
            drdaMed("Fechamed") = dt.Rows(i).Item(1)
            ' This must equal the 60 passed to @PERIODOMEDIDA in both SQL commands, or the
            ' existence check and the insert will disagree.
            drdaMed("PeriodoMedida") = 60
            drdaMed("Activa") = dt.Rows(i).Item(3)
            drdaMed("ActivaS") = dt.Rows(i).Item(4)
            drdaMed("ReActiva1") = dt.Rows(i).Item(5)
            drdaMed("ReActiva2") = dt.Rows(i).Item(6)
            drdaMed("ReActiva3") = dt.Rows(i).Item(7)
            drdaMed("ReActiva4") = dt.Rows(i).Item(8)
            drdaMed("EPOCA") = dt.Rows(i).Item(9)
            daMedidas.Rows.Add(drdaMed)
        Next i

        Cursor.Current = Cursors.WaitCursor

        ' Value runs from 1 to Maximum. With no valid rows the loop below does not run and the bar
        ' stays at 0.
        Barra.Maximum = daMedidas.Rows.Count
        Barra.Value = 0

        Dim existe As Boolean = True
        ' A reading counts as already stored by company, customer, period, measurement date,
        ' TELEMEDIDA and EPOCA. NumSerie is not part of the key, so a row with a different serial
        ' but the same key is skipped. The check runs before each insert, so a repeated row later
        ' in the same sheet finds the earlier one and is not inserted twice.
        Dim comandoExisteMedida As New SqlCommand("SELECT COUNT(*) FROM " + tabla + " WHERE EMPRESA=@EMPRESA AND CLIENTE=@CLIENTE AND PERIODOMEDIDA=@PERIODOMEDIDA AND FECHAMED=@FECHAMED AND TELEMEDIDA=@TELEMEDIDA AND EPOCA=@EPOCA", dbTM)
        comandoExisteMedida.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        comandoExisteMedida.Parameters.Add("@PERIODOMEDIDA", SqlDbType.Int).Value = 60
        comandoExisteMedida.Parameters.Add("@TELEMEDIDA", SqlDbType.NVarChar).Value = "TM"
        comandoExisteMedida.Parameters.Add("@EPOCA", SqlDbType.NVarChar)
        comandoExisteMedida.Parameters.Add("@FECHAMED", SqlDbType.DateTime)
        comandoExisteMedida.Parameters.Add("@CLIENTE", SqlDbType.NVarChar)

        Dim comMedidas As New SqlCommand("INSERT INTO " + tabla + " (EMPRESA,FECHA, CLIENTE, NUMSERIE, PERIODOMEDIDA, FECHAMED, ACTIVAEINC, ACTIVASINC, REACTIVA1INC, REACTIVA2INC, REACTIVA3INC, REACTIVA4INC, FLAGS, TELEMEDIDA, EPOCA) VALUES (@EMPRESA, @FECHA, @CLIENTE, @NUMSERIE, @PERIODOMEDIDA, @FECHAMED, @ACTIVAEINC, @ACTIVASINC, @REACTIVA1INC, @REACTIVA2INC, @REACTIVA3INC, @REACTIVA4INC, @FLAGS, @TELEMEDIDA, @EPOCA) ", dbTM)

        comMedidas.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        comMedidas.Parameters.Add("@TELEMEDIDA", SqlDbType.NVarChar).Value = "TM"
        comMedidas.Parameters.Add("@PERIODOMEDIDA", SqlDbType.Int).Value = 60

        comMedidas.Parameters.Add("@FLAGS", SqlDbType.Int).Value = 0
        ' This is set once, so every row of one import gets the same FECHA.
        comMedidas.Parameters.Add("@FECHA", SqlDbType.DateTime).Value = Now
        comMedidas.Parameters.Add("@EPOCA", SqlDbType.NVarChar)
        comMedidas.Parameters.Add("@ACTIVAEINC", SqlDbType.Int)
        comMedidas.Parameters.Add("@ACTIVASINC", SqlDbType.Int)
        comMedidas.Parameters.Add("@REACTIVA1INC", SqlDbType.Int)
        comMedidas.Parameters.Add("@REACTIVA2INC", SqlDbType.Int)
        comMedidas.Parameters.Add("@REACTIVA3INC", SqlDbType.Int)
        comMedidas.Parameters.Add("@REACTIVA4INC", SqlDbType.Int)

        comMedidas.Parameters.Add("@FECHAMED", SqlDbType.DateTime)
        comMedidas.Parameters.Add("@CLIENTE", SqlDbType.NVarChar)

        comMedidas.Parameters.Add("@NUMSERIE", SqlDbType.NVarChar)

        For row As Integer = 0 To daMedidas.Rows.Count - 1
            ' The loop runs on the UI thread, so Refresh is needed to repaint the bar between
            ' rows.
            Barra.Value = row + 1
            Barra.Refresh()

            comandoExisteMedida.Parameters("@FECHAMED").Value = Date.Parse(daMedidas.Rows(row)("FECHAMED"))
            comandoExisteMedida.Parameters("@EPOCA").Value = daMedidas.Rows(row)("EPOCA")
            comandoExisteMedida.Parameters("@CLIENTE").Value = Integer.Parse(daMedidas.Rows(row)("CLIENTE"))
            ' The connection is opened on demand and left open afterwards.
            If dbTM.State <> ConnectionState.Open Then dbTM.Open()
            If comandoExisteMedida.ExecuteScalar = 0 Then
                comMedidas.Parameters("@ACTIVAEINC").Value = daMedidas.Rows(row)("ACTIVA")
                comMedidas.Parameters("@ACTIVASINC").Value = daMedidas.Rows(row)("ACTIVAS")
                comMedidas.Parameters("@REACTIVA1INC").Value = daMedidas.Rows(row)("REACTIVA1")
                comMedidas.Parameters("@REACTIVA2INC").Value = daMedidas.Rows(row)("REACTIVA2")
                comMedidas.Parameters("@REACTIVA3INC").Value = daMedidas.Rows(row)("REACTIVA3")
                comMedidas.Parameters("@REACTIVA4INC").Value = daMedidas.Rows(row)("REACTIVA4")
                comMedidas.Parameters("@FECHAMED").Value = daMedidas.Rows(row)("FECHAMED")
                comMedidas.Parameters("@CLIENTE").Value = daMedidas.Rows(row)("CLIENTE")
                comMedidas.Parameters("@NUMSERIE").Value = daMedidas.Rows(row)("NUMSERIE").ToString
                comMedidas.Parameters("@EPOCA").Value = daMedidas.Rows(row)("EPOCA")
                If dbTM.State <> ConnectionState.Open Then dbTM.Open()
                comMedidas.ExecuteNonQuery()
            End If

        Next

        dt = Nothing

        daMedidas = Nothing

        Cursor.Current = Cursors.Arrow

        MessageBox.Show(" Proceso completado.", "Welnerio")


        Exit Sub
L0:
        ' Errors 3704 and 3265 are ignored and execution goes on at the next statement. Any error
        ' not handled below is shown and then also resumed, so the loop continues with the next
        ' step.
        If Err.Number = 3704 Or Err.Number = 3265 Then Resume Next
        If Err.Number = 3274 Then
            Cursor.Current = Cursors.Arrow
            MessageBox.Show(" El fichero que ha seleccionado no es de excel", "Welnerio")
            Exit Sub
        Else
            Cursor.Current = Cursors.Arrow
            If Err.Number = 3125 Then
                MessageBox.Show(" Compruebe que el nombre de la hoja de excel es el correcto")
                Exit Sub
            End If
            MessageBox.Show(Err.Description, "Welnerio")
            Resume Next
        End If


    End Sub


    ''' <summary>
    ''' Returns the CodAbonado for the Id_Pm. When CodAbonado is NULL the Id_Pm itself is returned,
    ''' and an empty code becomes "-1". With no matching row a message is shown and -1 is returned,
    ''' which the caller uses to stop the import.
    ''' </summary>
    Private Function DameCliente(ByVal id_PM As Integer) As String
        DameCliente = ""
        Try
            Dim strsql As String = "select isnull(CodAbonado,@ID_PM) as Cliente from Abonados where Id_Pm=@ID_PM"

            Dim dt As New DataTable
            Using cmd As New Data.SqlClient.SqlCommand(strsql, db)
                cmd.Parameters.Add("@ID_PM", SqlDbType.Int).Value = id_PM
                Dim adaptador As New SqlClient.SqlDataAdapter(cmd)
                ' 0 makes the command wait with no time limit.
                cmd.CommandTimeout = 0
                adaptador.Fill(dt)
                If dt.Rows.Count > 0 Then
                    DameCliente = IIf(dt.Rows(0)("Cliente").ToString = "", "-1", dt.Rows(0)("Cliente"))
                Else
                    MessageBox.Show("El ID_PM " & id_PM & " no tiene Cliente asignado, revise la ficha del contrato.", "Welnerio")
                    Return -1
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show(Err.Description, "Welnerio")
        End Try

    End Function


    ''' <summary>
    ''' Returns the meter serial number for the Id_Pm, or the Id_Pm when NumeroSerie is NULL. With
    ''' no row it returns "" after the message, and the import goes on with an empty serial. The
    ''' first returned row is used, and with no ORDER BY the choice among several meters is not
    ''' fixed.
    ''' </summary>
    Private Function DameContador(ByVal id_PM As Integer) As String
        DameContador = ""
        Try

            Dim strsql As String = "select isnull(NumeroSerie,@ID_PM) as NumeroSerie FROM CONTADORES c left join abonados a on c.ABONADO = a.codabonado  WHERE Id_Pm=@ID_PM"

            Dim dt As New DataTable
            Using cmd As New Data.SqlClient.SqlCommand(strsql, db)
                cmd.Parameters.Add("@ID_PM", SqlDbType.Int).Value = id_PM
                Dim adaptador As New SqlClient.SqlDataAdapter(cmd)
                cmd.CommandTimeout = 0
                adaptador.Fill(dt)
                If dt.Rows.Count > 0 Then
                    DameContador = IIf(dt.Rows(0)("NumeroSerie").ToString = "", -1, dt.Rows(0)("NumeroSerie"))
                Else
                    MessageBox.Show("El ID_PM " & id_PM & " no tiene Contador asignado, revise la ficha del contrato.", "Welnerio")
                    Return ""
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show(Err.Description, "Welnerio")
        End Try

    End Function

End Class

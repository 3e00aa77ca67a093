' Runs a one-off data conversion on two tables through the shared connection `Datos.db`. First,
' every null in the selected receipt and toll-invoice rows is replaced with a default. Next, each
' toll-invoice power and energy text column, written as "quantity*price&amount", is split into
' three numeric columns. Last, the tariff codes on the receipt rows are renamed with fixed UPDATE
' statements. None of these steps runs inside a transaction, so if one of them fails, the work
' already saved stays in the database.
Imports System.Data.SqlClient
Public Class frmApañaMadrid

    ''' <summary>
    ''' Closes the form and shows any error from closing in a message box instead of letting it
    ''' escape.
    ''' </summary>
    Private Sub Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salir.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Does all the work on the UI thread, so the label and progress bar are repainted by hand with
    ''' Refresh inside each loop. Any exception after the confirmation goes up to the caller
    ''' unhandled.
    ''' </summary>
    Private Sub btnProceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProceso.Click
        If MessageBox.Show("¿Desea realizar el proceso?", "Welnerio", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            ' Only company 1 and reading year 2013 are processed. The renaming statements below
            ' filter on both the year and the company.
            Dim mdm As New SqlClient.SqlCommand("SELECT * from RECIBOGRAFICO WHERE EMPRESA=1 AND AÑOLECTURA=2013 and BIMLECTURA <> 0", Datos.db)
            Dim da As New SqlClient.SqlDataAdapter(mdm)
            Dim dt As New DataTable
            ' The command builder writes the UPDATE from the SELECT's schema. GetUpdateCommand
            ' throws if the query returns no primary key or unique column.
            Dim sb As New SqlClient.SqlCommandBuilder(da)
            da.UpdateCommand = sb.GetUpdateCommand()
            lblEstado.Text = "Cargando Datos de Recibo Gráfico"
            lblEstado.Refresh()
            da.Fill(dt)
            ' The bar's Maximum equals the row count and Value runs from 1 to that count, so it
            ' never goes past its range. With zero rows, the loop does not run.
            pbr.Maximum = dt.Rows.Count
            For i As Integer = 0 To dt.Rows.Count - 1
                lblEstado.Text = "Procesando Registro " & (i + 1) & " de " & dt.Rows.Count
                lblEstado.Refresh()
                pbr.Value = i + 1
                pbr.Refresh()
                For j As Integer = 0 To dt.Columns.Count - 1
                    If dt.Rows(i).Item(j) Is DBNull.Value Then
                        ' The column's runtime type decides the default: strings get "", DateTime
                        ' columns are left null on purpose (the empty Case), and every other type
                        ' gets 0.
                        Select Case dt.Columns(j).DataType
                            Case Type.GetType("System.String")
                                dt.Rows(i).Item(j) = ""
                            Case Type.GetType("System.DateTime")
                            Case Else
                                dt.Rows(i).Item(j) = 0
                        End Select
                    End If
                Next
            Next
            lblEstado.Text = "Guardando Datos de Recibo Gráfico"
            lblEstado.Refresh()
            ' Sends only the rows that were changed, that is, those that had at least one null.
            ' Rows that were already complete stay Unchanged and are skipped.
            da.Update(dt)
            Dim mdm1 As New SqlClient.SqlCommand("SELECT * FROM FACTURAPEAJE WHERE EMPRESA=1 AND AÑO=2013 AND MES <> 0", Datos.db)
            Dim da1 As New SqlClient.SqlDataAdapter(mdm1)
            Dim dt1 As New DataTable
            Dim sb1 As New SqlClient.SqlCommandBuilder(da1)
            da1.UpdateCommand = sb1.GetUpdateCommand()
            lblEstado.Text = "Cargando Datos de Factura Peaje"
            lblEstado.Refresh()
            da1.Fill(dt1)
            pbr.Maximum = dt1.Rows.Count
            For i As Integer = 0 To dt1.Rows.Count - 1
                lblEstado.Text = "Procesando Registro " & (i + 1) & " de " & dt1.Rows.Count
                lblEstado.Refresh()
                pbr.Value = i + 1
                pbr.Refresh()
                For j As Integer = 0 To dt1.Columns.Count - 1
                    If dt1.Rows(i).Item(j) Is DBNull.Value Then
                        Select Case dt1.Columns(j).DataType
                            Case Type.GetType("System.String")
                                dt1.Rows(i).Item(j) = ""
                            Case Type.GetType("System.DateTime")
                            Case Else
                                dt1.Rows(i).Item(j) = 0
                        End Select
                    End If
                Next
            Next
            lblEstado.Text = "Guardando Datos de Factura Peaje"
            lblEstado.Refresh()
            ' After this Update the rows are accepted, so their state goes back to Unchanged.
            ' Because of that, the second Update further down sends only the rows changed by the
            ' text parsing.
            da1.Update(dt1)

            For i As Integer = 0 To dt1.Rows.Count - 1
                ' Handles periods 1 to 6 for each row, reading the columns TextoPotP1..6 and
                ' TextoEnerP1..6 and writing their parsed columns with the same number at the end.
                For j As Integer = 1 To 6
                    ' Nulls were turned into "" in the earlier pass, so an empty text here means
                    ' that period has no data, and its target columns are left as they are.
                    If dt1.Rows(i).Item("TextoPotP" & j).ToString <> "" Then
                        Dim textoPot As String = dt1.Rows(i).Item("TextoPotP" & j).ToString
                        Dim potFact As Double = 0
                        Dim precioPot As Double = 0
                        Dim impPot As Double = 0
                        Dim posExcl As Integer = 0
                        ' Example: "10*2&20" gives pos1=2 and pos=4. Then Substring(0,2)="10",
                        ' Substring(3,1)="2" and Substring(5)="20". Parsing uses the invariant
                        ' culture, so the decimal separator must be a dot.
                        Dim pos As Integer = textoPot.IndexOf("&")
                        Dim pos1 As Integer = textoPot.IndexOf("*")
                        ' Each of the three fields has its own Try. If a Substring or Parse fails,
                        ' only that field stays 0 and the other two are still written.
                        Try
                            potFact = Double.Parse(textoPot.Substring(0, pos1).Trim, System.Globalization.CultureInfo.InvariantCulture)
                        Catch ex As Exception

                        End Try
                        Try
                            precioPot = Double.Parse(textoPot.Substring(pos1 + 1, pos - pos1 - 1).Trim, System.Globalization.CultureInfo.InvariantCulture)
                        Catch ex As Exception

                        End Try
                        Try
                            impPot = Double.Parse(textoPot.Substring(pos + 1).Trim, System.Globalization.CultureInfo.InvariantCulture)
                        Catch ex As Exception

                        End Try
                        dt1.Rows(i).Item("PotFactP" & j) = potFact
                        dt1.Rows(i).Item("PrecioPotP" & j) = precioPot
                        dt1.Rows(i).Item("ImportePotP" & j) = impPot
                    End If
                    If dt1.Rows(i).Item("TextoEnerP" & j).ToString <> "" Then
                        Dim textoEner As String = dt1.Rows(i).Item("TextoEnerP" & j).ToString
                        Dim totEner As Integer = 0
                        Dim precioEner As Double = 0
                        Dim importeEner As Double = 0
                        Dim pos As Integer = textoEner.IndexOf("&")
                        Dim pos1 As Integer = textoEner.IndexOf("*")
                        Try
                            ' CInt rounds the parsed value half-to-even, so "2.5" is stored as 2,
                            ' "3.5" as 4, and "2.4" as 2.
                            totEner = CInt(Double.Parse(textoEner.Substring(0, pos1).Trim, System.Globalization.CultureInfo.InvariantCulture))
                        Catch ex As Exception

                        End Try
                        Try
                            precioEner = Double.Parse(textoEner.Substring(pos1 + 1, pos - pos1 - 1).Trim, System.Globalization.CultureInfo.InvariantCulture)
                        Catch ex As Exception

                        End Try
                        Try
                            importeEner = Double.Parse(textoEner.Substring(pos + 1).Trim, System.Globalization.CultureInfo.InvariantCulture)
                        Catch ex As Exception

                        End Try
                        dt1.Rows(i).Item("TotConsumoP" & j) = totEner
                        dt1.Rows(i).Item("PrecioEnerP" & j) = precioEner
                        dt1.Rows(i).Item("ImporteEnerP" & j) = importeEner
                    End If
                Next
            Next
            ' Saves the split quantity, price and amount columns. This works because the first
            ' Update left the other rows Unchanged.
            da1.Update(dt1)

            Dim com As New SqlClient.SqlCommand
            com.Connection = Datos.db
            ' ExecuteNonQuery needs an open connection. Fill and Update open and close a closed
            ' connection by themselves, so the connection may be closed at this point.
            If Datos.db.State <> ConnectionState.Open Then
                Datos.db.Open()
            End If
            Dim sql As String = ""

            ' Each statement matches one exact old code, and no new name equals any old code. So
            ' the order of the statements does not change the result, and running them again does
            ' nothing. The codes C1 to C11 and P1 to P11 map in pairs to the same new names; C10
            ' and P10 have no statement, so those rows are left as they are.
            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='2.0A'   WHERE NOMBRETARIFA='C1'  AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='2.0DHA' WHERE NOMBRETARIFA='C2'  AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='2.1A'   WHERE NOMBRETARIFA='C3'  AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='2.1DHA' WHERE NOMBRETARIFA='C4'  AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            ' C5, C6 and C7 (and P5, P6, P7 below) all become the same name, so after this step
            ' the old codes can no longer be told apart.
            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='3.0A'   WHERE NOMBRETARIFA='C5'  AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='3.0A'   WHERE NOMBRETARIFA='C6'  AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='3.0A'   WHERE NOMBRETARIFA='C7'  AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='2.0DHA' WHERE NOMBRETARIFA='C8'  AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='2.1DHS' WHERE NOMBRETARIFA='C9'  AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='2.0A'   WHERE NOMBRETARIFA='C11' AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='2.0A'   WHERE NOMBRETARIFA='P1'  AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='2.0DHA' WHERE NOMBRETARIFA='P2'  AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='2.1A'   WHERE NOMBRETARIFA='P3'  AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='2.1DHA' WHERE NOMBRETARIFA='P4'  AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='3.0A'   WHERE NOMBRETARIFA='P5'  AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='3.0A'   WHERE NOMBRETARIFA='P6'  AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='3.0A'   WHERE NOMBRETARIFA='P7'  AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='2.0DHA' WHERE NOMBRETARIFA='P8'  AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='2.1DHS' WHERE NOMBRETARIFA='P9'  AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            sql = "UPDATE RECIBOGRAFICO SET NOMBRETARIFA='2.0A'   WHERE NOMBRETARIFA='P11' AND AÑOLECTURA=2013 AND BIMLECTURA > 0 AND EMPRESA=1"
            com.CommandText = sql
            com.ExecuteNonQuery()

            ' Appears only if every load, save and rename above finished without an exception.
            MessageBox.Show("Proceso Completado", "Welnerio")
        End If

    End Sub
End Class

' Imports a list of CUPS codes from a text or Excel file and, for each code that matches a
' subscriber of the current company, sets SituacionTG to 1 on that subscriber's meters. The user
' picks a file in the open dialog, and confirming it fills txtRuta. The import button copies that
' path into the shared Fichero field and starts a background worker chosen by the file extension.
' The worker's DoWork calls the matching import routine. Its RunWorkerCompleted handler then
' re-enables the buttons, hides the loading panel and reports either the error or completion.
Option Strict Off
Option Explicit On
Imports System
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports CrystalDecisions.CrystalReports.Engine
Imports System.IO
Imports System.Data.OleDb

Public Class frmImportarInventarioManual
    ''' <summary>
    ''' Path of the file to import, written on the UI thread and read inside DoWork, so it must be
    ''' set before RunWorkerAsync is called.
    ''' </summary>
    Dim Fichero As String = ""


    Private Sub btnExaminar_Click(sender As Object, e As EventArgs) Handles btnExaminar.Click
        Try

            ' Both are cleared first, so a cancelled dialog leaves the path box empty and the
            ' import button then shows the missing-file message.
            txtRuta.Text = ""
            ofdExaminar.FileName = ""
            ofdExaminar.ShowDialog()

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Welnerio")

        End Try


    End Sub

    Private Sub ofdExaminar_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ofdExaminar.FileOk
        Try

            ' FileOk fires only when the user confirms a file, so a cancelled dialog never reaches
            ' this line.
            txtRuta.Text = ofdExaminar.FileName

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    Private Sub btnImportar_Click(sender As Object, e As EventArgs) Handles btnImportar.Click

        Fichero = ""
        ' The handlers are bound with Handles clauses, so assigning a new worker to these fields
        ' moves DoWork and RunWorkerCompleted onto the new object.
        BGImportarFicheroExel = New System.ComponentModel.BackgroundWorker
        BGImportarFicheroTexto = New System.ComponentModel.BackgroundWorker

        Try

            ' The buttons stay disabled and the panel visible until a RunWorkerCompleted handler
            ' restores them, so every branch below that starts no worker restores them itself.
            btnExaminar.Enabled = False
            btnImportar.Enabled = False

            pnlCargando.Visible = True


            If Not IsNothing(txtRuta.Text) AndAlso txtRuta.Text <> String.Empty Then

                Fichero = txtRuta.Text

                ' The extension is lower-cased before comparing, so "datos.TXT" gives ".txt" and
                ' takes the text path, while ".xlsx" and ".xls" take the Excel path.
                If Path.GetExtension(Fichero).ToLower = ".txt" Then


                    If BGImportarFicheroTexto IsNot Nothing Then
                        If (BGImportarFicheroTexto.IsBusy <> True) Then

                        Else
                            Return
                        End If


                    End If

                    BGImportarFicheroTexto = New System.ComponentModel.BackgroundWorker

                    BGImportarFicheroTexto.RunWorkerAsync()


                ElseIf Path.GetExtension(Fichero).ToLower = ".xlsx" OrElse Path.GetExtension(Fichero).ToLower = ".xls" Then

                    If BGImportarFicheroExel IsNot Nothing Then
                        If (BGImportarFicheroExel.IsBusy <> True) Then

                        Else
                            Return
                        End If


                    End If

                    BGImportarFicheroExel = New System.ComponentModel.BackgroundWorker

                    BGImportarFicheroExel.RunWorkerAsync()


                Else
                    ' Any other extension restores the controls without showing a message.
                    btnExaminar.Enabled = True
                    btnImportar.Enabled = True
                    pnlCargando.Visible = False
                End If


            Else
                btnExaminar.Enabled = True
                btnImportar.Enabled = True
                pnlCargando.Visible = False
                MessageBox.Show("Debe introducir un fichero.", "Welnerio")
                Return

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")

        End Try
    End Sub

    Private Sub ImportarFicherosTexto(File As String)
        Try

            ' The connection is opened only when it reports Closed, and this routine leaves it
            ' open afterwards.
            If db.State() = ConnectionState.Closed Then db.Open()

            'Fichero de texto
            Using Archivo As StreamReader = New StreamReader(File)
            Dim Linea As String = String.Empty
            Dim Cups As String
            Dim codabonado As Integer

            Do
                Linea = Archivo.ReadLine
                ' ReadLine returns Nothing at end of file, and this check is the actual exit from
                ' the loop.
                If Linea Is Nothing Then Exit Do
                Cups = Linea

                ' Codes are cut to 20 characters to match left(cups,20) in the query, so a
                ' 22-character line is compared by its first 20 characters. Shorter lines are used
                ' whole, including any spaces.
                If Cups.Length > 20 Then
                    Cups = Cups.Substring(0, 20)
                End If


                Dim cmdabonado As SqlCommand = New SqlCommand("Select codabonado from Abonados where Empresa = @empresa and left(cups,20) = @cups", db)
                cmdabonado.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmdabonado.Parameters.Add("@cups", SqlDbType.NVarChar).Value = Cups
                Dim resultado As Object = cmdabonado.ExecuteScalar()
                ' A code with no subscriber in this company is skipped. If several subscribers
                ' match, ExecuteScalar returns only the first row's value.
                If resultado Is Nothing OrElse IsDBNull(resultado) Then Continue Do
                codabonado = resultado


                ' Marks every meter whose Abonado is this subscriber, and a timeout of 0 lets the
                ' update run without a time limit.
                Dim cmd As SqlCommand = New SqlCommand("Update Contadores set SituacionTG = 1 where Abonado = @abonado", db)
                cmd.Parameters.Add("@abonado", SqlDbType.Int).Value = codabonado
                cmd.CommandTimeout = 0
                cmd.ExecuteNonQuery()


            Loop While Not Linea Is Nothing
            End Using


        Catch ex As Exception
            ' Rethrowing lets the exception leave the worker, which passes it to
            ' RunWorkerCompleted as e.Error.
            Throw
        End Try


    End Sub
    Private Sub ImportarFicherosExcel(File As String)

        Try

            If db.State() = ConnectionState.Closed Then db.Open()

            'Fichero Excel
            Dim Del As New DataTable
            ' With HDR=NO the first sheet row comes back as data, and IMEX=1 reads mixed columns
            ' as text. The workbook must contain a sheet named Hoja1, or Fill throws.
            Dim conStr As [String] = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & File & ";Extended Properties='Excel 8.0;HDR=NO;IMEX=1'"
            Dim hoja As [String] = "Hoja1"
            Dim myCommand As New OleDbDataAdapter("SELECT * FROM [" & hoja & "$]", conStr)
            Dim Dt As New DataTable
            myCommand.Fill(Dt)
            myCommand.Dispose()
            Dim Cups As String
            Dim codabonado As Integer

            For Each Row In Dt.Rows

                ' A header row is skipped only when its first cell is exactly "CUPS"
                ' (case-sensitive), and only column 0 is read. An empty cell becomes "" and is
                ' still looked up.
                If Row(0).ToString <> "CUPS" Then

                    Cups = Row(0).ToString
                    If Cups.Length > 20 Then
                        Cups = Cups.Substring(0, 20)
                    End If


                    Dim cmdabonado As SqlCommand = New SqlCommand("Select codabonado from Abonados where Empresa = @empresa and left(cups,20) = @cups", db)
                    cmdabonado.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmdabonado.Parameters.Add("@cups", SqlDbType.NVarChar).Value = Cups
                    Dim resultado As Object = cmdabonado.ExecuteScalar()
                    If resultado Is Nothing OrElse IsDBNull(resultado) Then Continue For
                    codabonado = resultado


                    Dim cmd As SqlCommand = New SqlCommand("Update Contadores set SituacionTG = 1 where Abonado = @abonado", db)
                    cmd.Parameters.Add("@abonado", SqlDbType.Int).Value = codabonado
                    cmd.CommandTimeout = 0
                    cmd.ExecuteNonQuery()


                End If

            Next

        Catch ex As Exception
            Throw
        End Try


    End Sub

    Private Sub BGImportarFicheroExel_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGImportarFicheroExel.DoWork
        Try

            ' Runs on the worker's thread, and an exception here ends the work and reaches
            ' RunWorkerCompleted as e.Error.
            ImportarFicherosExcel(Fichero)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub BGImportarFicheroTexto_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGImportarFicheroTexto.DoWork
        Try

            ImportarFicherosTexto(Fichero)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub BGImportarFicheroExel_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGImportarFicheroExel.RunWorkerCompleted
        Try
            ' The controls are restored before the message, so they are re-enabled whether the
            ' import failed or finished.
            btnExaminar.Enabled = True
            btnImportar.Enabled = True
            pnlCargando.Visible = False
            If e.Error IsNot Nothing Then
                MessageBox.Show(e.Error.Message, "Welnerio")
            Else
                MessageBox.Show("Importación finalizada.", "Welnerio")
            End If

        Catch ex As Exception
            Throw
        End Try


    End Sub


    Private Sub BGImportarFicheroTexto_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGImportarFicheroTexto.RunWorkerCompleted
        Try
            ' Same handling as the Excel worker, for the text-file worker.
            btnExaminar.Enabled = True
            btnImportar.Enabled = True
            pnlCargando.Visible = False
            If e.Error IsNot Nothing Then
                MessageBox.Show(e.Error.Message, "Welnerio")
            Else
                MessageBox.Show("Importación finalizada.", "Welnerio")
            End If
        Catch ex As Exception
            Throw
        End Try


    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Try

            Me.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "WelneRio")
        End Try
    End Sub
End Class

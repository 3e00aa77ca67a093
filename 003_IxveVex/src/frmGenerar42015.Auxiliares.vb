' Builds a classification code string from power, installation type and voltage, and wires the
' panels and background workers that generate each selected form, plus a check and an Excel import
' for the MunicipiosINE table. The fecha-alta panel is handled first. For Formulario "1" and "1_1"
' it then opens the quality-zone panel, whose button starts the workers. The chosen values are
' stored in the shared fields zonaCalidad and fechaAlta, which the Formulario routines run by the
' workers can read. The SQL work uses the shared connection db.
Imports IxveVex.Datos
Imports System.Math
Imports ClosedXML
Imports ClosedXML.Excel

Partial Public Class frmGenerar42015
    Inherits System.Windows.Forms.Form

#Region "Funciones Auxiliares"

    ''' <summary>
    ''' Returns "I2245" followed by an installation digit, a voltage letter and a power letter.
    ''' Unknown inputs fall back to default letters rather than failing.
    ''' </summary>
    Private Function getCINIFrm11(ByVal potencia As String, ByVal tipoInstalacion As String, ByVal tension As String) As String
        ' Any runtime error shows its description and Resume Next continues after the failing
        ' statement, so a code is still returned using whatever defaults the variables hold.
        On Error GoTo L0
        Dim tis As String = ""
        Dim tensions As String = ""
        Dim potencias As String = ""

        ' Codes other than I, C, L, S and M, including an empty string, get digit 2, the same as
        ' "C".
        If tipoInstalacion = "I" Then
            tis = 1
        ElseIf tipoInstalacion = "C" Then
            tis = 2
        ElseIf tipoInstalacion = "L" Then
            tis = 3
        ElseIf tipoInstalacion = "S" Then
            tis = 4
        ElseIf tipoInstalacion = "M" Then
            tis = 9
        Else
            tis = 2
        End If

        Dim tensione As Double
        ' IsNumeric and Double.Parse both follow the current culture, so whether "6.6" or "6,6"
        ' parses depends on the machine's decimal separator.
        If IsNumeric(tension) And tension <> "" Then
            tensione = Double.Parse(tension)
        Else
            tensione = 0
        End If

        ' Only the exact values listed match. Anything else, such as 13, or 0 from an empty or
        ' non-numeric input, falls to "M", the same letter as 15.
        If tensione = 1 Then
            tensions = "C"
        ElseIf tensione = 3 Then
            tensions = "D"
        ElseIf tensione = 5 Then
            tensions = "E"
        ElseIf tensione = 5.5 Then
            tensions = "F"
        ElseIf tensione = 6 Then
            tensions = "G"
        ElseIf tensione = 6.6 Then
            tensions = "H"
        ElseIf tensione = 10 Then
            tensions = "I"
        ElseIf tensione = 11 Then
            tensions = "J"
        ElseIf tensione = 12 Then
            tensions = "K"
        ElseIf tensione = 13.2 Then
            tensions = "L"
        ElseIf tensione = 15 Then
            tensions = "M"
        ElseIf tensione = 16 Then
            tensions = "N"
        ElseIf tensione = 20 Then
            tensions = "O"
        ElseIf tensione = 22 Then
            tensions = "P"
        ElseIf tensione = 24 Then
            tensions = "Q"
        ElseIf tensione = 25 Then
            tensions = "R"
        ElseIf tensione = 30 Then
            tensions = "S"
        ElseIf tensione = 33 Then
            tensions = "T"
        Else
            tensions = "M"
        End If

        Dim potenciae As Double
        ' There is no IsNumeric guard here, so a non-numeric power makes Double.Parse throw. The
        ' handler at L0 then resumes with potenciae still 0, giving "Z".
        If potencia <> "" Then
            potenciae = Double.Parse(potencia)
        Else
            potenciae = 0
        End If

        ' Each branch is a lower bound checked from the top down. For example 630 gives "I", 629.9
        ' gives "H", 15 gives "B", and 0 or any negative value gives "Z".
        If potenciae >= 1250 Then
            potencias = "K"
        ElseIf potenciae >= 1000 Then
            potencias = "J"
        ElseIf potenciae >= 630 Then
            potencias = "I"
        ElseIf potenciae >= 400 Then
            potencias = "H"
        ElseIf potenciae >= 250 Then
            potencias = "G"
        ElseIf potenciae >= 160 Then
            potencias = "F"
        ElseIf potenciae >= 100 Then
            potencias = "E"
        ElseIf potenciae >= 50 Then
            potencias = "D"
        ElseIf potenciae >= 25 Then
            potencias = "C"
        ElseIf potenciae >= 15 Then
            potencias = "B"
        ElseIf potenciae > 0 Then
            potencias = "A"
        Else
            potencias = "Z"
        End If

        ' Worked example: potencia "300", tipoInstalacion "C", tension "20" gives "I2245" & "2" &
        ' "O" & "G" = "I22452OG".
        getCINIFrm11 = "I2245" & tis & "" & tensions & "" & potencias
        Exit Function
L0:
        MsgBox(Err.Description)
        Resume Next
    End Function
#End Region

    ''' <summary>
    ''' Runs once the quality-zone panel is confirmed. It stores the zone, then starts a worker for
    ''' each form whose checkbox is ticked.
    ''' </summary>
    Private Sub btnContinuarZonaCalidad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinuarZonaCalidad.Click
        pnlZonaCalidad.Visible = False
        ' If no radio button is checked, zonaCalidad keeps its previous value.
        If rbU.Checked = True Then zonaCalidad = "U"
        If rbSU.Checked = True Then zonaCalidad = "SU"
        If rbRC.Checked = True Then zonaCalidad = "RC"
        If rbRD.Checked = True Then zonaCalidad = "RD"

        ' Generar Fichero
        If chkF1.Checked = True Then
            cargando1.Visible = True
            ' Assigning a new BackgroundWorker to the WithEvents field is what attaches the DoWork
            ' and RunWorkerCompleted handlers declared below. Several of these workers can run at
            ' the same time.
            bgf1 = New System.ComponentModel.BackgroundWorker
            bgf1.RunWorkerAsync()
        End If

        If chkF1_1.Checked = True Then
            cargando1_1.Visible = True
            bgf1_1 = New System.ComponentModel.BackgroundWorker
            bgf1_1.RunWorkerAsync()
        End If

        If chkF1bis.Checked = True Then
            cargando1bis.Visible = True
            bgf1bis = New System.ComponentModel.BackgroundWorker
            bgf1bis.RunWorkerAsync()
        End If

        If chkF11.Checked = True Then
            cargando11.Visible = True
            bgf11 = New System.ComponentModel.BackgroundWorker
            bgf11.RunWorkerAsync()
        End If

        If chkF20.Checked = True Then
            cargando20.Visible = True
            bgf20 = New System.ComponentModel.BackgroundWorker
            bgf20.RunWorkerAsync()
        End If

        If chkF26D.Checked = True Then
            cargando26D.Visible = True
            bgf26D = New System.ComponentModel.BackgroundWorker
            bgf26D.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' Records which date column choice the user made, then continues to the next step for the
    ''' current form.
    ''' </summary>
    Private Sub btnContinuarFechaAlta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinuarFechaAlta.Click
        pnlFechaAlta.Visible = False
        ' If neither option is checked, fechaAlta keeps its previous value.
        If RBFechaAltaComer.Checked = True Then fechaAlta = "fechaaltacomer"
        If RBFechaAlta.Checked = True Then fechaAlta = "fechaalta"

        ' Forms "1" and "1_1" need a quality zone, so generation is deferred to the quality-zone
        ' button. Form "20" starts immediately, and any other value starts the 1bis worker.
        If Formulario = "1" Then
            pnlZonaCalidad.Location = New Point(205, 77)
            pnlZonaCalidad.Visible = True
            pnlZonaCalidad.BringToFront()
        ElseIf Formulario = "20" Then
            cargando20.Visible = True
            bgf20 = New System.ComponentModel.BackgroundWorker
            bgf20.RunWorkerAsync()
        ElseIf Formulario = "1_1" Then
            pnlZonaCalidad.Location = New Point(205, 77)
            pnlZonaCalidad.Visible = True
            pnlZonaCalidad.BringToFront()
        Else
            cargando1bis.Visible = True
            bgf1bis = New System.ComponentModel.BackgroundWorker
            bgf1bis.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' DoWork handlers run on a thread-pool thread, so the Formulario routines execute off the UI
    ''' thread.
    ''' </summary>
    Private Sub bgf0_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgf0.DoWork
        Formulario0()
    End Sub

    Private Sub bgf1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgf1.DoWork
        Formulario1()
    End Sub

    Private Sub bgf1_1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgf1_1.DoWork
        Formulario1_1()
    End Sub

    Private Sub bgf1bis_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgf1bis.DoWork
        Formulario1bis()
    End Sub

    Private Sub bgf2B_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgf2B.DoWork
        Formulario2B()
    End Sub

    Private Sub bgf11_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgf11.DoWork
        Formulario11()
    End Sub

    Private Sub bgf12_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgf12.DoWork
        Formulario12()
    End Sub

    Private Sub bgf20_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgf20.DoWork
        Formulario20()
    End Sub

    Private Sub bgf26D_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgf26D.DoWork
        Formulario26D()
    End Sub

    ''' <summary>
    ''' Because the workers are started from UI event handlers, RunWorkerCompleted is raised back on
    ''' the UI thread, so hiding the loading indicator here touches the control from its own thread.
    ''' </summary>
    Private Sub bgf0_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgf0.RunWorkerCompleted
        cargando0.Visible = False
    End Sub

    Private Sub bgf1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgf1.RunWorkerCompleted
        cargando1.Visible = False
    End Sub

    Private Sub bgf1_1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgf1_1.RunWorkerCompleted
        cargando1_1.Visible = False
    End Sub

    Private Sub bgf1bis_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgf1bis.RunWorkerCompleted
        cargando1bis.Visible = False
    End Sub

    Private Sub bgf2B_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgf2B.RunWorkerCompleted
        cargando2B.Visible = False
    End Sub

    Private Sub bgf11_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgf11.RunWorkerCompleted
        cargando11.Visible = False
    End Sub

    Private Sub bgf12_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgf12.RunWorkerCompleted
        cargando12.Visible = False
    End Sub

    Private Sub bgf20_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgf20.RunWorkerCompleted
        cargando20.Visible = False
    End Sub

    Private Sub bgf26D_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgf26D.RunWorkerCompleted
        cargando26D.Visible = False
    End Sub

    ''' <summary>
    ''' Returns True only when the query yields at least one row. An empty table or any exception
    ''' returns False. Message boxes are shown only when mensajes is True.
    ''' </summary>
    Private Function comprobarTablaMunicipios(ByVal mensajes As Boolean) As Boolean
        ' The query only needs one row to tell whether the table has data, so it asks for the
        ' first row alone.
        Dim com As New SqlClient.SqlCommand("select top 1 Provincia from MunicipiosINE", db)
        Dim da As New SqlClient.SqlDataAdapter(com)
        Dim dt As New DataTable
        Try
            da.Fill(dt)
            If dt.Rows.Count = 0 Then
                If mensajes Then
                    MessageBox.Show("La tabla de municipios INE está vacia", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
                comprobarTablaMunicipios = False
                Exit Function
            Else
                comprobarTablaMunicipios = True
            End If
        Catch ex As Exception
            ' Every exception lands here, not only a missing table, yet the message always reports
            ' the table as missing.
            If mensajes Then
                MessageBox.Show("No existe la tabla de municipios INE", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
            comprobarTablaMunicipios = False
        End Try
    End Function

    ''' <summary>
    ''' Loads municipality rows from an Excel file into MunicipiosINE, replacing its contents.
    ''' </summary>
    Private Sub btnImportarMunicipios_Click(sender As Object, e As EventArgs) Handles btnImportarMunicipios.Click
        Try
            ' The workbook must sit in the folder returned by AppPath(True), under the exact name
            ' MunicipiosINE.xls.
            If Not System.IO.File.Exists(AppPath(True) & "MunicipiosINE.xls") Then
                MessageBox.Show("No se ha encontrado el archivo con los códigos de Municipios en la carpeta de la aplicación", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            Else

                Me.Cursor = Cursors.WaitCursor

                ' CREATE fails when the table already exists and that error is ignored. Create
                ' followed by the delete below therefore covers both an existing table and a missing one.
                Try
                    Dim sqlStr As String
                    sqlStr = "CREATE TABLE [dbo].[MunicipiosINE]([Provincia] [nvarchar](2) NULL,[Municipio] [nvarchar](3) NULL,[DC] [int] NULL,[Nombre] [nvarchar](80) NULL) ON [PRIMARY]"
                    Dim com As New SqlClient.SqlCommand(sqlStr, db)
                    com.ExecuteNonQuery()
                Catch ex As Exception

                End Try


                ' This fill gives dt the table's columns. Only rows added to dt afterwards are
                ' treated as new, so da.Update inserts exactly the imported rows.
                Dim com2 As New SqlClient.SqlCommand("select * from MunicipiosINE where Provincia = -1", db)
                Dim da As New SqlClient.SqlDataAdapter(com2)
                ' The command builder generates the INSERT command that da.Update uses for those
                ' added rows.
                Dim scb As New SqlClient.SqlCommandBuilder(da)
                Dim dt As New DataTable
                da.Fill(dt)
                Dim strHoja As String
                strHoja = "dic11"
                Dim dta As New DataTable
                Dim strConn As String
                ' Reads through the ACE OLEDB provider. HDR=NO makes the first sheet row data and
                ' columns are addressed by position; IMEX=1 reads mixed-type columns as text.
                strConn = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & AppPath(True) & "MunicipiosINE.xls;" & _
                                    "Extended Properties='Excel 8.0;HDR=NO;IMEX=1'"

                Dim da2 As New OleDb.OleDbDataAdapter("SELECT * FROM [" & strHoja & "$]", strConn)
                Dim dta2 As New DataTable
                da2.Fill(dta2)

                ' Only rows whose first cell is exactly "1" are imported. Any other row, such as a
                ' title row, is skipped.
                For Each row As Object In dta2.Rows
                    If row(0).ToString <> "1" Then
                        Continue For
                    End If
                    Dim drt As DataRow = dt.NewRow
                    drt("Provincia") = row(1).ToString
                    drt("Municipio") = row(2).ToString
                    ' DC is an int column, so the text must convert to a number. Otherwise the
                    ' assignment throws and the outer handler shows the error, before anything has
                    ' been deleted.
                    drt("DC") = row(3).ToString
                    drt("Nombre") = row(4).ToString
                    dt.Rows.Add(drt)
                Next

                Try
                    ' Clearing the table before the insert stops a re-import from duplicating rows. The error
                    ' is ignored so that a missing table does not stop the import.
                    Dim com As New SqlClient.SqlCommand("delete from MunicipiosINE", db)
                    ' The delete runs only after the whole sheet has been read and converted, so a
                    ' failed read leaves the existing table rows untouched.
                    com.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                ' Inserts every row added to dt, one INSERT per row, on the connection db.
                da.Update(dt)


                Me.Cursor = Cursors.Default
                MessageBox.Show("Proceso completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            ' The cursor is reset on the error path too, so a failed import does not leave the
            ' wait cursor showing.
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class

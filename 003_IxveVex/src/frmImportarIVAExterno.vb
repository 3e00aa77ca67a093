' Imports the rows of one Excel worksheet into the IVA_IMPORTES SQL table as VAT records marked
' either SO or RE. btnExplorar picks the workbook and fills the sheet list. btnGuardarExcel checks
' the inputs and then calls CapturaFicheroExcel. That method reads the sheet through OLE DB,
' builds one record per valid row and saves each record at once through a SqlDataAdapter.
' chkRespetar decides where the series and number come from: either the sheet itself, or txtSerie
' and a txtOrden counter that goes up with each new invoice.
Imports System.Data.SqlClient

Partial Public Class frmImportarIVAExterno
	Inherits System.Windows.Forms.Form
	
    Private Sub btnGuardarExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGuardarExcel.Click
		
        ' After showing the message, the handler resumes at the next statement, so a failing check
        ' does not end the sub.
        On Error GoTo ControlError
		
        If txtEjercicio.Text = "" Then
            MsgBox("Debe seleccionar un Ejercicio")
            txtEjercicio.Focus()
            Exit Sub
        End If
		
        If cmbHojasExcel.Text = "" Then
            MsgBox("Debe introducir el Nombre de la Hoja")
            cmbHojasExcel.Focus()
            Exit Sub
        End If

        ' The order number is needed only when numbering is not taken from the sheet, because it
        ' seeds the running invoice number in CapturaFicheroExcel.
        If chkRespetar.Checked = False Then
            If txtOrden.Text = "" Then
                MsgBox("Debe introducir un Nº de Orden")
                txtOrden.Focus()
                Exit Sub
            End If
        End If
		
        If txtRutaExcel.Text = "" Then
            MsgBox("Debe seleccionar un Fichero")
            txtRutaExcel.Focus()
            Exit Sub
        End If
		
        ' Dir returns an empty string when no file matches the path.
        If Dir(txtRutaExcel.Text) = "" Then
            MsgBox("No existe el Fichero")
            txtRutaExcel.Focus()
            Exit Sub
        End If
		
        ' CapturaFicheroExcel asks a second Yes/No question, so the user confirms twice before
        ' anything is written.
        If MsgBox("¿Desea Importar el Fichero?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		
        Barra.Value = 0
		
        Call CapturaFicheroExcel()
        Exit Sub

ControlError: 
        MsgBox(Err.Description)
        Resume Next
		
    End Sub
    ''' <summary>
    ''' Each worksheet row goes into ds and is saved right away. Values from the last row that had
    ''' an invoice reference in column 2 carry over to later rows whose column 2 is blank. That lets
    ''' several VAT lines share one invoice.
    ''' </summary>
    Private Sub CapturaFicheroExcel()

        On Error GoTo ControlError

        Dim librosExcel As New DataTable
        Dim ds As New DataTable
        Dim cmdCabeceras As SqlCommand
        Dim adCabeceras As SqlDataAdapter
        Dim da As OleDb.OleDbDataAdapter
        Dim cb As SqlClient.SqlCommandBuilder
        Dim aldocs As Boolean
        Dim co As String
        ' es, co, serie, fec, fer, dirf and nomf are set once before the loop and are not reset
        ' per row. A continuation row therefore reuses the header values of the invoice above it.
        Dim es As Long
        Dim fec As New Date
        Dim fer As New Date
        Dim serie As String
        Dim dirf As String
        Dim nomf As String
        Dim crear As Boolean

        If Trim(Me.txtRutaExcel.Text) = "" Then
            MessageBox.Show(" la ruta esta en blanco")
            Exit Sub
        End If

        If MessageBox.Show("¿Desea Importar los datos seleccionados?", "Welnerio", MessageBoxButtons.YesNo) = DialogResult.No Then Exit Sub

        ' Abrimos el libro Excel como si fuera una base de datos  
        Dim versionExcel As String = "Excel 8.0"
        ' Any path not ending in .xlsx, whatever its case, is opened with the older Excel 8.0
        ' format. HDR=YES makes the first sheet row the column headers, so librosExcel holds only
        ' data rows. IMEX=1 reads mixed-type columns as text.
        If LCase(Me.txtRutaExcel.Text).EndsWith(".xlsx") Then versionExcel = "Excel 12.0 Xml"
        Dim MyConnection As String = "Provider=Microsoft.ACE.OLEDB.12.0;" & "Data Source=" & Me.txtRutaExcel.Text & ";" & "Extended Properties='" & versionExcel & ";HDR=YES;IMEX=1'"
        ' Creamos un adaptador para la hoja de Excel a través de un comando  
        da = New OleDb.OleDbDataAdapter("SELECT * FROM [" & Me.cmbHojasExcel.Text & "$]", MyConnection)
        ' Llenamos la tabla con los datos  
        da.Fill(librosExcel)

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' The bar's maximum is the data row count and each pass sets i + 1, so the last row fills
        ' it. With an empty sheet the loop never runs.
        Me.Barra.Maximum = librosExcel.Rows.Count
        Me.Barra.Value = 0

        'cargamos las cabeceras

        cmdCabeceras = New SqlClient.SqlCommand("SELECT * FROM IVA_IMPORTES WHERE [i-empresa]=0", db)

        ' The query filters on [i-empresa]=0, so ds gets the table's column layout for NewRow
        ' along with any rows already stored under company 0.
        adCabeceras = New SqlDataAdapter(cmdCabeceras)

        cb = New SqlCommandBuilder(adCabeceras)

        ' The generated commands let adCabeceras.Update turn each row added to ds into an INSERT.
        adCabeceras.UpdateCommand = cb.GetUpdateCommand()
        adCabeceras.InsertCommand = cb.GetInsertCommand()
        adCabeceras.DeleteCommand = cb.GetDeleteCommand()

        adCabeceras.Fill(ds)

        aldocs = False
        serie = ""
        es = 0
        co = ""
        ' The date 01/01/1900 is the default used whenever a sheet date is missing or unreadable.
        fec = CDate("01/01/1900")
        fer = CDate("01/01/1900")
        dirf = ""
        nomf = ""
        crear = True

        ' Columns are read by position: 0 number, 1 series, 2 invoice reference, 3 invoice date, 4
        ' received date, 5 tax id, 6 name, 7 base, 8 percentage, 9 quota.
        For i = 0 To librosExcel.Rows.Count - 1

            Me.Barra.Value = CInt(i + 1)
            Me.Barra.Refresh()

            aldocs = True


            ' A row is imported only when column 7 holds a non-empty numeric base. Blank, text or
            ' subtotal rows without a number there are skipped without a message.
            If IsDBNull(librosExcel.Rows(i).Item(7)) Then
                aldocs = False
            Else
                If librosExcel.Rows(i).Item(7).ToString = "" Then
                    aldocs = False
                Else
                    If Not IsNumeric(librosExcel.Rows(i).Item(7)) Then
                        aldocs = False
                    End If
                End If
            End If

            If aldocs <> False Then

                ' If column 2 is blank, the row is skipped when no invoice has been seen yet.
                ' Otherwise it is kept as another line of the previous invoice, reusing its
                ' series, number, dates and names.
                If IsDBNull(librosExcel.Rows(i).Item(2)) Then

                    If co = "" Then
                        aldocs = False
                    End If

                Else

                    If librosExcel.Rows(i).Item(2).ToString = "" Then

                        If co = "" Then
                            aldocs = False
                        End If

                    Else

                        ' The reference is cut to its first 20 characters. For example, a
                        ' 25-character reference keeps characters 1 to 20.
                        If librosExcel.Rows(i).Item(2).ToString.Length > 20 Then
                            co = librosExcel.Rows(i).Item(2).ToString.Substring(0, 20)
                        Else
                            co = librosExcel.Rows(i).Item(2).ToString
                        End If


                        ' With chkRespetar on, the series comes from column 1, cut to 3
                        ' characters, or a single space if blank. The number comes from column 0,
                        ' and a non-numeric value there skips the row.
                        If chkRespetar.Checked Then

                            If Not IsDBNull(librosExcel.Rows(i).Item(1)) Then
                                If librosExcel.Rows(i).Item(1).ToString <> "" Then
                                    If librosExcel.Rows(i).Item(1).ToString.Length > 3 Then
                                        serie = librosExcel.Rows(i).Item(1).ToString.Substring(0, 3)
                                    Else
                                        serie = librosExcel.Rows(i).Item(1).ToString
                                    End If
                                Else
                                    serie = " "
                                End If
                            Else
                                serie = " "
                            End If

                            If IsDBNull(librosExcel.Rows(i).Item(0)) Then
                                aldocs = False
                            Else
                                If Not IsNumeric(librosExcel.Rows(i).Item(0)) Then
                                    aldocs = False
                                Else
                                    es = CLng(librosExcel.Rows(i).Item(0))
                                End If
                            End If

                        Else

                            ' Otherwise the number is taken from txtOrden and the box is increased
                            ' by one. For example, "15" gives this invoice 15 and leaves "16" for
                            ' the next one. Continuation rows do not reach this code, so they keep
                            ' the same number.
                            If txtSerie.Text = "" Then
                                serie = " "
                            Else
                                serie = txtSerie.Text
                            End If

                            es = CLng(txtOrden.Text)

                            txtOrden.Text = CStr(CDbl(txtOrden.Text) + 1)

                        End If

                        ' The invoice and received dates fall back to 01/01/1900 when the cell is
                        ' empty or IsDate rejects it.
                        If Not IsDBNull(librosExcel.Rows(i).Item(3)) Then
                            If IsDate(librosExcel.Rows(i).Item(3)) Then
                                fec = CDate(librosExcel.Rows(i).Item(3))
                            Else
                                fec = Date.Parse("01/01/1900")
                            End If
                        Else
                            fec = Date.Parse("01/01/1900")
                        End If

                        If Not IsDBNull(librosExcel.Rows(i).Item(4)) Then
                            If IsDate(librosExcel.Rows(i).Item(4)) Then
                                fer = CDate(librosExcel.Rows(i).Item(4))
                            Else
                                fer = Date.Parse("01/01/1900")
                            End If
                        Else
                            fer = Date.Parse("01/01/1900")
                        End If

                        If Not IsDBNull(librosExcel.Rows(i).Item(5)) Then
                            dirf = CStr(librosExcel.Rows(i).Item(5))
                        Else
                            dirf = ""
                        End If

                        If Not IsDBNull(librosExcel.Rows(i).Item(6)) Then
                            nomf = CStr(librosExcel.Rows(i).Item(6))
                        Else
                            nomf = ""
                        End If
                    End If
                End If
            End If

            If aldocs <> False Then
                ' NewRow uses the column layout loaded into ds, so the column names below must
                ' exist in IVA_IMPORTES.
                Dim row As DataRow = ds.NewRow

                row.Item("i-empresa") = CodigoEmpresa
                row.Item("i-ejercic") = txtEjercicio.Text
                If optSoportado.Checked Then
                    row.Item("i-tipoiva") = "SO"
                Else
                    row.Item("i-tipoiva") = "RE"
                End If

                row.Item("i-serie") = serie
                row.Item("i-numero") = es

                ' i-aux is a line counter within one company, year, type, series and number, equal
                ' to the current maximum plus one. The first line of an invoice gets 1 and the
                ' next gets 2, because the first was already inserted by Update before this query
                ' runs.
                Dim CMaximo As New SqlCommand("Select isnull(max(isnull([i-aux],0)),0) + 1 as Maximo from Iva_importes" & _
                " where [i-empresa]=@empresa and [i-ejercic]=@ejercic and [i-tipoiva]=@tipoiva" & _
                " and [i-serie]=@serie and [i-numero]=@numero", db)
                CMaximo.Parameters.AddWithValue("@empresa", CodigoEmpresa)
                CMaximo.Parameters.AddWithValue("@ejercic", row("i-ejercic"))
                CMaximo.Parameters.AddWithValue("@tipoiva", row("i-tipoiva"))
                CMaximo.Parameters.AddWithValue("@serie", row("i-serie"))
                CMaximo.Parameters.AddWithValue("@numero", row("i-numero"))

                ' The shared connection is opened only if needed and is left open afterwards.
                If db.State = ConnectionState.Open Then Else db.Open()
                Dim Reg As Integer = CInt(CMaximo.ExecuteScalar)
                row.Item("i-aux") = Reg

                ' The base is copied as the raw cell value. Percentage and quota become 0 when the
                ' cell is empty or not numeric.
                row.Item("I-BaseI") = librosExcel.Rows(i).Item(7)
                If Not IsDBNull(librosExcel.Rows(i).Item(8)) Then
                    If IsNumeric(librosExcel.Rows(i).Item(8)) Then
                        row.Item("i-poriva") = CDbl(librosExcel.Rows(i).Item(8))
                    Else
                        row.Item("i-poriva") = 0
                    End If
                Else
                    row.Item("i-poriva") = 0
                End If
                If Not IsDBNull(librosExcel.Rows(i).Item(9)) Then
                    If IsNumeric(librosExcel.Rows(i).Item(9)) Then
                        row.Item("i-cuotai") = CDbl(librosExcel.Rows(i).Item(9))
                    Else
                        row.Item("i-cuotai") = 0
                    End If
                Else
                    row.Item("i-cuotai") = 0
                End If
                row.Item("I-Numefac") = co
                row.Item("I-FechaFa") = fec
                row.Item("I-FechaRe") = fer
                ' The name is cut to 50 characters and the tax id to 20.
                If nomf.Length > 50 Then
                    row.Item("i-nombre") = nomf.Substring(0, 50)
                Else
                    row.Item("i-nombre") = nomf
                End If
                If dirf.Length > 20 Then
                    row.Item("i-cif") = dirf.Substring(0, 20)
                Else
                    row.Item("i-cif") = dirf
                End If

                ds.Rows.Add(row)

                ' Saving each row straight away is what lets the next i-aux query count it. Any
                ' failure here jumps to ControlError.
                adCabeceras.Update(ds)

            End If

        Next

        librosExcel = Nothing
        System.Windows.Forms.Cursor.Current = Cursors.Arrow
        System.Windows.Forms.MessageBox.Show(" Proceso completado.", "Welnerio")
        Exit Sub

ControlError:

        ' For error numbers 3704 and 3265, execution resumes at the statement after the failing
        ' one, so the loop goes on with the remaining rows.
        If Err.Number = 3704 Or Err.Number = 3265 Then
            Resume Next
        End If

        ' Error 3274 and error 3125 end the import with a message. Any other error is shown and
        ' also ends the import.
        If Err.Number = 3274 Then
            Cursor.Current = Cursors.Arrow
            MessageBox.Show(" El fichero que ha seleccionado no es de excel", "Welnerio")
        Else
            Cursor.Current = Cursors.Arrow
            If Err.Number = 3125 Then
                MessageBox.Show(" Compruebe que el nombre de la hoja de excel es el correcto")
            Else
                MessageBox.Show(Err.Description, "Welnerio")
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Accepted years run from 2000 to 3000 inclusive. For example, 1999 is rejected, the box gets
    ''' focus back and its text is selected for retyping.
    ''' </summary>
    Private Sub TxtEjercicio_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEjercicio.LostFocus

        On Error GoTo ControlError

        If txtEjercicio.Text <> "" Then
            If CLng(txtEjercicio.Text) < 2000 Or CLng(txtEjercicio.Text) > 3000 Then
                MessageBox.Show("Ejercicio no correcto")
                txtEjercicio.Focus()
                txtEjercicio.SelectionStart = 0
                txtEjercicio.SelectionLength = txtEjercicio.Text.Length
            End If
        End If

        Exit Sub

ControlError:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Enter moves focus to the sheet list, and setting Handled stops the box from processing the
    ''' key itself.
    ''' </summary>
    Private Sub TxtFichero_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRutaExcel.KeyPress

        On Error GoTo ControlError

        If e.KeyChar = Chr(13) Then
            Me.cmbHojasExcel.Focus()
            e.Handled = True
            Exit Sub
        End If

        Exit Sub
ControlError:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Enter on the sheet list moves focus to the import button, continuing the keyboard path from
    ''' year to path to sheet to import.
    ''' </summary>
    Private Sub TxtHoja_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbHojasExcel.KeyPress

        On Error GoTo ControlError

        If e.KeyChar = Chr(13) Then
            Me.btnGuardarExcel.Focus()
            e.Handled = True
            Exit Sub
        End If

        Exit Sub
ControlError:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Enter moves on to the path box. Apart from backspace (Chr(8)), any character outside "0" to
    ''' "9" is discarded, so only digits can be typed.
    ''' </summary>
    Private Sub TxtEjercicio_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtEjercicio.KeyPress

        On Error GoTo ControlError

        If e.KeyChar = Chr(13) Then
            Me.txtRutaExcel.Focus()
            e.Handled = True
            Exit Sub
        End If

        If e.KeyChar <> Chr(8) Then
            If e.KeyChar < Chr(48) Or e.KeyChar > Chr(57) Then

                e.Handled = True

            End If
        End If

        Exit Sub
ControlError:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Checking the box clears and locks the series and order boxes while keeping a white
    ''' background. Unchecking unlocks them, and btnGuardarExcel then requires an order number.
    ''' </summary>
    Private Sub chkRespetar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRespetar.CheckedChanged

        On Error GoTo ControlError

        If chkRespetar.Checked = True Then
            txtSerie.Text = ""
            txtOrden.Text = ""
            txtSerie.ReadOnly = True
            txtOrden.ReadOnly = True
            txtSerie.BackColor = Color.White
            txtOrden.BackColor = Color.White
        Else
            txtSerie.ReadOnly = False
            txtOrden.ReadOnly = False
        End If

        Exit Sub
ControlError:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' The initial folder is set only while no file has been chosen, so later opens start from the
    ''' last selection.
    ''' </summary>
    Private Sub btnExplorar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExplorar.Click
        On Error GoTo Err_Ejecutar

        With Explorer
            .Title = "Seleccionar archivos"
            .Filter = "Archivos Excel(*.xls;*.xlsx)|*.xls;*.xlsx|Todos los archivos (*.*)|*.*"
            .Multiselect = False
            If .FileName = "" Then
                .InitialDirectory = AppPath(False)
            End If
            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Me.txtRutaExcel.Text = .FileName
                ' The workbook is opened through Excel automation only to list its sheet names.
                ' The list is cleared first so choosing another file replaces it, and the chosen
                ' name is later queried as [name$].
                Dim app As New Microsoft.Office.Interop.Excel.Application
                app.Workbooks.Open(txtRutaExcel.Text)
                Dim hoja As Microsoft.Office.Interop.Excel.Worksheet
                Me.cmbHojasExcel.Items.Clear()
                For Each hoja In app.Sheets
                    Me.cmbHojasExcel.Items.Add(hoja.Name)
                Next hoja
            End If
        End With

        Exit Sub

Err_Ejecutar:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Sub

    ''' <summary>
    ''' Closing the form is wrapped so that any exception raised while closing is shown instead of
    ''' being left unhandled.
    ''' </summary>
    Private Sub Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salir.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class

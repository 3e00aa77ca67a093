' Runs the transfer panel of this form, where the user enters a document type code and a payment
' type code, each shown next to its name. Both lookups share one floating grid, gridBuscarExpor,
' and its screen position records which lookup opened it: Y 350 for document types, Y 374 for
' payment types, and X 348, 349 or 350 for the button used. The double-click handler reads that Y
' to decide which pair of boxes to fill. The code boxes accept only digits, and Enter moves focus
' from the document code to the payment code to the OK button. On leaving each code box, the code
' is checked against the database for the current company, which fills in its name or clears both
' boxes. An Excel export sends either the bound grid rows or dtLineas, depending on the selected
' tab.
Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid

Partial Public Class FrmConsulFactuCompraEnergia
    Inherits System.Windows.Forms.Form

    Private Sub btnCancelarTraspaso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelarTraspaso.Click
        On Error GoTo vbError

        ' Only hides the panel; the code and name boxes keep whatever was typed or picked.
        PanelTraspaso.Visible = False

        Exit Sub
vbError:
        MessageBox.Show(Err.Description, "Welnerio")
        ' Resume Next continues at the statement after the one that raised the error, so the
        ' handler goes on running after showing the message instead of stopping there.
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens or closes the shared lookup grid for document types; the lookup runs against
    ''' TipoDocumento filtered by the current company.
    ''' </summary>
    Private Sub btnBuscarTipoDoc3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuscarTipoDoc3.Click
        On Error GoTo vbError


        ' The branch is chosen by the Name of the clicked button, so each variant gets its own X
        ' position and its own query.
        Select Case CType(sender, Button).Name
            Case "btnBuscarTipoDoc1"

                    ' Clicking the same button twice toggles the grid. If it is already visible at
                    ' (348, 350), it is hidden. If it is somewhere else, for example at (350, 350)
                    ' from the third button or at Y 374 from a payment lookup, it is moved here
                    ' and reloaded.
                    If gridBuscarExpor.Visible = True And gridBuscarExpor.Location.Y = 350 And gridBuscarExpor.Location.X = 348 Then
                        gridBuscarExpor.Visible = False
                    Else
                        gridBuscarExpor.Location = New Point(348, 350)

                        gridBuscarExpor.Columns(0).Caption = "Codigo"
                        gridBuscarExpor.Columns(1).Caption = "Nombre"
                        ' Right-aligns the code column of the first split.
                        gridBuscarExpor.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = AlignHorzEnum.Far
                        ' These DataField names match the columns the query returns, td-codigo in
                        ' column 0 and td-texto in column 1. The double-click handler relies on
                        ' that order, taking the code from column 0 and the name from column 1.
                        gridBuscarExpor.Columns(1).DataField = "td-texto"
                        gridBuscarExpor.Columns(0).DataField = "td-codigo"
                        '----- sql
                        cmdBuscar = New SqlClient.SqlCommand("Select [td-codigo],[td-texto] from TipoDocumento where [td-empresa]=@empresa order by [td-codigo]", db)
                        cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                        daBuscar = New SqlClient.SqlDataAdapter(cmdBuscar)
                        ' A fresh DataTable is needed because Fill adds rows to an existing table,
                        ' so reusing dtBuscar would append the new results to the old ones.
                        dtBuscar = New DataTable
                        daBuscar.Fill(dtBuscar)
                        ' Passing True keeps the captions and DataFields set above rather than
                        ' letting the grid rebuild its columns from the table.
                        gridBuscarExpor.SetDataBinding(dtBuscar, "", True)
                        gridBuscarExpor.Visible = True
                        ' BringToFront keeps the grid above the panel controls, and focus goes to
                        ' it so the user can pick a row straight away.
                        gridBuscarExpor.BringToFront()
                        gridBuscarExpor.Focus()
                    End If
            Case "btnBuscarTipoDoc2"


                    If gridBuscarExpor.Visible = True And gridBuscarExpor.Location.Y = 350 And gridBuscarExpor.Location.X = 349 Then
                        gridBuscarExpor.Visible = False
                    Else
                        gridBuscarExpor.Location = New Point(349, 350)

                        gridBuscarExpor.Columns(0).Caption = "Codigo"
                        gridBuscarExpor.Columns(1).Caption = "Nombre"
                        gridBuscarExpor.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = AlignHorzEnum.Far
                        gridBuscarExpor.Columns(1).DataField = "td-texto"
                        gridBuscarExpor.Columns(0).DataField = "td-codigo"
                        '----- sql
                        cmdBuscar = New SqlClient.SqlCommand("Select [td-codigo],[td-texto] from TipoDocumento where [td-empresa]=@empresa " & IIf(txtNomDoc.Text <> "", " and [td-texto] like @Texto", "") & " order by [td-texto]", db)
                        cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                        ' The typed name is wrapped in % so that, for example, "fact" matches
                        ' every td-texto containing it. When the name box is empty, the LIKE
                        ' clause is left out of the SQL and all types are listed by name, although
                        ' @Texto is still supplied.
                        cmdBuscar.Parameters.AddWithValue("@Texto", "%" & txtNomDoc.Text & "%")
                        daBuscar = New SqlClient.SqlDataAdapter(cmdBuscar)
                        dtBuscar = New DataTable
                        daBuscar.Fill(dtBuscar)
                        gridBuscarExpor.SetDataBinding(dtBuscar, "", True)
                        gridBuscarExpor.Visible = True
                        gridBuscarExpor.BringToFront()
                        gridBuscarExpor.Focus()
                    End If
            Case "btnBuscarTipoDoc3"

                    If gridBuscarExpor.Visible = True And gridBuscarExpor.Location.Y = 350 And gridBuscarExpor.Location.X = 350 Then
                        gridBuscarExpor.Visible = False
                    Else
                        gridBuscarExpor.Location = New Point(350, 350)

                        gridBuscarExpor.Columns(0).Caption = "Codigo"
                        gridBuscarExpor.Columns(1).Caption = "Nombre"
                        gridBuscarExpor.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = AlignHorzEnum.Far
                        gridBuscarExpor.Columns(1).DataField = "td-texto"
                        gridBuscarExpor.Columns(0).DataField = "td-codigo"
                        '----- sql
                        cmdBuscar = New SqlClient.SqlCommand("Select [td-codigo],[td-texto] from TipoDocumento where [td-empresa]=@empresa order by [td-texto]", db)
                        cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                        daBuscar = New SqlClient.SqlDataAdapter(cmdBuscar)
                        dtBuscar = New DataTable
                        daBuscar.Fill(dtBuscar)
                        gridBuscarExpor.SetDataBinding(dtBuscar, "", True)
                        gridBuscarExpor.Visible = True
                        gridBuscarExpor.BringToFront()
                        gridBuscarExpor.Focus()
                    End If
                End Select

        Exit Sub
vbError:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies the current grid row into the boxes of whichever lookup opened the grid, then hides
    ''' the grid.
    ''' </summary>
    Private Sub gridBuscarExpor_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridBuscarExpor.DoubleClick
        On Error GoTo vbError


            ' The grid's Y position says which lookup is open: 350 is set only by the document
            ' type buttons and 374 only by the payment type buttons.
            Select Case gridBuscarExpor.Location.Y
                Case 350
                    txtCodDoc.Text = gridBuscarExpor.Columns(0).Text
                    txtNomDoc.Text = gridBuscarExpor.Columns(1).Text

                Case 374
                    txtCodPago.Text = gridBuscarExpor.Columns(0).Text
                    txtNomPago.Text = gridBuscarExpor.Columns(1).Text

            End Select
            ' The grid is hidden for any Y, including a Y that matches neither case, in which case
            ' no box is filled.
            gridBuscarExpor.Visible = False

        Exit Sub
vbError:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Sub

    ''' <summary>
    ''' Works like the document type lookup but at Y 374, listing TipoPago and Descripcion from
    ''' TesoreriaTiposPagos for the current company.
    ''' </summary>
    Private Sub btnBuscarTipoPago1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuscarTipoPago1.Click
        On Error GoTo vbError


        Select Case CType(sender, Button).Name
            Case "btnBuscarTipoPago1"

                If gridBuscarExpor.Visible = True And gridBuscarExpor.Location.Y = 374 And gridBuscarExpor.Location.X = 348 Then
                    gridBuscarExpor.Visible = False
                Else
                    gridBuscarExpor.Location = New Point(348, 374)

                    gridBuscarExpor.Columns(0).Caption = "Codigo"
                    gridBuscarExpor.Columns(1).Caption = "Nombre"
                    gridBuscarExpor.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = AlignHorzEnum.Far
                    gridBuscarExpor.Columns(1).DataField = "Descripcion"
                    gridBuscarExpor.Columns(0).DataField = "TipoPago"
                    '----- sql
                    cmdBuscar = New SqlClient.SqlCommand("Select TipoPago,Descripcion from TesoreriaTiposPagos where Empresa=@empresa order by TipoPago", db)
                    cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                    daBuscar = New SqlClient.SqlDataAdapter(cmdBuscar)
                    dtBuscar = New DataTable
                    daBuscar.Fill(dtBuscar)
                    gridBuscarExpor.SetDataBinding(dtBuscar, "", True)
                    gridBuscarExpor.Visible = True
                    gridBuscarExpor.BringToFront()
                    gridBuscarExpor.Focus()
                End If

            Case "btnBuscarTipoPago2"

                    If gridBuscarExpor.Visible = True And gridBuscarExpor.Location.Y = 374 And gridBuscarExpor.Location.X = 349 Then
                        gridBuscarExpor.Visible = False
                    Else
                        gridBuscarExpor.Location = New Point(349, 374)

                        gridBuscarExpor.Columns(0).Caption = "Codigo"
                        gridBuscarExpor.Columns(1).Caption = "Nombre"
                        gridBuscarExpor.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = AlignHorzEnum.Far
                        gridBuscarExpor.Columns(1).DataField = "Descripcion"
                        gridBuscarExpor.Columns(0).DataField = "TipoPago"
                        '----- sql
                    cmdBuscar = New SqlClient.SqlCommand("Select TipoPago,Descripcion from TesoreriaTiposPagos where Empresa=@empresa " & IIf(txtNomPago.Text <> "", " and Descripcion like @Texto", "") & " order by Descripcion", db)
                        cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                        ' Same partial-match rule as for document names: the LIKE clause on
                        ' Descripcion is added only when txtNomPago has text.
                        cmdBuscar.Parameters.AddWithValue("@Texto", "%" & txtNomPago.Text & "%")
                        daBuscar = New SqlClient.SqlDataAdapter(cmdBuscar)
                        dtBuscar = New DataTable
                        daBuscar.Fill(dtBuscar)
                        gridBuscarExpor.SetDataBinding(dtBuscar, "", True)
                        gridBuscarExpor.Visible = True
                        gridBuscarExpor.BringToFront()
                        gridBuscarExpor.Focus()
                    End If
            Case "btnBuscarTipoPago3"


                If gridBuscarExpor.Visible = True And gridBuscarExpor.Location.Y = 374 And gridBuscarExpor.Location.X = 350 Then
                    gridBuscarExpor.Visible = False
                Else
                    gridBuscarExpor.Location = New Point(350, 374)

                    gridBuscarExpor.Columns(0).Caption = "Codigo"
                    gridBuscarExpor.Columns(1).Caption = "Nombre"
                    gridBuscarExpor.Splits(0).DisplayColumns(0).Style.HorizontalAlignment = AlignHorzEnum.Far
                    gridBuscarExpor.Columns(1).DataField = "Descripcion"
                    gridBuscarExpor.Columns(0).DataField = "TipoPago"
                    '----- sql
                    cmdBuscar = New SqlClient.SqlCommand("Select TipoPago,Descripcion from TesoreriaTiposPagos where Empresa=@empresa order by Descripcion", db)
                    cmdBuscar.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                    daBuscar = New SqlClient.SqlDataAdapter(cmdBuscar)
                    dtBuscar = New DataTable
                    daBuscar.Fill(dtBuscar)
                    gridBuscarExpor.SetDataBinding(dtBuscar, "", True)
                    gridBuscarExpor.Visible = True
                    gridBuscarExpor.BringToFront()
                    gridBuscarExpor.Focus()
                End If

        End Select

        Exit Sub
vbError:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Sub

    ''' <summary>
    ''' Keeps the document code box numeric and makes Enter move on to the payment code.
    ''' </summary>
    Private Sub txtCodDoc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCodDoc.KeyPress
        On Error GoTo vbError

        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' KeyAscii 13 is Enter and 8 is Backspace, which is let through. Anything outside 48 to
        ' 57, the characters '0' to '9', is swallowed; for example, 'a' (97) is marked Handled and
        ' never appears.
        If KeyAscii = 13 Then
            e.Handled = True
            txtCodPago.Focus()
        ElseIf KeyAscii = 8 Then

            'Si no es un numero
        ElseIf KeyAscii < 48 OrElse KeyAscii > 57 Then
            e.Handled = True
        End If

        Exit Sub
vbError:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub txtCodPago_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCodPago.KeyPress
        On Error GoTo vbError

        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            btnOkTraspaso.Focus()
        ElseIf KeyAscii = 8 Then

            'Si no es un numero
        ElseIf KeyAscii < 48 OrElse KeyAscii > 57 Then
            e.Handled = True
        End If

        Exit Sub
vbError:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub


    ''' <summary>
    ''' Validates the typed document code when the box loses focus, either showing its name or
    ''' clearing the entry.
    ''' </summary>
    Private Sub txtCodDoc_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodDoc.LostFocus
        On Error GoTo vbError

        Dim co As SqlCommand
        Dim da As SqlDataAdapter
        Dim dt As DataTable

        ' An empty code clears the name and skips the query.
        If txtCodDoc.Text = "" Then
            txtNomDoc.Text = ""
            Exit Sub
        End If


        co = New SqlCommand("Select [td-texto] from TipoDocumento where [td-empresa]=@Empresa and [td-codigo]=@Codigo order by [td-codigo]", db)
        co.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        ' The text is sent as an Int parameter, so it must convert to a whole number when the
        ' command runs.
        co.Parameters.Add("@Codigo", SqlDbType.Int).Value = txtCodDoc.Text
        da = New SqlDataAdapter(co)
        dt = New DataTable
        da.Fill(dt)

        ' If no row matches, or Fill raised an error (after the message, Resume Next lands here
        ' with dt still empty), both boxes are cleared so a code never stays without a name.
        If dt.Rows.Count <> 0 Then
            txtNomDoc.Text = dt.Rows(0).Item(0)
        Else
            txtCodDoc.Text = ""
            txtNomDoc.Text = ""
        End If


        Exit Sub
vbError:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    ''' <summary>
    ''' Same check as for the document code, using TesoreriaTiposPagos and the tipopago column.
    ''' </summary>
    Private Sub txtCodPago_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodPago.LostFocus
        On Error GoTo vbError

        Dim co As SqlCommand
        Dim da As SqlDataAdapter
        Dim dt As DataTable

        If txtCodPago.Text = "" Then
            txtNomPago.Text = ""
            Exit Sub
        End If

        co = New SqlCommand("Select Descripcion from TesoreriaTiposPagos where Empresa=@Empresa and tipopago=@TipoPago order by Descripcion", db)
        co.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        co.Parameters.Add("@TipoPago", SqlDbType.Int).Value = txtCodPago.Text
        da = New SqlDataAdapter(co)
        dt = New DataTable
        da.Fill(dt)

        If dt.Rows.Count <> 0 Then
            txtNomPago.Text = dt.Rows(0).Item(0)
        Else
            txtCodPago.Text = ""
            txtNomPago.Text = ""
        End If


        Exit Sub
vbError:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' InitializeComponent builds the designer controls that the handlers in this class use.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub gridGen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridGen.Click

    End Sub
    Private Sub TxtCodProv_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtCodProv.TextChanged

    End Sub
    Private Sub ToolBar_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolBar.ItemClicked

    End Sub
    ''' <summary>
    ''' Exports the list for the active tab to Excel through ExcelLineas.
    ''' </summary>
    Private Sub ExcelExportacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelExportacion.Click

        Try
            ' Tab 0 exports the rows bound to gridGen, in the order shown. Any other tab exports
            ' dtLineas.
            If Tab1.SelectedIndex = 0 Then
                'Exportamos a Excel el Listado que se visualice
                ExcelLineas(If(TypeOf gridGen.DataSource Is DataView, DirectCast(gridGen.DataSource, DataView).ToTable(), gridGen.DataSource), 1)
            Else
                'Exportamos a Excel el Listado que se visualice
                ExcelLineas(dtLineas, 1)
            End If

        Catch ex As Exception
            ' Unlike the other handlers, which use On Error, this one uses Try/Catch, so an error
            ' stops the export after the message is shown.
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Dim Mas As New System.Text.StringBuilder
End Class

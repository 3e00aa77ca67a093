' Lets the user choose a bank and one of that bank's branches for the company in CodigoEmpresa,
' and records the name of a chosen XML file. Codes can be typed and are checked against the
' database when their box loses focus, or picked from the shared gridBuscar lookup grid. The
' grid's position also acts as state: at Y 156 it holds branch results and at Y 130 bank results,
' and the double-click handler reads that Y value to decide which pair of boxes to fill. Branch
' lookups need a bank code, so the bank handlers re-run the branch check whenever the bank
' changes.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid
Imports System.Math

Partial Public Class frmCapturaDiscoBanco
    Inherits System.Windows.Forms.Form

#Region "Busquedas"

    Private Sub btnBuscarSucursal_Click(sender As Object, e As System.EventArgs) Handles btnBuscarSucursal.Click

        Try

            If txtCodBanco.Text = "" Then
                MessageBox.Show("Primero debe introducir un Banco", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                txtCodBanco.Focus()
                Exit Sub
            End If

            ' A second click while branch results are showing hides the grid instead of querying
            ' again. Results shown at any other position do not match, so the search runs and
            ' replaces them.
            If gridBuscar.Visible = True And gridBuscar.Location = New Point(87, 156) Then
                gridBuscar.Visible = False
                Exit Sub
            End If

            Dim dt As New DataTable
            Dim ad As SqlDataAdapter
            Dim cmd As New SqlCommand

            cmd.Connection = db
            gridBuscar.DataSource = Nothing

            ' With an empty filter every branch of the bank is listed. Otherwise the typed text
            ' may match anywhere in the branch name, so "cen" finds both "Centro" and "Plaza
            ' Central".
            If txtSucursal.Text.Trim = "" Then
                cmd.CommandText = "Select Agencia as Codigo,[Nom-Agen] as Descripcion from Agenciasbancpropias where empresa=@empresa and [ent-ban]=@banco order by [nom-agen]"
            Else
                cmd.CommandText = "Select Agencia as Codigo,[Nom-Agen] as Descripcion from Agenciasbancpropias where empresa=@empresa and [ent-ban]=@banco and [nom-agen] like '%' + @sucursal + '%' order by [nom-agen]"
                cmd.Parameters.AddWithValue("@sucursal", Trim(txtSucursal.Text))
            End If
            cmd.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            cmd.Parameters.AddWithValue("@banco", txtCodBanco.Text)

            ad = New SqlDataAdapter(cmd)
            ad.Fill(dt)

            ' Placing the grid at (87, 156) marks its rows as branches for gridBuscar_DoubleClick.
            ' A search with no rows hides the grid.
            If dt.Rows.Count > 0 Then
                gridBuscar.SetDataBinding(dt, "", True)
                gridBuscar.Location = New Point(87, 156)
                gridBuscar.Visible = True
            Else
                gridBuscar.DataSource = Nothing
                gridBuscar.Visible = False
            End If

            gridBuscar.BringToFront()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Sub gridBuscar_DoubleClick(sender As Object, e As System.EventArgs) Handles gridBuscar.DoubleClick

        Try

            ' Y 130 is the position used for bank results. After a bank is picked, a branch code
            ' that was already typed is checked again against the new bank and is cleared if it
            ' does not belong to it.
            If gridBuscar.Location.Y = 130 Then
                txtCodBanco.Text = gridBuscar.Columns(0).Text
                txtBanco.Text = gridBuscar.Columns(1).Text
                If txtCodSucursal.Text <> "" Then txtCodSucursal_LostFocus(Me, Nothing)
                txtCodSucursal.Focus()
            ElseIf gridBuscar.Location.Y = 156 Then
                txtCodSucursal.Text = gridBuscar.Columns(0).Text
                txtSucursal.Text = gridBuscar.Columns(1).Text
            End If

            gridBuscar.Visible = False

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

#End Region

#Region "Entradas de datos"

    Private Sub txtCodBanco_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtCodBanco.KeyPress

        On Error GoTo Err_txt

        ' Enter (character 13) moves focus to the branch code. Marking it handled keeps the text
        ' box from processing the key itself.
        If Asc(e.KeyChar) = 13 Then
            txtCodSucursal.Focus()
            e.Handled = True
        End If

        Exit Sub

Err_txt:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    Private Sub txtCodBanco_LostFocus(sender As Object, e As System.EventArgs) Handles txtCodBanco.LostFocus

        ' On any error the message is shown and execution resumes at the next statement. If Fill
        ' fails, dt stays empty, so the code is treated as unknown and cleared.
        On Error GoTo Err_txt

        If txtCodBanco.Text <> "" Then

            Dim dt As New DataTable
            Dim cmd As New SqlCommand
            Dim da As SqlDataAdapter
            Dim sql As String

            cmd.Connection = db

            sql = "Select [ban2-nom] from TablaBan2 inner join AgenciasBancPropias on TablaBan2.[ban2-emp]" & _
                  "=AgenciasBancPropias.empresa and TablaBan2.[ban2-cod]=AgenciasBancPropias.[ent-ban] where [ban2-emp]=@empresa and [ban2-cod]=@banco"

            cmd.CommandText = sql & ""
            cmd.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            cmd.Parameters.AddWithValue("@banco", txtCodBanco.Text)
            da = New SqlDataAdapter(cmd)
            da.Fill(dt)

            ' The inner join returns a name only when the bank has at least one branch for this
            ' company. A bank without branches is therefore handled like an unknown code: both
            ' boxes are cleared and focus returns.
            If dt.Rows.Count <> 0 Then
                If Not IsDBNull(dt.Rows(0)("Ban2-nom")) Then
                    txtBanco.Text = dt.Rows(0)("Ban2-nom").ToString
                Else
                    txtBanco.Text = ""
                End If
            Else
                txtCodBanco.Text = ""
                txtBanco.Text = ""
                txtCodBanco.Focus()
            End If

            ' Keeps the branch consistent with a bank that has just changed.
            If txtCodBanco.Text <> "" And txtCodSucursal.Text <> "" Then
                txtCodSucursal_LostFocus(Me, Nothing)
            End If

        Else
            ' An empty bank code also empties the branch pair, because a branch lookup needs a
            ' bank.
            txtBanco.Text = ""
            txtCodSucursal.Text = ""
            txtSucursal.Text = ""
        End If

        Exit Sub

Err_txt:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    Private Sub txtCodSucursal_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtCodSucursal.KeyPress

        On Error GoTo Err_txt

        If Asc(e.KeyChar) = 13 Then
            txtSucursal.Focus()
            e.Handled = True
            Exit Sub
        End If

        ' Any other key typed while no bank code is present shows the warning and sends focus
        ' back. Handled stays false, so the character is still entered.
        If txtCodBanco.Text = "" Then
            MessageBox.Show("Primero debe introducir un Banco", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            txtCodBanco.Focus()
            Exit Sub
        End If

        Exit Sub

Err_txt:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    Private Sub txtCodSucursal_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodSucursal.LostFocus

        On Error GoTo Err_txt

        If txtCodSucursal.Text <> "" And txtCodBanco.Text <> "" Then
            Dim dt As New DataTable
            Dim cmd As New SqlCommand
            Dim da As SqlDataAdapter
            Dim sql As String

            cmd.Connection = db

            sql = "Select [Nom-Agen] from Agenciasbancpropias where empresa=@empresa and [ent-ban]=@banco AND Agencia=@sucursal"

            cmd.CommandText = sql & ""
            cmd.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            cmd.Parameters.AddWithValue("@banco", txtCodBanco.Text)
            cmd.Parameters.AddWithValue("@sucursal", txtCodSucursal.Text)
            da = New SqlDataAdapter(cmd)
            da.Fill(dt)

            ' A branch code that does not exist for this bank clears both branch boxes and returns
            ' focus to the code.
            If dt.Rows.Count <> 0 Then
                If Not IsDBNull(dt.Rows(0)("Nom-agen")) Then
                    txtSucursal.Text = dt.Rows(0)("Nom-Agen").ToString
                Else
                    txtSucursal.Text = ""
                End If
            Else
                txtCodSucursal.Text = ""
                txtSucursal.Text = ""
                txtCodSucursal.Focus()
            End If
        Else
            ' If either code is missing, only the branch name is cleared and the typed branch code
            ' is kept.
            txtSucursal.Text = ""
        End If

        Exit Sub

Err_txt:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    Private Sub btnBuscarFichero_Click(sender As Object, e As System.EventArgs) Handles btnBuscarFichero.Click

        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "Ficheros XML (*.xml)|*.xml"
        OpenFileDialog1.ShowDialog()


        ' FileName was reset before the dialog opened, so cancelling leaves it empty and the box
        ' is cleared.
        If OpenFileDialog1.FileName <> "" Then

            ' Only the part after the last backslash is kept, so "C:\Datos\remesa.xml" becomes
            ' "remesa.xml". The folder is not stored.
            Dim fich() = OpenFileDialog1.FileName.Split("\")
            Dim File As String = fich(fich.Count - 1)

            txtFichero.Text = File
        Else
            txtFichero.Text = ""
        End If


    End Sub

#End Region

End Class

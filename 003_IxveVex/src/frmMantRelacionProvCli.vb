' Maintains one row of PoolRelacionCuentas for the current company (CodigoEmpresa), holding a
' provider and a client value for each of four groups: OMIE, MEFF, OMEL and CNMC. mostrarDatos
' loads the row into the eight text boxes and keeps it in dtParametros. Bloqueado switches the
' form between view and edit mode. Guardar inserts a row when dtParametros is empty and updates it
' otherwise, then locks the form and reloads. All database access goes through the shared
' connection db.
Imports System.Data.SqlClient

Public Class frmMantRelacionProvCli

    ''' <summary>
    ''' Filled by mostrarDatos. Guardar reads its row count to choose between INSERT and UPDATE, so
    ''' it must reflect the latest load.
    ''' </summary>
    Dim dtParametros As DataTable
    Dim cmdParametros As SqlCommand
    Dim daParametros As SqlDataAdapter
    Dim filaSeleccionada As Integer
    Dim alta As Boolean

    ''' <summary>
    ''' Loads the data, then starts in view mode with every text box read-only.
    ''' </summary>
    Private Sub frmMantParametros_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            mostrarDatos()
            Bloqueado(False)
            filaSeleccionada = 0
        Catch ex As Exception
            MessageBox.Show(Err.Description, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Only the first returned row is shown. When the company has no row, the text boxes are left
    ''' as they are and dtParametros stays empty, which later makes Guardar insert.
    ''' </summary>
    Private Sub mostrarDatos()
        Try
            cmdParametros = New SqlCommand("SELECT * FROM PoolRelacionCuentas WHERE EMPRESA=@EMPRESA", db)
            cmdParametros.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            daParametros = New SqlDataAdapter(cmdParametros)
            dtParametros = New DataTable
            daParametros.Fill(dtParametros)
            If dtParametros.Rows.Count = 0 Then
                Exit Sub
            End If

            txtProvOmie.Text = dtParametros.Rows(0).Item("OMIEPROVEEDOR").ToString
            txtCliOMIE.Text = dtParametros.Rows(0).Item("OMIECLIENTE").ToString

            txtProvMEFF.Text = dtParametros.Rows(0).Item("MEFFPROVEEDOR").ToString
            txtCliMEFF.Text = dtParametros.Rows(0).Item("MEFFCLIENTE").ToString

            txtProvOMEL.Text = dtParametros.Rows(0).Item("OMELPROVEEDOR").ToString
            txtCliOMEL.Text = dtParametros.Rows(0).Item("OMELCLIENTE").ToString

            txtProvCNMC.Text = dtParametros.Rows(0).Item("CNMCPROVEEDOR").ToString
            txtCliCNMC.Text = dtParametros.Rows(0).Item("CNMCCLIENTE").ToString

        Catch ex As Exception
            MessageBox.Show(Err.Description, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Err.Description, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' True means edit mode: the boxes become writable, Guardar and Cancelar are enabled, and
    ''' Modificar and Salir are disabled. False reverses all of this.
    ''' </summary>
    Private Sub Bloqueado(valor As Boolean)
        Modificar.Enabled = Not valor
        Guardar.Enabled = valor
        Cancelar.Enabled = valor
        Salir.Enabled = Not valor

        txtCliCNMC.ReadOnly = Not valor
        txtProvCNMC.ReadOnly = Not valor

        txtCliMEFF.ReadOnly = Not valor
        txtProvMEFF.ReadOnly = Not valor

        txtCliOMEL.ReadOnly = Not valor
        txtProvOMEL.ReadOnly = Not valor

        txtCliOMIE.ReadOnly = Not valor
        txtProvOmie.ReadOnly = Not valor
    End Sub
    ''' <summary>
    ''' The boxes are cleared before reloading because mostrarDatos leaves them untouched when no
    ''' row exists. Without this, discarded edits would stay on screen.
    ''' </summary>
    Private Sub Cancelar_Click(sender As Object, e As EventArgs) Handles Cancelar.Click
        Bloqueado(False)
        txtProvOmie.Text = ""
        txtCliOMIE.Text = ""
        txtProvMEFF.Text = ""
        txtCliMEFF.Text = ""
        txtProvOMEL.Text = ""
        txtCliOMEL.Text = ""
        txtProvCNMC.Text = ""
        txtCliCNMC.Text = ""
        mostrarDatos()
    End Sub
    Private Sub Guardar_Click(sender As Object, e As EventArgs) Handles Guardar.Click
        Try


            ' Every parameter is declared as Int and takes the box text, or DBNull when the box is
            ' empty. Non-numeric text is blocked by the KeyPress handler.
            Dim cmd As New SqlClient.SqlCommand

            cmd.Connection = db

            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@OMIECLIENTE", SqlDbType.Int).Value = IIf(txtCliOMIE.Text <> "", txtCliOMIE.Text, DBNull.Value)
            cmd.Parameters.Add("@OMIEPROVEEDOR", SqlDbType.Int).Value = IIf(txtProvOmie.Text <> "", txtProvOmie.Text, DBNull.Value)
            cmd.Parameters.Add("@MEFFCLIENTE", SqlDbType.Int).Value = IIf(txtCliMEFF.Text <> "", txtCliMEFF.Text, DBNull.Value)
            cmd.Parameters.Add("@MEFFPROVEEDOR", SqlDbType.Int).Value = IIf(txtProvMEFF.Text <> "", txtProvMEFF.Text, DBNull.Value)
            cmd.Parameters.Add("@OMELCLIENTE", SqlDbType.Int).Value = IIf(txtCliOMEL.Text <> "", txtCliOMEL.Text, DBNull.Value)
            cmd.Parameters.Add("@OMELPROVEEDOR", SqlDbType.Int).Value = IIf(txtProvOMEL.Text <> "", txtProvOMEL.Text, DBNull.Value)
            cmd.Parameters.Add("@CNMCCLIENTE", SqlDbType.Int).Value = IIf(txtCliCNMC.Text <> "", txtCliCNMC.Text, DBNull.Value)
            cmd.Parameters.Add("@CNMCPROVEEDOR", SqlDbType.Int).Value = IIf(txtProvCNMC.Text <> "", txtProvCNMC.Text, DBNull.Value)
            Dim NombreCampos As String = ""
            Dim Parametros As String = ""
            ' No row was loaded, so the INSERT lists only the columns whose boxes have text. Empty
            ' boxes are left to the table's defaults.
            If dtParametros.Rows.Count = 0 Then

                If txtProvOmie.Text <> "" Then
                    NombreCampos += "OMIEPROVEEDOR,"
                    Parametros += "@OMIEPROVEEDOR,"
                End If
                If txtProvMEFF.Text <> "" Then
                    NombreCampos += "MEFFPROVEEDOR,"
                    Parametros += "@MEFFPROVEEDOR,"
                End If

                If txtProvOMEL.Text <> "" Then
                    NombreCampos += "OMELPROVEEDOR,"
                    Parametros += "@OMELPROVEEDOR,"
                End If

                If txtProvCNMC.Text <> "" Then
                    NombreCampos += "CNMCPROVEEDOR,"
                    Parametros += "@CNMCPROVEEDOR,"
                End If

                If txtCliOMIE.Text <> "" Then
                    NombreCampos += "OMIECLIENTE,"
                    Parametros += "@OMIECLIENTE,"
                End If
                If txtCliMEFF.Text <> "" Then
                    NombreCampos += "MEFFCLIENTE,"
                    Parametros += "@MEFFCLIENTE,"
                End If
                If txtCliOMEL.Text <> "" Then
                    NombreCampos += "OMELCLIENTE,"
                    Parametros += "@OMELCLIENTE,"
                End If
                If txtCliCNMC.Text <> "" Then
                    ' CNMCCLIENTE is the last candidate, so it adds no trailing comma.
                    NombreCampos += "CNMCCLIENTE"
                    Parametros += "@CNMCCLIENTE"
                End If
                ' Removes the comma left by the last filled box. For example, if only txtProvMEFF
                ' is filled, "MEFFPROVEEDOR," becomes "MEFFPROVEEDOR" and the command is INSERT
                ' INTO POOLRELACIONCUENTAS (EMPRESA, MEFFPROVEEDOR) VALUES
                ' (@EMPRESA,@MEFFPROVEEDOR).
                If NombreCampos.EndsWith(",") Then NombreCampos = NombreCampos.Substring(0, NombreCampos.Length - 1)
                If Parametros.EndsWith(",") Then Parametros = Parametros.Substring(0, Parametros.Length - 1)
                ' If every box is empty, both lists are blank and only EMPRESA is inserted.
                cmd.CommandText = "INSERT INTO POOLRELACIONCUENTAS (EMPRESA" & If(NombreCampos <> "", ", " & NombreCampos, "") & ") VALUES (@EMPRESA" & If(Parametros <> "", "," & Parametros, "") & ")"
            Else
                ' The update writes all eight columns, so a box the user empties sets its column
                ' to NULL.
                cmd.CommandText = "UPDATE POOLRELACIONCUENTAS SET OMIECLIENTE=@OMIECLIENTE, " _
                                                & "OMIEPROVEEDOR=@OMIEPROVEEDOR, " _
                                                & "MEFFCLIENTE=@MEFFCLIENTE, " _
                                                & "MEFFPROVEEDOR=@MEFFPROVEEDOR, " _
                                                & "OMELCLIENTE=@OMELCLIENTE, " _
                                                & "OMELPROVEEDOR=@OMELPROVEEDOR, " _
                                                & "CNMCCLIENTE=@CNMCCLIENTE, " _
                                                & "CNMCPROVEEDOR=@CNMCPROVEEDOR " _
                                                & "WHERE EMPRESA=@EMPRESA"
            End If
            ' ExecuteNonQuery needs an open connection, unlike SqlDataAdapter.Fill, which opens
            ' and closes a closed connection itself.
            If db.State = ConnectionState.Closed Then db.Open()
            cmd.ExecuteNonQuery()

            ' Returns to view mode and reloads, so dtParametros now holds a row and the next save
            ' updates it.
            Bloqueado(False)
            mostrarDatos()
        Catch ex As Exception
            MessageBox.Show(Err.Description, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Modificar_Click(sender As Object, e As EventArgs) Handles Modificar.Click
        Try
            Bloqueado(True)
            txtProvOmie.Focus()
        Catch ex As Exception
            MessageBox.Show(Err.Description, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Shared by all eight boxes. Enter moves to the next control, and only digits and Backspace
    ''' are let through.
    ''' </summary>
    Private Sub txtProvOmie_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCliCNMC.KeyPress, txtProvOmie.KeyPress, txtCliOMIE.KeyPress, txtCliOMEL.KeyPress, txtProvOMEL.KeyPress, txtProvMEFF.KeyPress, txtProvCNMC.KeyPress, txtCliMEFF.KeyPress
        Try
            ' Keys.Return is 13, the character code Enter produces in KeyPress.
            If Asc(e.KeyChar) = Keys.Return Then
                ' txtCliCNMC is the last box, so Enter there jumps to the toolbar and selects
                ' Guardar instead of moving on.
                If (CType(sender, TextBox).Name = "txtCliCNMC") Then
                    e.Handled = True
                    Me.ToolBar.Focus()
                    Me.Guardar.Select()
                Else
                    e.Handled = True
                    Me.SelectNextControl(CType(sender, Control), True, False, False, False)
                End If
            ElseIf (Asc(e.KeyChar) <> Keys.Back) AndAlso (Asc(e.KeyChar) < Keys.D0 OrElse Asc(e.KeyChar) > Keys.D9) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class

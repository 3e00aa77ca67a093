' Loads one company's settings into this form and lets the user look up a bank and one of its
' branches. On load, the company row selected by CodigoEmpresa fills the year, number, surcharge
' and expense boxes and sets the shared Escalado and ConceptoAdicional values. It also binds the
' period list and proposes the next value for txtNRemesa. The three search buttons share the one
' grid gridBuscar, and each places it at its own screen position. That position is how a second
' click on the same button knows to hide the grid rather than search again.
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.Drawing.Printing
Imports System.Data
Imports System.Media


Partial Public Class frmCapturaDiscoBanco
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' While the report viewer crvv is showing, the first click only hides it, and a second click
    ''' closes the form.
    ''' </summary>
    Private Sub Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salir.Click
        On Error GoTo Err_Modif
        If crvv.Visible = True Then
            crvv.Visible = False
        Else
            Close()
        End If
        Exit Sub
' Resume Next shows the error and carries on after the statement that failed instead of leaving
' the handler.
Err_Modif:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    ''' <summary>
    ''' Needs CodigoEmpresa and the connection db to be set before the form loads. Fill opens a
    ''' closed connection itself. If no company row comes back, every Rows(0) read fails, and each
    ''' failure can raise its own message box because of Resume Next.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo Err_Modif

        Dim TablaEmpresa As DataTable = New DataTable
        Dim comandoempresa As SqlCommand = New SqlCommand("SELECT * FROM EMPRESA WHERE codigoempresa = " & CodigoEmpresa & "", db)
        Dim AdaptadorEmpresa As SqlDataAdapter = New SqlDataAdapter(comandoempresa)

        AdaptadorEmpresa.Fill(TablaEmpresa)

        NombreEmpresa = TablaEmpresa.Rows(0).Item("NombreEmpresa").ToString()
        If Not IsDBNull(TablaEmpresa.Rows(0).Item("año")) Then
            año.Text = TablaEmpresa.Rows(0).Item("año").ToString()
        End If
        If Not IsDBNull(TablaEmpresa.Rows(0).Item("numero")) Then
            bimestre.Text = TablaEmpresa.Rows(0).Item("numero").ToString()
        End If
        If Not IsDBNull(TablaEmpresa.Rows(0).Item("RecargoImpagado")) Then
            ' A zero surcharge is treated like a null one and leaves the box empty. Otherwise
            ' 1234.5 shows as 1,234.50, using the current culture's separators.
            If TablaEmpresa.Rows(0).Item("RecargoImpagado") <> 0 Then
                txtImporteFijo.Text = Format(TablaEmpresa.Rows(0).Item("RecargoImpagado"), "###,##0.00")
            Else
                txtImporteFijo.Text = ""
            End If
        Else
            txtImporteFijo.Text = ""
        End If


        ' Escalado is only assigned when CoD is "C". In any other mode it keeps whatever value it
        ' already had.
        If CoD = "C" Then
            If Not IsDBNull(TablaEmpresa.Rows(0).Item("EscaladoGastosImpagados")) Then
                If TablaEmpresa.Rows(0).Item("EscaladoGastosImpagados") = 1 Then
                    Escalado = True
                Else
                    Escalado = False
                End If
            Else
                Escalado = False
            End If

        End If
        ' txtGastos gets an amount only when ImpagadoFactura is 1 and ImporteGastos is non-null
        ' and non-zero. Every other combination leaves it blank.
        If Not IsDBNull(TablaEmpresa.Rows(0).Item("ImpagadoFactura")) Then

            If TablaEmpresa.Rows(0).Item("ImpagadoFactura") = 1 Then
                If Not IsDBNull(TablaEmpresa.Rows(0).Item("ImporteGastos")) Then
                    If TablaEmpresa.Rows(0).Item("ImporteGastos") <> 0 Then
                        txtGastos.Text = Format(TablaEmpresa.Rows(0).Item("ImporteGastos"), "###,##0.00")
                    Else
                        txtGastos.Text = ""
                    End If
                Else
                    txtGastos.Text = ""
                End If
            Else
                txtGastos.Text = ""
            End If
        Else
            txtGastos.Text = ""
        End If


        ' A null ConceptoAdicional becomes 0, so later code never sees DBNull here.
        If Not IsDBNull(TablaEmpresa.Rows(0).Item("ConceptoAdicional")) Then
            ConceptoAdicional = TablaEmpresa.Rows(0).Item("ConceptoAdicional")
        Else
            ConceptoAdicional = 0
        End If


        Dim Tablaperiodo As DataTable = New DataTable
        Dim comandoperiodo As SqlCommand = New SqlCommand("select [tipo] from periodos where [empresa]=" & CodigoEmpresa & "", db)
        Dim Adaptadorperiodo As SqlDataAdapter = New SqlDataAdapter(comandoperiodo)

        Adaptadorperiodo.Fill(Tablaperiodo)

        ' The list is bound only when the company has periods. With none, cmbPeriodo keeps its
        ' previous items.
        If Tablaperiodo.Rows.Count <> 0 Then
            cmbPeriodo.DataSource = Tablaperiodo
            cmbPeriodo.ValueMember = "tipo"
        End If
        ' Setting Text after binding selects the matching "tipo" item when one exists.
        If Not IsDBNull(TablaEmpresa.Rows(0).Item("periodo")) Then
            cmbPeriodo.Text = TablaEmpresa.Rows(0).Item("periodo")
        End If


        Dim TablaMaxNum As DataTable = New DataTable
        ' A MAX query always returns one row, holding NULL when the company has no records in
        ' remesaDevoluciones. ToString turns that NULL into "", which leads to the value 1.
        Dim comandoMaxNum As SqlCommand = New SqlCommand("select max([codigo_remesa]) from remesaDevoluciones where CODIGO_EMPRESA=" & CodigoEmpresa & "", db)
        Dim AdaptadorMaxNum As SqlDataAdapter = New SqlDataAdapter(comandoMaxNum)

        AdaptadorMaxNum.Fill(TablaMaxNum)

        If TablaMaxNum.Rows.Count > 0 Then
            If TablaMaxNum.Rows(0).Item(0).ToString.Trim <> "" Then
                ' The string is converted to a number before adding, so a maximum of 41 gives 42.
                txtNRemesa.Text = TablaMaxNum.Rows(0).Item(0).ToString() + 1
            Else
                txtNRemesa.Text = 1
            End If
        Else
            txtNRemesa.Text = 1
        End If

        Exit Sub
Err_Modif:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub btnBuscarCodBanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuscarCodBanco.Click
        Try
            ' The grid is only hidden when it was opened at this button's position (86,130). A
            ' grid opened by another search is refilled instead. "And" evaluates both conditions.
            If gridBuscar.Visible = True And gridBuscar.Location = New Point(86, 130) Then
                gridBuscar.Visible = False
                Exit Sub
            End If
            '*************** Grid ******************
            Dim Tabla As New DataTable
            Dim Adaptador As SqlDataAdapter
            Dim Comando As New SqlCommand
            Comando.Connection = db
            ' Unbinds the previous result before the new search so stale rows are not kept.
            gridBuscar.DataSource = Nothing

            ' An empty code lists every bank of the company that has at least one row in
            ' AgenciasBancPropias. DISTINCT collapses banks with several branches into one row.
            If txtCodBanco.Text.Trim = "" Then
                Comando.CommandText = "Select distinct [ban2-cod] as Codigo,[ban2-nom] as Descripcion from TablaBan2 inner join AgenciasBancPropias on TablaBan2.[ban2-emp]=AgenciasBancPropias.empresa and TablaBan2.[ban2-cod]=AgenciasBancPropias.[ent-ban] where [ban2-emp]=" & CodigoEmpresa & " order by [ban2-cod]"
            Else
                ' A typed code must match exactly after trimming. The result is either that single
                ' bank or nothing.
                Comando.CommandText = "Select distinct [ban2-cod] as Codigo,[ban2-nom] as Descripcion from TablaBan2 inner join AgenciasBancPropias on TablaBan2.[ban2-emp]=AgenciasBancPropias.empresa and TablaBan2.[ban2-cod]=AgenciasBancPropias.[ent-ban] where [ban2-emp]=" & CodigoEmpresa & " and [ban2-cod] = @CodBanco order by [ban2-cod]"
                Comando.Parameters.AddWithValue("@CodBanco", Trim(txtCodBanco.Text))
            End If
            Adaptador = New SqlDataAdapter(Comando)
            Adaptador.Fill(Tabla)

            If Tabla.Rows.Count > 0 Then
                ' With no matches the grid is hidden instead of showing empty, which the else
                ' branch below also handles.
                gridBuscar.SetDataBinding(Tabla, "", True)
                gridBuscar.Location = New Point(86, 130)
                gridBuscar.Visible = True
            Else
                gridBuscar.DataSource = Nothing
                gridBuscar.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub
    Private Sub btnBuscarBanco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuscarBanco.Click
        Try
            ' This button uses (87,130), one pixel off the code search, so each button's toggle
            ' recognises only its own grid.
            If gridBuscar.Visible = True And gridBuscar.Location = New Point(87, 130) Then
                gridBuscar.Visible = False
                Exit Sub
            End If
            Dim Tabla As New DataTable
            Dim Adaptador As SqlDataAdapter
            Dim Comando As New SqlCommand
            Comando.Connection = db
            gridBuscar.DataSource = Nothing

            If txtBanco.Text.Trim = "" Then
                Comando.CommandText = "Select distinct [ban2-cod] as Codigo,[ban2-nom] as Descripcion from TablaBan2 inner join AgenciasBancPropias on TablaBan2.[ban2-emp]=AgenciasBancPropias.empresa and TablaBan2.[ban2-cod]=AgenciasBancPropias.[ent-ban] where [ban2-emp]=" & CodigoEmpresa & " order by [ban2-nom]"
            Else
                ' The trimmed text is wrapped in % on the server side, so "nac" matches any bank
                ' name containing it. Results are ordered by name rather than code.
                Comando.CommandText = "Select distinct [ban2-cod] as Codigo,[ban2-nom] as Descripcion from TablaBan2 inner join AgenciasBancPropias on TablaBan2.[ban2-emp]=AgenciasBancPropias.empresa and TablaBan2.[ban2-cod]=AgenciasBancPropias.[ent-ban] where [ban2-emp]=" & CodigoEmpresa & " and [ban2-nom] like '%' + @Banco + '%' order by [ban2-nom]"
                Comando.Parameters.AddWithValue("@Banco", Trim(txtBanco.Text))
            End If
            Adaptador = New SqlDataAdapter(Comando)
            Adaptador.Fill(Tabla)

            If Tabla.Rows.Count > 0 Then
                gridBuscar.SetDataBinding(Tabla, "", True)
                gridBuscar.Location = New Point(87, 130)
                gridBuscar.Visible = True
            Else
                gridBuscar.DataSource = Nothing
                gridBuscar.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub btnBuscarCodSucursal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuscarCodSucursal.Click
        Try
            ' A branch search needs a bank code first, because branches are filtered by [ent-ban].
            If txtCodBanco.Text = "" Then
                MessageBox.Show("Primero debe introducir un Banco", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                txtCodBanco.Focus()
                Exit Sub
            End If
            ' The position (86,156) marks a grid opened by this button, and a repeat click hides
            ' it.
            If gridBuscar.Visible = True And gridBuscar.Location = New Point(86, 156) Then
                gridBuscar.Visible = False
                Exit Sub
            End If
            Dim Tabla As New DataTable
            Dim Adaptador As SqlDataAdapter
            Dim Comando As New SqlCommand
            Comando.Connection = db
            gridBuscar.DataSource = Nothing

            If txtCodSucursal.Text.Trim = "" Then
                ' With no branch code, all branches of the chosen bank are listed, ordered by
                ' Agencia.
                Comando.CommandText = "Select Agencia as Codigo,[Nom-Agen] as Descripcion from Agenciasbancpropias where empresa=" & CodigoEmpresa & " and [ent-ban]=@CodBanco order by Agencia"
                Comando.Parameters.AddWithValue("@CodBanco", txtCodBanco.Text)
            Else
                ' A typed branch code must match exactly within the chosen bank. The bank code
                ' here is passed without trimming, unlike the branch code.
                Comando.CommandText = "Select Agencia as Codigo,[Nom-Agen] as Descripcion from Agenciasbancpropias where empresa=" & CodigoEmpresa & " and [ent-ban]=@CodBanco and Agencia = @CodSucursal order by Agencia"
                Comando.Parameters.AddWithValue("@CodBanco", txtCodBanco.Text)
                Comando.Parameters.AddWithValue("@CodSucursal", Trim(txtCodSucursal.Text))
            End If
            Adaptador = New SqlDataAdapter(Comando)
            Adaptador.Fill(Tabla)

            If Tabla.Rows.Count > 0 Then
                gridBuscar.SetDataBinding(Tabla, "", True)
                gridBuscar.Location = New Point(86, 156)
                gridBuscar.Visible = True
            Else
                gridBuscar.DataSource = Nothing
                gridBuscar.Visible = False
            End If
            ' Only this search brings the grid to the front, so it is drawn over the controls near
            ' the branch row.
            gridBuscar.BringToFront()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class

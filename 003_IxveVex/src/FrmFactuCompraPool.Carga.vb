Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine



Partial Public Class FrmFactuCompraPool
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The temporary table name joins the trimmed company and user codes, so each user of each
    ''' company gets a separate table; for company "01" and user "ANA" it is "TablaConceptos01ANA".
    ''' A failure at any step skips all later steps, including the combo defaults.
    ''' </summary>
    Private Sub FrmFactuCompraPool_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            '# Nombre de la tabla temporal de conceptos
            TablaConceptos = "TablaConceptos" & CodigoEmpresa.Trim & CodigoUsuario.Trim
            '# Crear la tabla temporal para la grid de conceptos
            CrearTemporalConceptos()
            GridConceptos.Enabled = False
            '# Cargar las cuentas contables en el combo de la grid
            cargarConboCodContable()
            '# Carga el dt para el control de navegación
            CargarNavegacion()
            '# Muestra los datos o prepara un registro para añadir uno
            If dtMover.Rows.Count > 0 Then
                ' Opens on the last invoice in Proveedor, Serie, NumeroFactura order, going
                ' through the button's Click event so it behaves as if the user had pressed it.
                Ultimo.PerformClick()
            Else
                '# Añadir la consulta de datos para el dataadapter
                cmdDatos = New SqlClient.SqlCommand("Select Empresa,Proveedor,Serie,NumeroFactura,CompraLiquidacion,FechaFactura,DesdeFecha,HastaFecha,PeriodoAño,PeriodoMes,Proceso,TipoFactura,SumaImportes,FormaPago,Domiciliacion,NumeroRecibo,Vencimiento,PorcentajeIva,ImporteIva,TotalFactura, Base1, Base2, Base3, PorcentajeIVA1, PorcentajeIVA2, PorcentajeIVA3, ImporteIVA1, ImporteIVA2, ImporteIVA3, Importe1, Importe2, Importe3, ISP1, ISP2, ISP3, Traspasado, CargoAbono,TipoEnergia,  PaisIBAN, DcIBAN from PoolComprasFacturasDatos where empresa=@Empresa ", db)
                '# Parametro de la consulta
                cmdDatos.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                '# Crear el dataadapter
                daDatos = New SqlClient.SqlDataAdapter(cmdDatos)
                '# Creamos la tabla
                dtDatos = New DataTable
                '# Rellenamos la tabla
                daDatos.Fill(dtDatos)
                '# Creamos el commandbuilder
                cbdatos = New SqlClient.SqlCommandBuilder(daDatos)
                '# Asignar la consulta de actualización al dataadapeter
                daDatos.UpdateCommand = cbdatos.GetUpdateCommand
                '# Asignar la consulta de insercción al dataadapter
                daDatos.InsertCommand = cbdatos.GetInsertCommand
            End If
            '# Por defecto se mostrará el ultimo año
            cmbAñoOMIE.SelectedIndex = 1
            ' Both combos must already hold items: index 1 needs at least two in cmbAñoOMIE and
            ' index 0 at least one here, or the setter throws and the Catch below shows the
            ' message.
            cmbProveedor.SelectedIndex = 0
        Catch ex As Exception
            MessageBox.Show(Err.Description, "Welnerio")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Each account is shown as "Codigo - Descripcion" and stored as the code alone; code 4000
    ''' described as Proveedores shows "4000 - Proveedores" and stores "4000". Items are appended,
    ''' so an empty ContaCuentas leaves the column without choices.
    ''' </summary>
    Private Sub cargarConboCodContable()
        Try
            '# Dataadapter y dataview para obtener las cuentas contables de la tabla 
            Dim cmd As New SqlClient.SqlCommand("Select * from ContaCuentas where empresa=@Empresa", db)
            '# Parametro de la consulta
            cmd.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            '# Crear el DataAdapter
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            '# Creamos la Tabla
            Dim dt As New DataTable
            '# Rellenamos la tabla
            da.Fill(dt)
            '# Valores del combo
            For Each r As DataRow In dt.Rows
                Dim item As New C1.Win.C1TrueDBGrid.ValueItem
                item.DisplayValue = r("Codigo").ToString & " - " & r("Descripcion").ToString
                item.Value = r("Codigo").ToString
                ' Column 5 must be the account-code column; the index is positional, so reordering
                ' the grid's columns moves these items elsewhere.
                GridConceptos.Columns(5).ValueItems.Values.Add(item)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Only the key columns are read; iMover is an index into this table, so the ORDER BY fixes
    ''' what first, previous, next and last mean.
    ''' </summary>
    Private Sub CargarNavegacion()
        Try 'Adaptadores necesarios para mover el registro actual
            cmdMover = New SqlClient.SqlCommand("Select Proveedor,Serie,NumeroFactura from PoolComprasFacturasDatos where empresa=@Empresa order by Proveedor,Serie,NumeroFactura", db)
            '# Parametro de la consulta
            cmdMover.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            '# Asignar la consulta al Adaptador
            daMover = New SqlClient.SqlDataAdapter(cmdMover)
            '# Creamos la tablas
            dtMover = New DataTable
            daMover.Fill(dtMover)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' On an empty table nothing happens, which keeps iMover from pointing past the rows.
    ''' </summary>
    Private Sub Primero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Primero.Click
        Try
            If dtMover.Rows.Count > 0 Then
                Me.iMover = 0
                Call Mostrardatos()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    Private Sub Ultimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ultimo.Click
        Try
            If dtMover.Rows.Count > 0 Then
                ' The count check above is needed because an empty table would give -1 here.
                Me.iMover = dtMover.Rows.Count - 1
                Call Mostrardatos()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Anterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Anterior.Click
        Try
            If dtMover.Rows.Count > 0 Then
                ' Stops at the first row instead of wrapping, so iMover never drops below 0.
                If Me.iMover <> 0 Then
                    Me.iMover = Me.iMover - 1
                    Call Mostrardatos()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Siguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Siguiente.Click
        Try
            If dtMover.Rows.Count > 0 Then
                ' Stops at the last row instead of wrapping, so iMover never reaches Rows.Count.
                If Me.iMover <> dtMover.Rows.Count - 1 Then
                    Me.iMover = Me.iMover + 1
                    Call Mostrardatos()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class

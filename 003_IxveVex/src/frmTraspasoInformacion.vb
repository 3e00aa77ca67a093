' Exports customer, supplier and purchase-invoice data to semicolon-separated CSV files that the
' user picks. The three export buttons follow the same path. Each asks for confirmation, then
' chooses a target through the shared SaveFile dialog. It runs a fixed SELECT against Datos.db
' into a DataTable, then builds the whole file in a StringBuilder and writes it in one call. The
' column aliases in each query become the CSV header, so renaming an alias changes the exported
' layout. Only the invoice export has two layouts, chosen by chkDesgloseFacturas.
Imports System.Data.SqlClient
Imports System.Text
Imports System.IO

Public Class frmTraspasoInformacion

    ''' <summary>
    ''' Closes the form, and shows any error raised while closing instead of letting it propagate.
    ''' </summary>
    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error GoTo L0

        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio") : Resume Next
    End Sub

    Private Sub btnExportarClientes_Click(sender As Object, e As EventArgs) Handles btnExportarClientes.Click
        Try
            ' Only OK continues. Cancel, or closing the box, leaves the handler before any dialog,
            ' query or file is touched.
            If MessageBox.Show("¿Desea exportar la información de clientes?", "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                Exit Sub
            End If

            ' The shared SaveFile dialog is set up again on every export so that the suggested
            ' name matches the data. If the user cancels it, nothing is queried or written.
            SaveFile.InitialDirectory = "C:\"
            SaveFile.FileName = "Clientes.csv" 'fichero de salida
            SaveFile.Filter = "Fichero CSV|*.csv"
            SaveFile.Title = "Guardar fichero"
            If (SaveFile.ShowDialog() = DialogResult.OK) Then
                Dim FicheroSalida As String = SaveFile.FileName
                Dim Sql As String


                ' Column aliases become the CSV header in this order. The null columns are
                ' placeholders that export as empty fields but keep the column count. LEFT JOINs
                ' keep clients that have no matching province, subscriber or agent, and leave
                ' those fields empty. Each join matches on the company column as well as the code.
                ' tablaprovincias is joined twice: prov for the main address and provSum for the
                ' fiscal one. Only the first four characters of the IBAN are exported.
                Sql = "Select [cli-cli] as CODIGO, [cli-nom] as NOMBRE, [cli-raz] as NOMBRE_FISCAL, [cli-dir] as DIRECCION , [cli-pob] as POBLACION, [cli-pos] as CP, " &
                        "prov.[prov-nom] as PROVINCIA, null as CODIGO_PAIS, [cli-tf1] as TELEFONO1, [cli-tf2] as TELEFONO2 , [cli-fax] as FAX, cli.[MovilFactu] as MOVIL, " &
                        "null as CONTACTO, null as CODIGO_SEGURO, null as IMPORTE_ASEGURADO, null OBSERVACIONES, [cli-cta] as CCC , [cli-pag] as CODIGO_FORMA_PAGO, " &
                        "null as DIA_PAGO1,null as DIA_PAGO2,null as DIA_PAGO3, [cli-ban] as BANCO_RECIBOS, cli.[DireccionSum] as DIRECCION_FISCAL, " &
                        "cli.[PoblacionSum] as POBLACION_FISCAL, provSum.[prov-nom] as PROVINCIA_FISCAL , cli.[CodPostalSum] as CP_FISCAL, null as NUEVO_CONTA, " &
                        "null as CTA_CLIENTE, null as CTA_CONTRAPARTIDA, null as DIRECCION_BANCO, null as EXENTO_IVA, cli.[FechaAlta] as FECHA_ALTA, " &
                        "[cli-cif] as NIF, null as PASSWORD_WEB, null as OBS_FACTURACION, null as AGRUPAR_REMESA, cli.[EmailFactu] as EMAIL , " &
                        "null as EXTRANJERO, null as EXTRANJERO_FISCAL, null as CODIGO_PAIS_FISCAL, null as PERSONA_CONTACTO, null as PERSONA_CONTACTO_MOVIL, " &
                        "null as PERSONA_CONTACTO_EMAIL , left(abonados.IBAN,4) as IBAN, abonados.CodigoBIC as BIC_SWIFT, Abonados.Agente as AGENTE_COMERCIAL_CODIGO, " &
                        "Agentes.Nombre as AGENTE_COMERCIAL_DESCRIPCION " &
                        " from TablaClientes cli " &
                        " left join tablaprovincias prov on cli.[cli-emp] = prov.[prov-emp] and cli.[cli-prov] = prov.[prov-cod] " &
                        " left join tablaprovincias provSum  on cli.[cli-emp] = provSum.[prov-emp] and cli.[ProvinciaSum] = provSum.[prov-cod] " &
                        " left join abonados on cli.[cli-emp] = Abonados.empresa and cli.[cli-cli] = abonados.codabonado " &
                        " left join Agentes on Abonados.empresa = Agentes.empresa and  Abonados.Agente = Agentes.Numero "

                ' The query runs and fills the table before the output file is opened. A database
                ' error therefore reaches the Catch without creating or overwriting the file.
                Dim comando As New SqlClient.SqlCommand(Sql, Datos.db)
                Dim adaptador As New SqlClient.SqlDataAdapter(comando)
                Dim Consulta As New DataTable
                adaptador.Fill(Consulta)

                ' False overwrites any existing file instead of appending to it. Encoding.UTF8
                ' makes StreamWriter write a byte order mark at the start.
                Using escritor As New StreamWriter(FicheroSalida, False, System.Text.Encoding.UTF8)
                ' The whole file is built in memory and written at once, so memory use grows with
                ' the number of rows.
                Dim linea As New Text.StringBuilder

                ' The header line puts a semicolon after every column name, so it ends with one
                ' too, e.g. CODIGO;NOMBRE;...;AGENTE_COMERCIAL_DESCRIPCION; followed by CRLF.
                For i As Integer = 0 To Consulta.Columns.Count - 1
                    linea.Append(Consulta.Columns(i).ColumnName & ";")
                Next
                linea.Append(Chr(13) & Chr(10))

                ' Data rows use the same layout, one line per row. An empty result gives a file
                ' that holds only the header line.
                For i As Integer = 0 To Consulta.Rows.Count - 1
                    For j As Integer = 0 To Consulta.Columns.Count - 1
                        ' Semicolons inside a value become commas so they cannot split the field,
                        ' e.g. "Calle A; 3" is written as "Calle A, 3;". DBNull becomes an empty
                        ' string, and dates and numbers take the current culture's format.
                        linea.Append(Consulta.Rows(i).Item(j).ToString.Replace(";", ",") & ";")
                    Next
                    linea.Append(Chr(13) & Chr(10))
                Next

                escritor.Write(linea.ToString)
                escritor.Flush()
                escritor.Close()
                End Using

                ' Shown only once the file has been written and closed.
                MessageBox.Show("Proceso completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If

        Catch ex As Exception
            ' Errors from the query or the file write end the export here and show the exception
            ' message.
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Follows the client export step for step; only the confirmation text, the suggested file name
    ''' and the query differ.
    ''' </summary>
    Private Sub btnExportarProveedores_Click(sender As Object, e As EventArgs) Handles btnExportarProveedores.Click
        Try
            If MessageBox.Show("¿Desea exportar la información de proveedores?", "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                Exit Sub
            End If

            SaveFile.InitialDirectory = "C:\"
            SaveFile.FileName = "Proveedores.csv" 'fichero de salida
            SaveFile.Filter = "Fichero CSV|*.csv"
            SaveFile.Title = "Guardar fichero"
            If (SaveFile.ShowDialog() = DialogResult.OK) Then
                Dim FicheroSalida As String = SaveFile.FileName
                Dim Sql As String


                ' Unlike the client query, this one has no joins. PROVINCIA holds the raw
                ' [pro-prov] value rather than a looked-up name, and there is no WHERE, so every
                ' supplier row is exported. IBAN keeps only its first four characters.
                Sql = "Select [pro-cod] as CODIGO, [pro-nom] as NOMBRE, [pro-cif] as NIF, [pro-dir] as DIRECCION , [pro-pob] as POBLACION, [pro-prov] as PROVINCIA, " &
                        "[pro-pos] as CP, [pro-tf1] as TELEFONO1, [pro-tf2] as TELEFONO2 , [pro-fax] as FAX, [pro-movil] as MOVIL, [pro-email] as EMAIL, " &
                        "[pro-BancoProveedor] as BANCO, [pro-CuentaProveedor] as CCC , [pro-codcon] as CTA_PROVEEDOR, null as NUEVO, null as NUM_PROVEEDOR, " &
                        "null as CODIGO_MEDIO_PAGO, null as OBSERVACIONES, null as EXENTO_IVA, [pro-pag] as CODIGO_FORMA_PAGO, null as CTA_CONTRAPARTIDA, " &
                        "null as TIENE_IRPF, null as ACTIVO, left([IBANCuentaProveedor],4) as IBAN, [CodigoBIC] as BIC_SWIFT, null as CALCULAR_VTOS_DIAS_NATURALES " &
                        " from TablaProveedores pro "

                Dim comando As New SqlClient.SqlCommand(Sql, Datos.db)
                Dim adaptador As New SqlClient.SqlDataAdapter(comando)
                Dim Consulta As New DataTable
                ' The table is filled before the file is opened, so a failed query leaves any
                ' existing file untouched.
                adaptador.Fill(Consulta)

                Using escritor As New StreamWriter(FicheroSalida, False, System.Text.Encoding.UTF8)
                Dim linea As New Text.StringBuilder

                For i As Integer = 0 To Consulta.Columns.Count - 1
                    linea.Append(Consulta.Columns(i).ColumnName & ";")
                Next
                linea.Append(Chr(13) & Chr(10))

                For i As Integer = 0 To Consulta.Rows.Count - 1
                    For j As Integer = 0 To Consulta.Columns.Count - 1
                        linea.Append(Consulta.Rows(i).Item(j).ToString.Replace(";", ",") & ";")
                    Next
                    linea.Append(Chr(13) & Chr(10))
                Next

                escritor.Write(linea.ToString)
                escritor.Flush()
                escritor.Close()
                End Using

                MessageBox.Show("Proceso completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Same export flow, but the query depends on chkDesgloseFacturas, so the column set of the CSV
    ''' changes with that checkbox.
    ''' </summary>
    Private Sub btnExportarFacturas_Click(sender As Object, e As EventArgs) Handles btnExportarFacturas.Click
        Try
            If MessageBox.Show("¿Desea exportar la información de Facturas de Compra?", "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                Exit Sub
            End If

            SaveFile.InitialDirectory = "C:\"
            SaveFile.FileName = "Facturas.csv" 'fichero de salida
            SaveFile.Filter = "Fichero CSV|*.csv"
            SaveFile.Title = "Guardar fichero"
            If (SaveFile.ShowDialog() = DialogResult.OK) Then
                Dim FicheroSalida As String = SaveFile.FileName
                Dim Sql As String

                ' Checked gives the itemised layout with three base/VAT pairs. Unchecked gives one
                ' summed IVA column and drops the bases. All other columns are the same in both,
                ' so the headers differ only in those fields.
                If chkDesgloseFacturas.Checked Then
                    ' isnull turns each missing base or VAT amount into 0, so every pair exports a
                    ' number instead of an empty field.
                    Sql = "Select null as CODIGO, Fecha as FECHA, Fecha as FECHA_EMISION, NumFactura as NUMERO , Proveedor as CODIGO_PROVEEDOR, tablaproveedores.[pro-nom] as NOMBRE, FPago as CODIGO_FORMA_PAGO, " &
                            "null as CODIGO_MEDIO_PAGO, null as BI , PorcentajeRetencion as PORCENTAJE_IRPF, ImporteRetencion as IRPF,  " &
                            "isnull(Base1,0) as Base1, isnull(ImporteIva1,0) as IVA1, isnull(Base2,0) as Base2, isnull(ImporteIva2,0) as IVA2," &
                            "isnull(Base3,0) as Base3, isnull(ImporteIva3,0) as IVA3,  " &
                            " Total as TOTAL, Vcto1 as VTO1, Vcto2 as VTO2, Vcto3 as VTO3  , Importe1 as IMPORTE_VTO1, Importe2 as IMPORTE_VTO2, " &
                            "Importe3 as IMPORTE_VTO3, null as PAGADO, null as FECHA_PAGO_VTO1, null as ABONO , null as TASAS, null as EXENTO_IVA, " &
                            "null as TIENE_IRPF, null as TIENE_RE, null as RE, null as TIPO_GASTO, null as CODIGO_DEPARTAMENTO, null as MODELO_IRPF, codigocontable as CODIGO_CONTABLE " &
                            " from FacturaProv " &
                            " left join TablaProveedores on FacturaProv.Empresa = TablaProveedores.[pro-emp] and FacturaProv.Proveedor = TablaProveedores.[pro-cod] "

                Else
                    ' The three VAT amounts are wrapped in isnull because adding a NULL in SQL
                    ' gives NULL. For example, 21, NULL and 4 give IVA 25 rather than an empty
                    ' field.
                    Sql = "Select null as CODIGO, Fecha as FECHA, Fecha as FECHA_EMISION, NumFactura as NUMERO , Proveedor as CODIGO_PROVEEDOR, tablaproveedores.[pro-nom] as NOMBRE, FPago as CODIGO_FORMA_PAGO, " &
                            "null as CODIGO_MEDIO_PAGO, null as BI , PorcentajeRetencion as PORCENTAJE_IRPF, ImporteRetencion as IRPF, " &
                            "isnull(ImporteIva1,0)+isnull(ImporteIva2,0)+isnull(ImporteIva3,0) as IVA, " &
                            "Total as TOTAL, Vcto1 as VTO1, Vcto2 as VTO2, Vcto3 as VTO3  , Importe1 as IMPORTE_VTO1, Importe2 as IMPORTE_VTO2, " &
                            "Importe3 as IMPORTE_VTO3, null as PAGADO, null as FECHA_PAGO_VTO1, null as ABONO , null as TASAS, null as EXENTO_IVA, " &
                            "null as TIENE_IRPF, null as TIENE_RE, null as RE, null as TIPO_GASTO, null as CODIGO_DEPARTAMENTO, null as MODELO_IRPF, codigocontable as CODIGO_CONTABLE " &
                            " from FacturaProv " &
                            " left join TablaProveedores on FacturaProv.Empresa = TablaProveedores.[pro-emp] and FacturaProv.Proveedor = TablaProveedores.[pro-cod] "
                End If

                ' Runs whichever of the two queries was chosen. The writer below handles both
                ' layouts because it reads the column list from the table rather than from a fixed
                ' list.
                Dim comando As New SqlClient.SqlCommand(Sql, Datos.db)
                Dim adaptador As New SqlClient.SqlDataAdapter(comando)
                Dim Consulta As New DataTable
                adaptador.Fill(Consulta)

                Using escritor As New StreamWriter(FicheroSalida, False, System.Text.Encoding.UTF8)
                Dim linea As New Text.StringBuilder

                For i As Integer = 0 To Consulta.Columns.Count - 1
                    linea.Append(Consulta.Columns(i).ColumnName & ";")
                Next
                linea.Append(Chr(13) & Chr(10))

                For i As Integer = 0 To Consulta.Rows.Count - 1
                    For j As Integer = 0 To Consulta.Columns.Count - 1
                        ' The same escaping as the other exports: a semicolon in an invoice number
                        ' or supplier name becomes a comma.
                        linea.Append(Consulta.Rows(i).Item(j).ToString.Replace(";", ",") & ";")
                    Next
                    linea.Append(Chr(13) & Chr(10))
                Next

                escritor.Write(linea.ToString)
                escritor.Flush()
                escritor.Close()
                End Using

                MessageBox.Show("Proceso completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
End Class

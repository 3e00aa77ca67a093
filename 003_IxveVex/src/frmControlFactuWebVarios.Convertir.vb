' Exports the invoices selected in the grid to PDF files with Crystal Reports and records each
' result in FacturasPDFClientesVarios. It first copies the header rows of every selected invoice
' into a temporary table, and loads the company data and the invoice texts once. For each invoice
' it then recreates the view impfacturas over that table, loads or reuses the report template,
' binds the data tables and exports the PDF. Errors do not stop the batch; they are gathered into
' a log. The two smaller handlers only redisplay the grid when a sort or filter option is clicked.
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports System.IO

Partial Public Class frmControlFactuWebVarios
    Inherits System.Windows.Forms.Form


    Private Sub Convertir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Convertir.Click
        ' On any error the handler below records the error and resumes at the next statement. A
        ' failing invoice therefore does not abort the batch, and ErrorActual makes that invoice's
        ' status row be cleared instead of filled.
        On Error GoTo ERR

        If gridDatos.SelectedRows.Count = 0 Then
            MessageBox.Show("No tiene seleccionada ninguna Factura", "Welnerio")
            Exit Sub
        End If
        Dim msgerr As String = ""
        Dim bError As Boolean = False

        ' Any answer other than Yes cancels the whole export.
        If MessageBox.Show("¿Desea generar los PDF de las Facturas Seleccionadas?", "Welnerio", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Exit Sub

        Dim TipoReport As String = "Y"
        Dim query As String = ""
        Dim rptActual As String = ""
        Dim formulae As String = "formula33Alb"

        'Proceso en lote de todas las facturas seleccionadas
        pbr.Value = 0
        ' The maximum is the selection count, and the value advances to I+1 for each invoice, so
        ' the bar is full after the last one.
        pbr.Maximum = gridDatos.SelectedRows.Count
        PanelInformacion.Visible = True
        PanelInformacion.BringToFront()
        PanelInformacion.Refresh()

        Dim cmd As New SqlCommand
        cmd.Connection = db

        Dim rptactual2 As String = ""
        Dim rpt As ReportDocument = Nothing

        ' The company and user codes in the name keep runs by different users apart. The table is
        ' dropped first in case an earlier run left it behind.
        Dim tmp As String = "TmpControlFactuWebVarios" & CodigoEmpresa.Trim & CodigoUsuario.Trim
        Datos.BorrarTabla(tmp)

        Dim filtro As String = ""
        'para disminuir el tiempo de ejecución de esta nueva pantalla con muchos registros
        'primero se crea una tabla temporal con todas las cabeceras que puedan venir
        'y se sacan los datos durante la ejecución, para no hacer todo el rato select de esa viejota
        For I As Integer = 0 To gridDatos.SelectedRows.Count - 1

            ' Example: selecting invoice 5 of client 10 and invoice 7 of client 12 builds " and
            ' ((fac_numero=5 and fac_cliente=10) or (fac_numero=7 and fac_cliente=12))". The final
            ' ")" appended after the loop closes the leading "((".
            If I = 0 Then
                filtro = " and ((Facturas_Cabecera.fac_numero=" & dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Factura") & " and Facturas_Cabecera.fac_cliente=" & dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Cliente") & ")"
            Else
                filtro = filtro & " or (Facturas_Cabecera.fac_numero=" & dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Factura") & " and Facturas_Cabecera.fac_cliente=" & dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Cliente") & ")"
            End If


        Next
        filtro = filtro & ")"

        ' SELECT INTO creates the temporary table from the invoice headers. It adds the
        ' administrator name and the delivery address, matched on company, client and address
        ' order.
        query = "select Facturas_Cabecera.*,Administradores.[Ad-Nombre],[domenv-nom],[domenv-dir],[domenv-pob] into " & tmp & "  From (facturas_cabecera Left Join Administradores On (Facturas_Cabecera.[FAC_EMPRESA]=Administradores.[Ad-Empresa]) And (Facturas_Cabecera.[FAC_ADMINISTRADOR]=Administradores.[Ad-Codigo]))  left join Tabladomenv on Facturas_Cabecera.fac_empresa=Tabladomenv.[domenv-emp] and Facturas_Cabecera.fac_cliente=Tabladomenv.[domenv-cli] and Facturas_CAbecera.[Fac_numdir]=Tabladomenv.[domenv-ord] "

        query = query & " WHERE Facturas_Cabecera.fac_empresa= " & Datos.CodigoEmpresa & " " & filtro & " "
        cmd.CommandText = query
        If db.State <> ConnectionState.Open Then db.Open()
        ' A timeout of 0 lets the command run without a time limit.
        cmd.CommandTimeout = 0
        cmd.ExecuteNonQuery()

        'datos empresa
        Dim cmddat As New SqlCommand("SELECT * FROM EMPRESA where codigoempresa=@empresa", Datos.db)
        cmddat.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
        Dim dataAdapterdat As New SqlDataAdapter(cmddat)
        Dim dtdatosEmpresa As New DataTable
        dataAdapterdat.Fill(dtdatosEmpresa)

        Dim cmdtxt As New SqlCommand("SELECT * FROM TEXTOFACTURA where empresa=@empresa", Datos.db)
        cmdtxt.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)
        Dim dataAdaptertxt As New SqlDataAdapter(cmdtxt)
        Dim dtdatostxt As New DataTable
        dataAdaptertxt.Fill(dtdatostxt)

        For I = 0 To gridDatos.SelectedRows.Count - 1
            ' rbNormal picks the "derechos" template together with the ConFacturasDerechos source
            ' further down. Otherwise the base template and ConFacturas are used. The initial
            ' "formula33Alb" value is always replaced here.
            If rbNormal.Checked Then
                formulae = "formula33derechos"
            Else
                formulae = "formula33"
            End If

            ' When VariosTipoReport() returns 1, the row's VariosTipoReport column picks a
            ' template variant. An empty value, or any other return, falls back to "A", the
            ' unsuffixed file.
            If VariosTipoReport() = 1 Then
                If dtdatos.Rows(gridDatos.SelectedRows(I)).Item("VariosTipoReport").ToString <> "" Then
                    TipoReport = dtdatos.Rows(gridDatos.SelectedRows(I)).Item("VariosTipoReport")
                Else
                    TipoReport = "A"
                End If
            Else
                TipoReport = "A"
            End If
            rptActual = GLB_RPTRUT & formulae & ".rpt"

            If TipoReport <> "A" Then

                ' Example: GLB_RPTRUT & "formula33.rpt" with type "B" drops the 4-character ".rpt"
                ' and becomes GLB_RPTRUT & "formula33B.rpt".
                rptActual = rptActual.Substring(0, rptActual.Length - 4) & TipoReport & ".rpt"

            End If


            Me.lblProgreso.Text = "Cargando Plantilla de Factura ..."
            Me.PanelInformacion.Refresh()
            Me.lblProgreso.Refresh()
            ' The template is loaded only when its path differs from the previous invoice's, and
            ' the old document is disposed before the new one is created.
            If rptactual2 <> rptActual Then
                rptactual2 = rptActual
                If rpt IsNot Nothing Then rpt.Dispose()
                rpt = New ReportDocument
                rpt.Load(rptActual)
            End If


            Me.lblProgreso.Text = "Procesando Factura " & (I + 1) & " de " & gridDatos.SelectedRows.Count & " ..."
            Me.lblProgreso.Refresh()

            ' This is reset for each invoice so the status update below reflects only this
            ' invoice's errors.
            ErrorActual = False

            'para las lineas
            Dim codigo As Integer = dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Factura")
            Dim cliente As Integer = dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Cliente")
            Dim ultMes As String = ""

            FactuActual = codigo
            ClienteActual = cliente

            pbr.Value = I + 1
            Me.Label2.Refresh()

            ' The view is dropped and rebuilt for every invoice so it holds only the current
            ' client and invoice rows taken from the temporary table.
            Datos.BorrarVista("impfacturas")

            'primero creamos vista para imprimir:
            'las lineas de este cliente y albaran
            query = "Select * from " & tmp & "  where fac_cliente=" & cliente & " and fac_numero=" & codigo & ""
            cmd.CommandText = "CREATE VIEW impfacturas AS " & query & ""
            If db.State <> ConnectionState.Open Then db.Open()
            cmd.CommandTimeout = 0
            cmd.ExecuteNonQuery()

            'grabar la factura
            Dim pathfact As String = AppPath(False) & "\FacturasPDF"
            ' MkDir creates one level at a time, so the parent FacturasPDF folder is made before
            ' DerechosyVarios.
            If Not Directory.Exists(pathfact) Then
                MkDir(pathfact)
            End If
            pathfact = AppPath(False) & "\FacturasPDF\DerechosyVarios"
            If Not Directory.Exists(pathfact) Then
                MkDir(pathfact)
            End If
            ' Files are named client_invoice.pdf, and any existing file is deleted before the
            ' export writes it again.
            Dim nomfich As String = pathfact & "\" & cliente & "_" & codigo & ".pdf"
            If Dir(nomfich) <> "" Then Kill(nomfich)

            Dim cmdconfac As SqlCommand
            If rbNormal.Checked Then
                cmdconfac = New SqlCommand("SELECT * FROM ConFacturasDerechos where fac_empresa=@empresa", Datos.db)
            Else
                cmdconfac = New SqlCommand("SELECT * FROM ConFacturas where fac_empresa=@empresa", Datos.db)

            End If
            cmdconfac.Parameters.AddWithValue("@empresa", Datos.CodigoEmpresa)

            Dim dataAdapterconfac As New SqlDataAdapter(cmdconfac)
            Dim dtdatosconfac As New DataTable
            dataAdapterconfac.Fill(dtdatosconfac)

            ' Table indexes 0, 1 and 2 must match the order of the tables defined in the loaded
            ' template.
            rpt.Database.Tables(0).SetDataSource(dtdatosconfac)

            rpt.Database.Tables(1).SetDataSource(dtdatosEmpresa)
            rpt.Database.Tables(2).SetDataSource(dtdatostxt)
            ' The CON formula receives a quoted string literal, 'S' or 'N', according to optCon.
            If optCon.Checked Then
                rpt.DataDefinition.FormulaFields("CON").Text = "'S'"
            Else
                rpt.DataDefinition.FormulaFields("CON").Text = "'N'"
            End If

            rpt.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, nomfich)


            ' On success the stored row gets the PDF path, today's date as dd/MM/yyyy and the
            ' user; after an error its fields are cleared. The row is matched by company and
            ' invoice number only.
            If Not ErrorActual Then

                Dim cmdupdate As New SqlCommand("UPDATE FacturasPDFClientesVarios SET NOMBREPDF=@nombre,FECHAGENERADO=@fecha, GESTORGENERADO=@gestor WHERE EMPRESA=@empresa AND FACTURA=@factura ", Datos.db)
                cmdupdate.Parameters.AddWithValue("@nombre", nomfich)
                cmdupdate.Parameters.AddWithValue("@fecha", Format(Date.Parse(Now), "dd/MM/yyyy"))
                cmdupdate.Parameters.AddWithValue("@gestor", CodigoUsuario)
                cmdupdate.Parameters.AddWithValue("@empresa", CodigoEmpresa)
                cmdupdate.Parameters.AddWithValue("@factura", codigo)
                If db.State <> ConnectionState.Open Then db.Open()
                cmdupdate.ExecuteNonQuery()

            Else
                Dim cmdupdate As New SqlCommand("UPDATE FacturasPDFClientesVarios SET NOMBREPDF='',FECHAGENERADO=null, GESTORGENERADO=null WHERE EMPRESA=@empresa AND FACTURA=@factura ", Datos.db)
                cmdupdate.Parameters.AddWithValue("@empresa", CodigoEmpresa)
                cmdupdate.Parameters.AddWithValue("@factura", codigo)
                If db.State <> ConnectionState.Open Then db.Open()
                cmdupdate.ExecuteNonQuery()

            End If

            ' References to the per-invoice objects are released and a collection is forced on
            ' every iteration.
            cmdconfac = Nothing
            dataAdapterconfac = Nothing
            dtdatosconfac = Nothing
            GC.Collect()

        Next

        ' After the loop the last loaded template is disposed, and the view and the temporary
        ' table are dropped.
        rpt.Dispose()
        GC.Collect()

        cmddat = Nothing
        dataAdapterdat = Nothing
        dtdatosEmpresa = Nothing
        rpt = Nothing
        Datos.BorrarVista("impfacturas")
        Datos.BorrarTabla(tmp)

        If bError = True Then

            ' Without an append flag the log is overwritten on each run. It is then opened with
            ' the program associated with .txt files.
            Dim sw As New StreamWriter(AppPath(True) & "logExportacionPDF.txt")
            sw.WriteLine(msgerr)
            sw.Flush()
            sw.Close()

            MessageBox.Show("Se produjo algún error durante el proceso, puede consultar el log en: " & AppPath(True) & "logExportacionPDF.txt", "Welnerio")
            Process.Start(AppPath(True) & "logExportacionPDF.txt")

        Else
            MessageBox.Show("Proceso Terminado Correctamente", "Welnerio")

        End If

        PanelInformacion.Visible = False
        ' The grid is reloaded so the updated PDF status of each invoice is shown.
        MostrarDatos()

        Exit Sub
ERR:
        bError = True
        ErrorActual = True
        ' One line is added per error, naming the client and invoice being processed at that
        ' moment.
        msgerr = msgerr & "Cliente: " & ClienteActual & ", Factura:" & FactuActual & ". " & Err.Description & vbCrLf
        Resume Next


    End Sub

    ''' <summary>
    ''' Every sort option reloads the grid through MostrarDatos. An error is shown in a message box
    ''' and execution continues.
    ''' </summary>
    Private Sub ordenCliente_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ordenFactura.Click, ordenFechaFactura.Click, ordenCliente.Click

        On Error GoTo ERR
        MostrarDatos()
        Exit Sub
ERR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' The sent, pending and all filters likewise just reload the grid.
    ''' </summary>
    Private Sub filtroEmail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles filtroEnviadas.Click, filtroPendientes.Click, filtroTodas.Click
        On Error GoTo ERR
        MostrarDatos()
        Exit Sub
ERR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
End Class

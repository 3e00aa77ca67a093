' Prepares the invoice XML import form: on load it makes sure the working folders exist, creates
' the background workers, turns the incidence filter text into a code, fills the period filter
' from the database, and then starts loading the grid in the background. The import button copies
' the current filter choices into form fields again and starts the default import worker.
' borrarFicheros empties the XML folder of its XML files. The folder paths, the incidence code and
' the invoice type text are held in shared form fields, so they are set before any worker is
' started.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.IO

Partial Public Class FacturasXml
    Inherits System.Windows.Forms.Form


    Private Sub Facturas_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Each folder is created only if it is missing, so reopening the form keeps any files
        ' already in it.
        If Not Directory.Exists(AppPath(True) & "FacturasXML") Then
            Directory.CreateDirectory(AppPath(True) & "FacturasXML")
        End If
        If Not Directory.Exists(AppPath(True) & "FacturasVariosXML") Then
            Directory.CreateDirectory(AppPath(True) & "FacturasVariosXML")
        End If
        carpetaXML = AppPath(True) & "FacturasXML"

        If Not Directory.Exists(AppPath(True) & "Temporal") Then
            Directory.CreateDirectory(AppPath(True) & "Temporal")
        End If
        ' The Date values are turned into text in the current culture's format, with the time part
        ' dropped.
        tbDesde.Text = tpDesde.Value.Date
        tbHasta.Text = tpHasta.Value.Date
        carpetaTemporal = AppPath(True) & "Temporal"

        ' New workers are created on every load, and each is started only after the buttons are
        ' locked.
        CargarGridbg = New BackgroundWorker
        ImportaDefectobg = New BackgroundWorker
        ImportaSeleccionbg = New BackgroundWorker
        ProcesaFicherobg = New BackgroundWorker

        Panel10.Visible = True
        ' The combo text is copied into a field so that the code which runs later reads a fixed
        ' value rather than the control.
        cbTipoFacturaText = cbTipoFactura.Text
        ' "Todas" stores the string "%", and every other entry stores a number from 1 to 19. Text
        ' that matches no case leaves codIncidencia with its previous value.
        Select Case cbTipoIncidencia.Text
            Case "Todas"
                codIncidencia = "%"
            Case "Distribuidora origen inexistente"
                codIncidencia = 1
            Case "Comercializadora destino inexistente"
                codIncidencia = 2
            Case "Cups inexistente"
                codIncidencia = 3
            Case "Cliente sin lecturas en el sistema"
                codIncidencia = 4
            Case "Cliente con lectura anterior diferente"
                codIncidencia = 5
            Case "Base + Iva <> Total"
                codIncidencia = 6
            Case "Iva = 0"
                codIncidencia = 7
            Case "Contador diferente al instalado"
                codIncidencia = 8
            Case "Recargo ICP"
                codIncidencia = 9
            Case "Abonos/Rectificativas"
                codIncidencia = 10
            Case "Lectura mensual en cliente bimestral"
                codIncidencia = 11
            Case "Lectura inicial grabada"
                codIncidencia = 12
            Case "Potencia-Maxim-Tarifa <> Contrato"
                codIncidencia = 13
            Case "Ajuste de KWh"
                codIncidencia = 14
            Case "Alta Medida en Baja"
                codIncidencia = 15
            Case "Consumo Total diferente Consumos Individuales"
                codIncidencia = 16
            Case "Potencia <> Contrato"
                codIncidencia = 17
            Case "Maxim-Tarifa <> Contrato"
                codIncidencia = 18
            Case "Inspección-Lectura Adicional Existente"
                codIncidencia = 19
        End Select

        CmdPeriodos = New SqlCommand("Select Tipo,Descripcion from Periodos where empresa=@Empresa order by Tipo", db)
        ' The trimmed company code text is converted to an int when the command runs, so it must
        ' contain a number.
        CmdPeriodos.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
        daPeriodos = New SqlDataAdapter(CmdPeriodos)
        dtPeriodos = New DataTable
        ' Fill opens the connection itself if it is closed, and closes it again afterwards.
        daPeriodos.Fill(dtPeriodos)

        ComboPeriodo.Items.Add("Todos")

        For i As Integer = 0 To dtPeriodos.Rows.Count - 1
            ComboPeriodo.Items.Add(dtPeriodos.Rows(i).Item("Descripcion").ToString)
        Next
        ComboPeriodo.Text = "Todos"

        bloqueaBotones()
        ' RunWorkerAsync throws if this worker is already busy, so the buttons are locked before
        ' it is called.
        CargarGridbg.RunWorkerAsync()

        Me.ToolTip1.SetToolTip(Me.btnFiltrar, "Filtrar")

    End Sub

    Private Sub btnImportaDefecto_Click(sender As Object, e As EventArgs) Handles btnImportaDefecto.Click
        accion = "Importando..."
        lbCargando.Text = accion
        Panel10.Visible = True
        cbTipoFacturaText = cbTipoFactura.Text
        ' The counter is reset for each import, so the count starts again from zero.
        numImportados = 0
        ' This repeats the mapping used on load, so a filter changed after loading is picked up
        ' before the import starts.
        Select Case cbTipoIncidencia.Text
            Case "Todas"
                codIncidencia = "%"
            Case "Distribuidora origen inexistente"
                codIncidencia = 1
            Case "Comercializadora destino inexistente"
                codIncidencia = 2
            Case "Cups inexistente"
                codIncidencia = 3
            Case "Cliente sin lecturas en el sistema"
                codIncidencia = 4
            Case "Cliente con lectura anterior diferente"
                codIncidencia = 5
            Case "Base + Iva <> Total"
                codIncidencia = 6
            Case "Iva = 0"
                codIncidencia = 7
            Case "Contador diferente al instalado"
                codIncidencia = 8
            Case "Recargo ICP"
                codIncidencia = 9
            Case "Abonos/Rectificativas"
                codIncidencia = 10
            Case "Lectura mensual en cliente bimestral"
                codIncidencia = 11
            Case "Lectura inicial grabada"
                codIncidencia = 12
            Case "Potencia-Maxim-Tarifa <> Contrato"
                codIncidencia = 13
            Case "Ajuste de KWh"
                codIncidencia = 14
            Case "Alta Medida en Baja"
                codIncidencia = 15
            Case "Consumo Total diferente Consumos Individuales"
                codIncidencia = 16
            Case "Potencia <> Contrato"
                codIncidencia = 17
            Case "Maxim-Tarifa <> Contrato"
                codIncidencia = 18
            Case "Inspección-Lectura Adicional Existente"
                codIncidencia = 19
        End Select
        bloqueaBotones()
        ImportaDefectobg.RunWorkerAsync()
    End Sub

    Public Sub borrarFicheros()
        ' Only .xml files directly inside carpetaXML are removed. Subfolders and FacturasVariosXML
        ' are left alone, and the files skip the recycle bin. A dialog appears only if a delete
        ' fails.
        For Each foundFile As String In My.Computer.FileSystem.GetFiles(carpetaXML, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
            My.Computer.FileSystem.DeleteFile(foundFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next
    End Sub

End Class

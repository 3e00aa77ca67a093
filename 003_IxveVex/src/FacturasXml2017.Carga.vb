' Prepares the invoice XML import form and starts its background work. On load it makes sure the
' working folders exist under the application path. It reads the company's billing settings to set
' exactly one of the flags II, IE and EI, fills the period filter and starts the grid-loading
' worker. The import button takes the current invoice-type and incident-type choices again and
' starts the default import worker instead. Both paths copy those choices into fields and call
' bloqueaBotones before starting a worker, so the fields already hold the current selection when
' the worker begins.
Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid
Imports System.IO
Imports INFORMES.clsInforme
Imports Newtonsoft
Imports ClosedXML.Excel
Imports System.Math
Imports CrystalDecisions.CrystalReports.Engine
Imports System.ComponentModel

Partial Public Class FacturasXml2017
    Inherits System.Windows.Forms.Form

    Private Sub Facturas_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Each folder is created only when it is absent, and Directory.CreateDirectory also
        ' creates any missing parent folders, so repeated loads leave existing folders and their
        ' files untouched.
        If Not Directory.Exists(AppPath(True) & "FacturasXML") Then
            Directory.CreateDirectory(AppPath(True) & "FacturasXML")
        End If

        If Not Directory.Exists(AppPath(True) & "FacturasVariosXML") Then
            Directory.CreateDirectory(AppPath(True) & "FacturasVariosXML")
        End If

        ' Stores the path checked just above, so the folder is known to exist whenever this field
        ' is used after Load.
        carpetaXML = AppPath(True) & "FacturasXML"

        If Not Directory.Exists(AppPath(True) & "Temporal") Then
            Directory.CreateDirectory(AppPath(True) & "Temporal")
        End If

        ' The dates are converted to text using the current culture's format, so the boxes start
        ' with the pickers' initial dates and no time part.
        tbDesde.Text = tpDesde.Value.Date
        tbHasta.Text = tpHasta.Value.Date

        carpetaTemporal = AppPath(True) & "Temporal"


        ' New workers are created on every load, and each RunWorkerAsync call returns at once
        ' while the work continues off the UI thread.
        CargarGridbg = New System.ComponentModel.BackgroundWorker
        ImportaDefectobg = New System.ComponentModel.BackgroundWorker
        ImportaSeleccionbg = New System.ComponentModel.BackgroundWorker
        ProcesaFicherobg = New System.ComponentModel.BackgroundWorker

        Panel10.Visible = True

        ' Copies the combo text into a field here, so later changes to the combo do not affect it
        ' until it is copied again.
        cbTipoFacturaText = cbTipoFactura.Text

        ' "Todas" stores the text "%" and every other listed incident stores its number from 1 to
        ' 26, for example "Iva = 0" gives 7. There is no Case Else, so any unlisted text leaves
        ' codIncidencia at its previous value.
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
            Case "Fichero sin Medidas"
                codIncidencia = 20
            Case "Regularizadora"
                codIncidencia = 21
            Case "Complementaria"
                codIncidencia = 22
            Case "Reactiva en Tarifa no Aplicable"
                codIncidencia = 23
            Case "Cambio de Equipo"
                codIncidencia = 24
            Case "Autoconsumo <> Contrato"
                codIncidencia = 25
            Case "Coeficiente Reparto <> Existente"
                codIncidencia = 26
        End Select

        ' ISNULL turns missing settings into empty values. @Empresa is typed Int while
        ' CodigoEmpresa is trimmed text, which ADO.NET converts when the query runs.
        CmdPeriodos = New SqlCommand("Select isnull(ModoFact,'') as ModoFact,isnull(ultimoDia,'') as UltimoDia from empresa  where codigoempresa=@Empresa", db)
        CmdPeriodos.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim()

        daPeriodos = New SqlDataAdapter(CmdPeriodos)
        dtPeriodos = New DataTable
        daPeriodos.Fill(dtPeriodos)

        ' Exactly one flag ends True. ModoFact "A" selects II whatever UltimoDia holds. Otherwise
        ' UltimoDia equal to 1 selects EI, and any other value, or no company row, selects IE. For
        ' example, ModoFact "M" with UltimoDia 1 gives EI.
        If dtPeriodos.Rows.Count <> 0 Then

            If dtPeriodos.Rows(0)("ModoFact") = "A" Then
                II = True
                IE = False
                EI = False
            Else

                If dtPeriodos.Rows(0)("Ultimodia") = 1 Then
                    EI = True
                    II = False
                    IE = False
                Else
                    IE = True
                    II = False
                    EI = False
                End If
            End If
        Else
            IE = True
            II = False
            EI = False
        End If

        ' Reuses the command, adapter and table for a second query; the first result is no longer
        ' needed once the flags are set.
        CmdPeriodos = New SqlCommand("Select Tipo,Descripcion from Periodos where empresa=@Empresa order by Tipo", db)
        CmdPeriodos.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim()

        daPeriodos = New SqlDataAdapter(CmdPeriodos)
        dtPeriodos = New DataTable
        daPeriodos.Fill(dtPeriodos)

        ComboPeriodo.Items.Add("Todos")

        For i As Integer = 0 To dtPeriodos.Rows.Count - 1

            ComboPeriodo.Items.Add(dtPeriodos.Rows(i)("Descripcion").ToString)

        Next


        ComboPeriodo.Text = "Todos"


        ' RunWorkerAsync raises an InvalidOperationException if the worker is already busy; here
        ' the worker was just created, so it is idle.
        bloqueaBotones()
        CargarGridbg.RunWorkerAsync()

        ToolTip1.SetToolTip(Me.btnFiltrar, "Filtrar")

    End Sub

    ''' <summary>
    ''' Repeats the filter capture done in Load, so the import uses the choices current at click
    ''' time. numImportados is reset so it counts only this run.
    ''' </summary>
    Private Sub btnImportaDefecto_Click(sender As Object, e As EventArgs) Handles btnImportaDefecto.Click

        accion = "Importando..."
        lbCargando.Text = accion
        Panel10.Visible = True

        cbTipoFacturaText = cbTipoFactura.Text

        numImportados = 0

        ' Uses the same text-to-code mapping as Load, including "%" for "Todas" and keeping the
        ' previous code for unlisted text.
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
            Case "Fichero sin Medidas"
                codIncidencia = 20
            Case "Regularizadora"
                codIncidencia = 21
            Case "Complementaria"
                codIncidencia = 22
            Case "Reactiva en Tarifa no Aplicable"
                codIncidencia = 23
            Case "Cambio de Equipo"
                codIncidencia = 24
            Case "Autoconsumo <> Contrato"
                codIncidencia = 25
            Case "Coeficiente Reparto <> Existente"
                codIncidencia = 26
        End Select

        ' bloqueaBotones runs before the worker starts, as in Load; clicking again while
        ' ImportaDefectobg is still busy would make RunWorkerAsync throw.
        bloqueaBotones()
        ImportaDefectobg.RunWorkerAsync()

    End Sub


End Class

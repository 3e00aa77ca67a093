' Prepares the invoice screen when it opens. It makes sure the working folders exist under the
' application path and seeds the date text boxes. It turns the chosen incidence description into a
' code and sets three billing-mode flags from the company row, exactly one of which ends up true.
' It then fills the period combo from the Periodos table and starts the grid load on a background
' worker. The workers are created before the final RunWorkerAsync call, which needs them to exist.
Imports IxveVex.Funciones
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.IO
Imports C1.Win.C1TrueDBGrid
Imports C1.Win.C1Command
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Runtime.ConstrainedExecution

Partial Public Class FacturasXmlTD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so handlers can attach to this grid through Handles clauses.
    ''' </summary>
    Private WithEvents gridDatos As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    Private Sub Facturas_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Checking first keeps repeated opens from touching existing folders; CreateDirectory also
        ' builds any missing parent folders.
        If Not Directory.Exists(Datos.AppPath(True) & "FacturasXML") Then
            Directory.CreateDirectory(Datos.AppPath(True) & "FacturasXML")
        End If
        If Not Directory.Exists(Datos.AppPath(True) & "FacturasVariosXML") Then
            Directory.CreateDirectory(Datos.AppPath(True) & "FacturasVariosXML")
        End If
        Me.carpetaXML = Datos.AppPath(True) & "FacturasXML"

        If Not Directory.Exists(Datos.AppPath(True) & "Temporal") Then
            Directory.CreateDirectory(Datos.AppPath(True) & "Temporal")
        End If

        ' Value.Date drops the time part before the date is implicitly converted to text for the
        ' box.
        Me.tbDesde.Text = Me.tpDesde.Value.Date
        Me.tbHasta.Text = Me.tpHasta.Value.Date

        Me.carpetaTemporal = Datos.AppPath(True) & "Temporal"

        ' New worker instances are built on every load and replace whatever the fields held
        ' before.
        Me.CargarGridbg = New System.ComponentModel.BackgroundWorker
        Me.ImportaDefectobg = New System.ComponentModel.BackgroundWorker
        Me.ImportaSeleccionbg = New System.ComponentModel.BackgroundWorker
        Me.ProcesaFicherobg = New System.ComponentModel.BackgroundWorker

        Me.Panel10.Visible = True
        ' Stores the combo text as it is at load time; later changes to the combo do not update
        ' this field unless it is reassigned.
        Me.cbTipoFacturaText = Me.cbTipoFactura.Text

        ' "Todas" maps to "%" (the SQL LIKE wildcard), and every other listed description maps to
        ' a number from 1 to 29, e.g. "Iva = 0" gives 7. Text that matches no case leaves
        ' codIncidencia unchanged.
        Select Case Me.cbTipoIncidencia.Text
            Case "Todas"
                Me.codIncidencia = "%"
            Case "Distribuidora origen inexistente"
                Me.codIncidencia = 1
            Case "Comercializadora destino inexistente"
                Me.codIncidencia = 2
            Case "Cups inexistente"
                Me.codIncidencia = 3
            Case "Cliente sin lecturas en el sistema"
                Me.codIncidencia = 4
            Case "Cliente con lectura anterior diferente"
                Me.codIncidencia = 5
            Case "Base + Iva <> Total"
                Me.codIncidencia = 6
            Case "Iva = 0"
                Me.codIncidencia = 7
            Case "Contador diferente al instalado"
                Me.codIncidencia = 8
            Case "Recargo ICP"
                Me.codIncidencia = 9
            Case "Abonos/Rectificativas"
                Me.codIncidencia = 10
            Case "Lectura mensual en cliente bimestral"
                Me.codIncidencia = 11
            Case "Lectura inicial grabada"
                Me.codIncidencia = 12
            Case "Potencia-Maxim-Tarifa <> Contrato"
                Me.codIncidencia = 13
            Case "Ajuste de KWh"
                Me.codIncidencia = 14
            Case "Alta Medida en Baja"
                Me.codIncidencia = 15
            Case "Consumo Total diferente Consumos Individuales"
                Me.codIncidencia = 16
            Case "Potencia <> Contrato"
                Me.codIncidencia = 17
            Case "Maxim-Tarifa <> Contrato"
                Me.codIncidencia = 18
            Case "Inspección-Lectura Adicional Existente"
                Me.codIncidencia = 19
            Case "Fichero sin Medidas"
                Me.codIncidencia = 20
            Case "Regularizadora"
                Me.codIncidencia = 21
            Case "Complementaria"
                Me.codIncidencia = 22
            Case "Reactiva en Tarifa no Aplicable"
                Me.codIncidencia = 23
            Case "Cambio de Equipo"
                Me.codIncidencia = 24
            Case "Autoconsumo <> Contrato"
                Me.codIncidencia = 25
            Case "Coeficiente Reparto <> Existente"
                Me.codIncidencia = 26
            Case "Consumos Periodo <> Calendario horas"
                Me.codIncidencia = 27
            Case "Contador no Adaptado"
                Me.codIncidencia = 28
            Case "Rectificativa-Lectura Adicional Existente"
                Me.codIncidencia = 29
        End Select

        ' isnull turns NULL columns into empty strings. The trimmed company code is passed to an
        ' Int parameter, so it must be numeric text.
        Me.CmdPeriodos = New SqlCommand("Select isnull(ModoFact,'') as ModoFact,isnull(ultimoDia,'') as UltimoDia from empresa  where codigoempresa=@Empresa", Datos.db)
        Me.CmdPeriodos.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
        Me.daPeriodos = New SqlDataAdapter(Me.CmdPeriodos)
        Me.dtPeriodos = New DataTable
        Me.daPeriodos.Fill(Me.dtPeriodos)
        ' Mode "A" sets II. Otherwise an ultimoDia of 1 sets EI, and any other value sets IE. A
        ' company with no row also falls back to IE.
        If Me.dtPeriodos.Rows.Count <> 0 Then
            If Me.dtPeriodos.Rows(0).Item("ModoFact") = "A" Then
                Me.II = True
                Me.IE = False
                Me.EI = False
            Else
                If Me.dtPeriodos.Rows(0).Item("Ultimodia") = 1 Then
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
            Me.IE = True
            Me.II = False
            Me.EI = False
        End If
        ' The same command, adapter and table fields are reused, so the billing-mode row is
        ' discarded and dtPeriodos now holds the period list ordered by Tipo.
        Me.CmdPeriodos = New SqlCommand("Select Tipo,Descripcion from Periodos where empresa=@Empresa order by Tipo", Datos.db)
        Me.CmdPeriodos.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
        Me.daPeriodos = New SqlDataAdapter(Me.CmdPeriodos)
        Me.dtPeriodos = New DataTable
        Me.daPeriodos.Fill(Me.dtPeriodos)

        ' Only a result of 1 shows the close button and gbCierre group; every other value hides
        ' both.
        If Me.CerrarF1() = 1 Then
            Me.BtnCerrar.Visible = True
            Me.gbCierre.Visible = True
        Else
            Me.BtnCerrar.Visible = False
            Me.gbCierre.Visible = False
        End If
        Me.ComboPeriodo.Items.Add("Todos")
        For i As Integer = 0 To Me.dtPeriodos.Rows.Count - 1
            Me.ComboPeriodo.Items.Add(Me.dtPeriodos.Rows(i).Item("Descripcion").ToString)
        Next
        Me.ComboPeriodo.Text = "Todos"
        ' bloqueaBotones runs before the asynchronous grid load starts, and the load handler
        ' returns without waiting for that load to finish.
        Me.bloqueaBotones()
        Me.CargarGridbg.RunWorkerAsync()
        Me.ToolTip1.SetToolTip(Me.btnFiltrar, "Filtrar")

    End Sub

End Class

' Prepares the invoice-XML form when it loads. It creates the FacturasXML, FacturasVariosXML and
' Temporal folders under AppPath(True) if they are missing, and stores the paths of FacturasXML
' and Temporal. It turns the chosen incidence description into a numeric code, and sets exactly
' one of the II, IE and EI flags from the company's ModoFact and UltimoDia values. It then fills
' the period combo from the Periodos table and calls bloqueaBotones before starting the
' CargarGridbg background worker.
Imports System.Data.SqlClient
Imports System.IO
Partial Public Class FacturasXmlV3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses on this form can bind to the grid's events.
    ''' </summary>
    Private WithEvents gridDatos As C1.Win.C1TrueDBGrid.C1TrueDBGrid

                      'ultimo dia del mes IUltimo dia del mes
    Private Sub Facturas_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'PARA COMPROBAR EXISTE NUESTRO DIRECTORIO DONDE GUARDAREMOS LOS DOCUMENTOS XML
        If Not Directory.Exists(AppPath(True) & "FacturasXML") Then
            ' Each folder is created only when absent, so running the load again leaves existing
            ' files alone.
            Directory.CreateDirectory(AppPath(True) & "FacturasXML")
        End If

        If Not Directory.Exists(AppPath(True) & "FacturasVariosXML") Then
            Directory.CreateDirectory(AppPath(True) & "FacturasVariosXML")
        End If

        ' Only the FacturasXML path is kept; FacturasVariosXML is created here but its path is not
        ' stored.
        carpetaXML = AppPath(True) & "FacturasXML" 'Construimos la ruta para guardar los ficheros de carga

        'PARA COMPROBAR EXISTE NUESTRO DIRECTORIO DONDE GUARDAREMOS LOS DOCUMENTOS XML
        If Not Directory.Exists(AppPath(True) & "Temporal") Then
            Directory.CreateDirectory(AppPath(True) & "Temporal")
        End If

        ' The text boxes start with the date part of each picker's current value.
        tbDesde.Text = tpDesde.Value.Date
        tbHasta.Text = tpHasta.Value.Date

        carpetaTemporal = AppPath(True) & "Temporal"

        CargarGridbg = New System.ComponentModel.BackgroundWorker()
        ImportaDefectobg = New System.ComponentModel.BackgroundWorker()
        ImportaSeleccionbg = New System.ComponentModel.BackgroundWorker()
        ProcesaFicherobg = New System.ComponentModel.BackgroundWorker()

        Panel10.Visible = True

        cbTipoFacturaText = cbTipoFactura.Text
        ' Turns the selected description into an incidence code; for example, "Cups inexistente"
        ' gives 3. "Todas" gives the string "%" instead of a number. Text that matches no case
        ' leaves codIncidencia as it was.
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
            Case "Consumos Periodo <> Calendario horas"
                codIncidencia = 27
            Case "Contador no Adaptado"
                codIncidencia = 28
            Case "Rectificativa-Lectura Adicional Existente"
                codIncidencia = 29
        End Select


        ' isnull gives empty-string defaults, so a null ModoFact or ultimoDia never reaches the
        ' comparisons below as DBNull.
        CmdPeriodos = New SqlCommand("Select isnull(ModoFact,'') as ModoFact,isnull(ultimoDia,'') as UltimoDia from empresa  where codigoempresa=@Empresa" _
                                     , db)

        ' A trimmed string is assigned to an Int parameter, so CodigoEmpresa must hold digits.
        CmdPeriodos.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim

        'Ejecutamos la consulta.
        daPeriodos = New SqlDataAdapter(CmdPeriodos)
        dtPeriodos = New Data.DataTable
        daPeriodos.Fill(dtPeriodos)

        ' Exactly one flag ends up True. ModoFact "A" gives II; otherwise UltimoDia = 1 gives EI;
        ' any other value gives IE. When the company has no row, IE is the default.
        If dtPeriodos.Rows.Count <> 0 Then
            'Comprobamos si es tipo IE, I o II
            If dtPeriodos.Rows(0).Item("ModoFact") = "A" Then
                II = True
                IE = False
                EI = False
            Else
                If dtPeriodos.Rows(0).Item("Ultimodia") = 1 Then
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


        ' The same command, adapter and table are reused for the period list, which replaces the
        ' company row read above.
        CmdPeriodos = New SqlCommand("Select Tipo,Descripcion from Periodos where empresa=@Empresa order by Tipo" _
                                     , db)

        CmdPeriodos.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim

        'Ejecutamos la consulta.
        daPeriodos = New SqlDataAdapter(CmdPeriodos)
        dtPeriodos = New Data.DataTable
        daPeriodos.Fill(dtPeriodos)


        ' A CerrarF1 result of 1 shows both the close button and the closing group; any other
        ' value hides them both.
        If CerrarF1() = 1 Then
            BtnCerrar.Visible = True
            gbCierre.Visible = True
        Else
            BtnCerrar.Visible = False
            gbCierre.Visible = False
        End If

        ComboPeriodo.Items.Add("Todos")

        For i As Integer = 0 To dtPeriodos.Rows.Count - 1 Step 1
            ComboPeriodo.Items.Add(dtPeriodos.Rows(i).Item("Descripcion").ToString)
        Next
        ComboPeriodo.Text = "Todos"

        ' bloqueaBotones is called before the asynchronous grid load starts; this handler then
        ' returns while CargarGridbg runs.
        bloqueaBotones()
        CargarGridbg.RunWorkerAsync()
        ToolTip1.SetToolTip(btnFiltrar, "Filtrar")

    End Sub


End Class

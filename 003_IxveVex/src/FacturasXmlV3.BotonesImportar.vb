' Two import buttons on the invoice form start background imports. Both show a busy panel, capture
' the invoice type, reset numImportados and map the chosen incidence description to codIncidencia
' before locking the buttons. The default import then starts ImportaDefectobg directly. The
' selection import first asks for files, stores their paths in lbFicheros and starts
' ImportaSeleccionbg. borrarFicheros permanently removes the XML files at the top level of
' carpetaXML.
Imports System.Windows.Forms
Imports System.IO
Imports System.Xml
Imports System.Math

Partial Public Class FacturasXmlV3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts the default import without asking for files; it differs from the selection handler
    ''' only in which worker it starts.
    ''' </summary>
    Private Sub btnImportaDefecto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportaDefecto.Click
        accion = "Importando..."
        lbCargando.Text = accion
        Panel10.Visible = True

        ' The combo text is copied into a field at click time, so the import works with the value
        ' chosen when the button was pressed.
        cbTipoFacturaText = cbTipoFactura.Text
        numImportados = 0

        ' "Todas" stores the string "%" and every other listed text stores an integer, for example
        ' "Recargo ICP" gives 9. With no Case Else, text not listed here leaves codIncidencia at
        ' its previous value.
        Select Case cbTipoIncidencia.Text
            Case "Todas" : codIncidencia = "%"
            Case "Distribuidora origen inexistente" : codIncidencia = 1
            Case "Comercializadora destino inexistente" : codIncidencia = 2
            Case "Cups inexistente" : codIncidencia = 3
            Case "Cliente sin lecturas en el sistema" : codIncidencia = 4
            Case "Cliente con lectura anterior diferente" : codIncidencia = 5
            Case "Base + Iva <> Total" : codIncidencia = 6
            Case "Iva = 0" : codIncidencia = 7
            Case "Contador diferente al instalado" : codIncidencia = 8
            Case "Recargo ICP" : codIncidencia = 9
            Case "Abonos/Rectificativas" : codIncidencia = 10
            Case "Lectura mensual en cliente bimestral" : codIncidencia = 11
            Case "Lectura inicial grabada" : codIncidencia = 12
            Case "Potencia-Maxim-Tarifa <> Contrato" : codIncidencia = 13
            Case "Ajuste de KWh" : codIncidencia = 14
            Case "Alta Medida en Baja" : codIncidencia = 15
            Case "Consumo Total diferente Consumos Individuales" : codIncidencia = 16
            Case "Potencia <> Contrato" : codIncidencia = 17
            Case "Maxim-Tarifa <> Contrato" : codIncidencia = 18
            Case "Inspección-Lectura Adicional Existente" : codIncidencia = 19
            Case "Fichero sin Medidas" : codIncidencia = 20
            Case "Regularizadora" : codIncidencia = 21
            Case "Complementaria" : codIncidencia = 22
            Case "Reactiva en Tarifa no Aplicable" : codIncidencia = 23
            Case "Cambio de Equipo" : codIncidencia = 24
            Case "Autoconsumo <> Contrato" : codIncidencia = 25
            Case "Coeficiente Reparto <> Existente" : codIncidencia = 26
            Case "Consumos Periodo <> Calendario horas" : codIncidencia = 27
            Case "Contador no Adaptado" : codIncidencia = 28
            Case "Rectificativa-Lectura Adicional Existente" : codIncidencia = 29

        End Select

        ' Buttons are locked before the worker starts, because calling RunWorkerAsync on a worker
        ' that is still busy throws InvalidOperationException.
        bloqueaBotones()

        ImportaDefectobg.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Only files matching *.xml directly inside carpetaXML are removed; subfolders are not
    ''' searched. They bypass the recycle bin, and only error dialogs are shown.
    ''' </summary>
    Public Sub borrarFicheros()

        For Each foundFile As String In My.Computer.FileSystem.GetFiles( _
            carpetaXML, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")

            My.Computer.FileSystem.DeleteFile(foundFile, _
                Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, _
                Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)

        Next
    End Sub

    ''' <summary>
    ''' Lets the user choose the XML files to import, then runs the import in the background.
    ''' </summary>
    Private Sub btnImportaSeleccion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportaSeleccion.Click
        accion = "Importando..."
        lbCargando.Text = accion
        Panel10.Visible = True

        cbTipoFacturaText = cbTipoFactura.Text
        numImportados = 0

        ' Same text-to-code mapping as the default import; a new incidence type has to be added to
        ' both lists or the two buttons will disagree.
        Select Case cbTipoIncidencia.Text
            Case "Todas" : codIncidencia = "%"
            Case "Distribuidora origen inexistente" : codIncidencia = 1
            Case "Comercializadora destino inexistente" : codIncidencia = 2
            Case "Cups inexistente" : codIncidencia = 3
            Case "Cliente sin lecturas en el sistema" : codIncidencia = 4
            Case "Cliente con lectura anterior diferente" : codIncidencia = 5
            Case "Base + Iva <> Total" : codIncidencia = 6
            Case "Iva = 0" : codIncidencia = 7
            Case "Contador diferente al instalado" : codIncidencia = 8
            Case "Recargo ICP" : codIncidencia = 9
            Case "Abonos/Rectificativas" : codIncidencia = 10
            Case "Lectura mensual en cliente bimestral" : codIncidencia = 11
            Case "Lectura inicial grabada" : codIncidencia = 12
            Case "Potencia-Maxim-Tarifa <> Contrato" : codIncidencia = 13
            Case "Ajuste de KWh" : codIncidencia = 14
            Case "Alta Medida en Baja" : codIncidencia = 15
            Case "Consumo Total diferente Consumos Individuales" : codIncidencia = 16
            Case "Potencia <> Contrato" : codIncidencia = 17
            Case "Maxim-Tarifa <> Contrato" : codIncidencia = 18
            Case "Inspección-Lectura Adicional Existente" : codIncidencia = 19
            Case "Fichero sin Medidas" : codIncidencia = 20
            Case "Regularizadora" : codIncidencia = 21
            Case "Complementaria" : codIncidencia = 22
            Case "Reactiva en Tarifa no Aplicable" : codIncidencia = 23
            Case "Cambio de Equipo" : codIncidencia = 24
            Case "Autoconsumo <> Contrato" : codIncidencia = 25
            Case "Coeficiente Reparto <> Existente" : codIncidencia = 26
            Case "Consumos Periodo <> Calendario horas" : codIncidencia = 27
            Case "Contador no Adaptado" : codIncidencia = 28
            Case "Rectificativa-Lectura Adicional Existente" : codIncidencia = 29

        End Select

        ' The buttons are locked before the dialog opens, so each early exit below must hide
        ' Panel10 and call activaBotones itself.
        bloqueaBotones()


        ' A new list on each click keeps files chosen in an earlier run from being imported again.
        lbFicheros = New List(Of String)

        ' Clearing FileName stops the dialog from pre-filling the name chosen last time.
        OpenFileDialog1.FileName = ""
        ' Cancel, or any result other than OK, ends the click with the form restored and no worker
        ' started.
        If Not (OpenFileDialog1.ShowDialog() = DialogResult.OK) Then
            Panel10.Visible = False
            activaBotones()
            Exit Sub
        End If

        ' Second guard: an OK with no files selected is handled the same way as a cancel.
        If OpenFileDialog1.FileNames.Length = 0 Then
            Panel10.Visible = False
            activaBotones()
            Exit Sub
        End If

        For Each fichero As String In OpenFileDialog1.FileNames
            lbFicheros.Add(fichero)
        Next

        ' The worker starts only after lbFicheros holds every selected path.
        ImportaSeleccionbg.RunWorkerAsync()
    End Sub


End Class

' Clicking the import button prepares an import of XML files chosen by the user and hands the work
' to a background worker. The handler records the cbTipoFactura text, turns the cbTipoIncidencia
' choice into codIncidencia, blocks the buttons and shows the progress panel. It then copies the
' paths picked in a file dialog into lbFicheros before starting ImportaSeleccionbg. A separate
' method permanently deletes the .xml files in carpetaXML.
Partial Public Class FacturasXml2017
    Inherits System.Windows.Forms.Form

    Public Sub borrarFicheros()
        ' Only .xml files directly in carpetaXML are matched, so subfolders are left alone;
        ' deletion skips the recycle bin and shows a dialog only on error.
        For Each foundFile As String In My.Computer.FileSystem.GetFiles(
            carpetaXML, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
            My.Computer.FileSystem.DeleteFile(foundFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next
    End Sub


    Private Sub btnImportaSeleccion_Click(sender As Object, e As EventArgs) Handles btnImportaSeleccion.Click
        accion = "Importando..."
        lbCargando.Text = accion
        Panel10.Visible = True

        cbTipoFacturaText = Me.cbTipoFactura.Text
        ' The import count restarts at zero on each click.
        numImportados = 0
        'descargar
        Select Case cbTipoIncidencia.Text
            Case "Todas"
                ' "Todas" stores the wildcard "%", while every other option stores a number from 1
                ' to 26; text matching no case leaves codIncidencia unchanged.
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
        End Select
        ' Buttons are blocked before the dialog opens, so each early exit below must hide the
        ' panel and re-enable them.
        bloqueaBotones()

        lbFicheros = New List(Of String)
        ' Clears the name left over from the previous selection.
        OpenFileDialog1.FileName = ""
        If OpenFileDialog1.ShowDialog <> DialogResult.OK Then
            Me.Panel10.Visible = False
            activaBotones()
            Exit Sub
        End If
        If OpenFileDialog1.FileNames.Length = 0 Then
            Me.Panel10.Visible = False
            activaBotones()
            Exit Sub
        End If
        For Each archivo As String In OpenFileDialog1.FileNames
            lbFicheros.Add(archivo)
        Next

        ' The import continues on this worker, so the handler returns while the panel stays
        ' visible and the buttons stay blocked.
        ImportaSeleccionbg.RunWorkerAsync()


    End Sub

End Class

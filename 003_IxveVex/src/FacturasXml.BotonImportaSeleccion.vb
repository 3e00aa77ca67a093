' Handles the import-selection button. It records the chosen invoice type and incident filter in
' form-level fields, resets the import counter and locks the buttons. It then lets the user pick
' files and hands them to the ImportaSeleccionbg background worker. Nothing is passed to
' RunWorkerAsync, so these fields must already be set when the worker starts.
Imports C1.Win.C1TrueDBGrid
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class FacturasXml
    Inherits System.Windows.Forms.Form

    Private Sub btnImportaSeleccion_Click(sender As Object, e As EventArgs) Handles btnImportaSeleccion.Click

        accion = "Importando..."
        lbCargando.Text = accion

        Panel10.Visible = True

        ' The combo text is captured here, on the UI thread, before the worker runs.
        cbTipoFacturaText = cbTipoFactura.Text

        numImportados = 0

        ' "Todas" maps to the wildcard "%" and every other entry to a number from 1 to 19; text
        ' that matches no case leaves codIncidencia unchanged.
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


        ' Buttons are locked before the dialog opens, so both early exits below must hide Panel10
        ' and call activaBotones.
        bloqueaBotones()

        ' A new list on each click keeps files from an earlier selection out of this import.
        lbFicheros = New List(Of String)

        OpenFileDialog1.FileName = ""

        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then
            Panel10.Visible = False
            activaBotones()
            Exit Sub
        End If

        If OpenFileDialog1.FileNames.Length = 0 Then
            Panel10.Visible = False
            activaBotones()
            Exit Sub
        End If

        For Each archivo As String In OpenFileDialog1.FileNames
            lbFicheros.Add(archivo)
        Next

        ' Returns at once, leaving Panel10 visible and the buttons locked while the import runs.
        ImportaSeleccionbg.RunWorkerAsync()

    End Sub


End Class

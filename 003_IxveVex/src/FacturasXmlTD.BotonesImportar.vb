' Starts XML invoice imports from two buttons and can delete the XML files in a working folder.
' Both import handlers follow the same order. They show the loading panel with the action text,
' copy the invoice type combo text, reset numImportados, and turn the chosen incidence description
' into codIncidencia. Then they lock the buttons and start a BackgroundWorker. The default import
' starts its worker straight away, while the selection import first fills lbFicheros from the file
' dialog and restores the panel and buttons if nothing is chosen.
Imports IxveVex.VariablesGlobales
Imports Newtonsoft.Json
Imports System.IO
Imports System.Security.Cryptography
Imports System.Xml
Imports ClosedXML.Excel
Imports C1.Win.C1TrueDBGrid

Partial Public Class FacturasXmlTD
    Inherits System.Windows.Forms.Form

    Private Sub btnImportaDefecto_Click(sender As Object, e As EventArgs) Handles btnImportaDefecto.Click

        accion = "Importando..."
        lbCargando.Text = accion
        Me.Panel10.Visible = True

        ' The combo text is copied into a field on the UI thread before the worker starts, and the
        ' field keeps that value even if the combo changes while the import runs.
        cbTipoFacturaText = cbTipoFactura.Text

        ' The counter goes back to zero on every run, so each import counts only its own files.
        numImportados = 0

        ' Each description maps to a fixed code: "Todas" gives the string "%", and the others give
        ' the numbers 1 to 29 in list order, so "Iva = 0" gives 7. There is no Case Else, so text
        ' that matches no entry leaves codIncidencia holding its value from the previous import.
        ' The same table is repeated in btnImportaSeleccion_Click, and both copies must change
        ' together.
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

        ' The buttons are locked before RunWorkerAsync, because a BackgroundWorker that is still
        ' busy throws InvalidOperationException if it is started again.
        bloqueaBotones()

        ImportaDefectobg.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Deletes every *.xml file directly inside carpetaXML but not in its subfolders. Files are
    ''' removed permanently instead of going to the Recycle Bin, and only error dialogs are shown.
    ''' </summary>
    Sub borrarFicheros()
        For Each foundFile As String In My.Computer.FileSystem.GetFiles(
        carpetaXML, _
        FileIO.SearchOption.SearchTopLevelOnly, "*.xml")

            My.Computer.FileSystem.DeleteFile(foundFile, FileIO.UIOption.OnlyErrorDialogs, _
            FileIO.RecycleOption.DeletePermanently)

        Next
    End Sub

    ''' <summary>
    ''' Does the same setup as the default import, then asks for files, and the chosen paths go into
    ''' lbFicheros for ImportaSeleccionbg.
    ''' </summary>
    Private Sub btnImportaSeleccion_Click(sender As Object, e As EventArgs) Handles btnImportaSeleccion.Click

        accion = "Importando..."
        lbCargando.Text = accion
        Me.Panel10.Visible = True

        cbTipoFacturaText = cbTipoFactura.Text

        numImportados = 0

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

        ' Here the buttons are locked before the dialog opens, so each early return below must
        ' call activaBotones to unlock them.
        bloqueaBotones()

        ' A new list is made on each run so paths from an earlier selection never carry over.
        lbFicheros = New List(Of String)()

        ' Clearing FileName stops the dialog from showing the previous choice as a default.
        OpenFileDialog1.FileName = ""
        ' On Cancel or close, the panel is hidden and the buttons are unlocked, so the form is not
        ' left blocked.
        If OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Me.Panel10.Visible = False
            activaBotones()
            Return
        End If

        ' An OK with no file names is treated like a cancel and restores the panel and buttons the
        ' same way.
        If OpenFileDialog1.FileNames.Length = 0 Then
            Me.Panel10.Visible = False
            activaBotones()
            Return
        End If

        For Each file As String In OpenFileDialog1.FileNames
            lbFicheros.Add(file)
        Next

        ' The worker starts only once lbFicheros holds at least one path.
        ImportaSeleccionbg.RunWorkerAsync()

    End Sub

End Class

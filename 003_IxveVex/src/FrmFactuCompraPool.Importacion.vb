' Imports supplier invoices from XML files in a folder the user enters, then refreshes the form's
' record navigation. The supplier combo and, for OMIE, the year combo pick one of three importers.
' If dtMover is empty after CargarNavegacion, the company's invoice rows are reloaded into dtDatos
' with editable commands. Any exception is shown in a message box.
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Data.SqlClient

Partial Public Class FrmFactuCompraPool
    Inherits System.Windows.Forms.Form

    Private Sub btnOkImportacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOkImportacion.Click

        Try
            ' The path must be an existing directory, and NombreArchivo gets that folder path, not
            ' a file name.
            If IO.Directory.Exists(txtRuta.Text) Then

                Dim NombreArchivo As String = txtRuta.Text

                If cmbProveedor.SelectedIndex = 0 Then '' OMIE

                    ' Index 0 selects the two-column OMIE format; any other index uses the 2016
                    ' importer.
                    If cmbAñoOMIE.SelectedIndex = 0 Then '' Dos Columnas
                        ImportarFacturasXML_OMIE(NombreArchivo)
                    Else
                        ImportarFacturasXML_OMIE_2016(NombreArchivo)
                    End If

                Else ''MEFF
                    ImportarFacturasXML_MEFF(NombreArchivo)
                End If

                CargarNavegacion()

                If dtMover.Rows.Count > 0 Then
                    ' Simulates a click on the last-record button so the form shows the final row.
                    Ultimo.PerformClick()
                Else '' Si no se han importado facturas

                    cmdDatos = New SqlCommand("Select Empresa,Proveedor,Serie,NumeroFactura,CompraLiquidacion,FechaFactura,DesdeFecha,HastaFecha,PeriodoAño,PeriodoMes,Proceso,TipoFactura,SumaImportes,FormaPago,Domiciliacion,NumeroRecibo,Vencimiento,PorcentajeIva,ImporteIva,TotalFactura, Base1, Base2, Base3, PorcentajeIVA1, PorcentajeIVA2, PorcentajeIVA3, ImporteIVA1, ImporteIVA2, ImporteIVA3, Importe1, Importe2, Importe3, ISP1, ISP2, ISP3, Traspasado, CargoAbono,TipoEnergia,  PaisIBAN, DcIBAN from PoolComprasFacturasDatos where empresa=@Empresa ", db)
                    cmdDatos.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
                    daDatos = New SqlDataAdapter(cmdDatos)
                    dtDatos = New DataTable
                    daDatos.Fill(dtDatos)
                    ' The command builder derives update and insert commands from the select, so
                    ' dtDatos changes can be saved through daDatos.
                    cbdatos = New SqlCommandBuilder(daDatos)
                    daDatos.UpdateCommand = cbdatos.GetUpdateCommand()
                    daDatos.InsertCommand = cbdatos.GetInsertCommand()

                End If

                ' Resets the supplier choice to OMIE for the next import.
                cmbProveedor.SelectedIndex = 0
            Else
                MessageBox.Show("Introduzca una ruta existente", "Welnerio")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class

Imports System.Xml.Serialization

Partial Public Class FacturasXmlV3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Processes the files listed in the grid with the gas screen's steps (see ProcesoFicherosF1),
    ''' using this screen's settings, tariff lookup (the tariff before the change for a period starting before CalcularFechaV3) and first-reading store, and
    ''' this version's invoice number and IVA rates (LeerFacturaF1). A file is processed
    ''' only while it still reads
    ''' as IxveVex.FacturacionV3.MensajeFacturacion.
    ''' </summary>
    Public Sub ProcesaFicheroXML()
        Try
            If gridDatos.DataSource.Rows.count <> 0 Then
                ProcesarFicherosF1(gridDatos.DataSource, AddressOf LeerFacturaF1, AddressOf EsFicheroDeEstaVersion, AddressOf AjustesFila,
                                   Function(c, f) getTarifaXML(c.ToString, f < CalcularFechaV3()), Sub(t, r) GrabarLecturasIniciales(t, r("Nombre Fichero").ToString, r("CUPS").ToString), False)
                Me.CargaGrid()
                MessageBox.Show("Proceso Completado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show("No hay ficheros para procesar en el grid", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Function EsFicheroDeEstaVersion(ByVal xml As String) As Boolean
        Try
            Return New XmlHelper().Deserialize(New XmlSerializer(GetType(Global.IxveVex.FacturacionV3.MensajeFacturacion)), xml) IsNot Nothing
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>This screen's settings for one grid row, as ProcesarFicherosF1 reads them.</summary>
    Private Function AjustesFila(ByVal r As DataRow, ByVal l As LecturaFicheroF1) As AjustesF1
        Dim a As New AjustesF1
        Dim nombre As String = r("Nombre Fichero").ToString
        Dim cups As String = r("CUPS").ToString
        a.NoGrabarLectura = NoGrabarLectura(CodigoEmpresa, nombre, cups)
        a.NoCompararFecha = NoCompararFecha(CodigoEmpresa, nombre, cups)
        a.NoCompararLectura = NoCompararLectura(CodigoEmpresa, nombre, cups)
        a.CrearContador = CrearContador(CodigoEmpresa)
        a.AltasDirectas = AltasDirectas(CodigoEmpresa, nombre, cups)
        a.RectificativaSinAbono = RectificativaSinAbono(CLng(Val(l.CodEmisora)), nombre, cups)
        a.SinAjustes = SinAjustes(CodigoEmpresa, nombre, cups)
        Return a
    End Function

    ''' <summary>
    ''' The invoice as ProcesarFicherosF1 reads it, with the number this screen stores in
    ''' FacturasXML (CodigoFiscalFactura) and the IVA rates (the first IVA; the second IVA or the first
    ''' IVAReducido) read through this version's classes, from the invoice with that number
    ''' or else the first one.
    ''' </summary>
    Public Shared Function LeerFacturaF1(ByVal xml As String, ByVal numFactura As String, ByVal pseudo As String) As LecturaFicheroF1
        Dim l As LecturaFicheroF1 = LeerLecturaElectricidad(xml, numFactura, pseudo)
        Dim m As Global.IxveVex.FacturacionV3.MensajeFacturacion = New XmlHelper().Deserialize(New XmlSerializer(GetType(Global.IxveVex.FacturacionV3.MensajeFacturacion)), xml)
        If m.Facturas.FacturaATR IsNot Nothing Then
            Dim f = m.Facturas.FacturaATR(0)
            For Each x In m.Facturas.FacturaATR
                If x.DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura = numFactura Then f = x : Exit For
            Next
            l.NumFactura = f.DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura
            If f.IVA IsNot Nothing Then l.Iva = f.IVA(0).Porcentaje
            If f.IVA IsNot Nothing AndAlso f.IVA.Length > 1 Then l.Iva2 = f.IVA(1).Porcentaje Else If f.IVAReducido IsNot Nothing Then l.Iva2 = f.IVAReducido(0).Porcentaje
        Else
            Dim f = m.Facturas.OtrasFacturas(0)
            For Each x In m.Facturas.OtrasFacturas
                If x.DatosGeneralesOtrasFacturas.DatosGeneralesFactura.CodigoFiscalFactura = numFactura Then f = x : Exit For
            Next
            l.NumFactura = f.DatosGeneralesOtrasFacturas.DatosGeneralesFactura.CodigoFiscalFactura
            If f.IVA IsNot Nothing Then l.Iva = f.IVA.Porcentaje
        End If
        Return l
    End Function

End Class

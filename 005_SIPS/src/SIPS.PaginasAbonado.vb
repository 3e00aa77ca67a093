' Runs a listing in a BackgroundWorker once at least one filter box holds real input, then shows
' the first page of the results held in toddoV1. The click handler validates the filters, sets
' CP_desde and CP_hasta, shows a loading panel, starts a fresh worker and locks the tab. The
' completion handler hides the panel, resets the shown page to zero, and unlocks the tab on each
' of its paths. The visible loading panel also serves as the busy flag.
Imports System
Imports System.Reflection
Imports System.ComponentModel
Partial Public Class SIPS
    Inherits System.Windows.Forms.Form

    Private Sub btnListadoMun_Click(sender As Object, e As EventArgs) Handles btnListadoMun.Click
        Try
            ' A visible loading panel means a worker is already running, so a second click is
            ' ignored.
            If pnlCargandoListado.Visible Then
                Exit Sub
            End If
            ' Each box counts as empty when it is blank or still shows its placeholder text. The
            ' search goes ahead if any one box differs from both.
            If (txtDisV1.Text = "" Or txtDisV1.Text = "Distribuidora...") And (txtTarifaV1.Text = "" Or txtTarifaV1.Text = "Tarifa...") And (txtFiltroCPV1.Text = "" Or txtFiltroCPV1.Text = "CP...") And (txtFiltroCUPSV1.Text = "" Or txtFiltroCUPSV1.Text = "CUPS...") And (txtFiltroNombreV1.Text = "" Or txtFiltroNombreV1.Text = "Nombre...") Then
                MessageBox.Show("Debe seleccionar por los menos uno de los siguientes filtros:" & vbCrLf & " Distribuidora, código postal, tarifa o nombre", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            CP_desde = 44999
            CP_hasta = 51000
            ' Because the Handles clause needs a WithEvents field, assigning a new worker moves
            ' the declared handlers to this instance.
            ListaMunicipiosBG = New BackgroundWorker()
            ListaMunicipiosBG.WorkerSupportsCancellation = True
            ListaMunicipiosBG.WorkerReportsProgress = True
            ' The panel is shown before RunWorkerAsync, so a click while the worker starts is
            ' already rejected.
            pnlCargandoListado.Visible = True
            ListaMunicipiosBG.RunWorkerAsync()
            bloquearTabTraspasoV1(True)
        Catch f As Exception
            MessageBox.Show(f.Message)
        End Try
    End Sub

    Private Sub ListaMunicipiosBG_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles ListaMunicipiosBG.RunWorkerCompleted
        Try
            pnlCargandoListado.Visible = False
            ' The count resets on every completion, including errors and cancellations, so a new
            ' listing always opens on its first page.
            paginaMostradaV1 = 0
            If e.Error IsNot Nothing Then
                MessageBox.Show(e.Error.Message, "Welnerio")
            ElseIf Not e.Cancelled Then
                ' Paginas must hold at least one page. If it is empty, Paginas(0) throws, and the
                ' Catch block reports it and unlocks the tab.
                If toddoV1.Paginas(0).Abonados.Count = 0 Then
                    lblTotalV1.Text = "0 coincidencias"
                    lblPaginaV1.Text = "Página 0 de 0"
                    MessageBox.Show("No se han encontrado coincidencias", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    gridDatosV1.SetDataBinding(Nothing, "", True)
                    bloquearTabTraspasoV1(False)
                    Exit Sub
                End If
                cargarPaginaV1(toddoV1, CInt(paginaMostradaV1), False)
                ' The page index is zero-based, so with three pages this reads "Página 1 de 3".
                lblPaginaV1.Text = "Página " & paginaMostradaV1 + 1 & " de " & toddoV1.Paginas.Count
                lblTotalV1.Text = conTotalV1 & " coincidencias"
                lblTotalV1.Visible = True
            End If
            bloquearTabTraspasoV1(False)
        Catch f As Exception
            MessageBox.Show(f.Message, "Welnerio")
            bloquearTabTraspasoV1(False)
        End Try
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        pnlNoEncontradosV1.Visible = False
        txtNoEncontradosV1.Text = ""
    End Sub

    Public Class Todo
        Public Property Paginas As List(Of Pagina)
    End Class


    Public Class Pagina
        Public Property nPagina As Integer
        Public Property Abonados As List(Of Abonado)
        ''' <summary>
        ''' Me.GetType() returns the runtime type, so public instance and static properties from
        ''' derived types are included too.
        ''' </summary>
        Public Function GetProperties() As PropertyInfo()
            Dim myType = Me.GetType()
            Return myType.GetProperties(BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.FlattenHierarchy)
        End Function

        ''' <summary>
        ''' The result is positional: arr(i) holds the value of property i from GetProperties. A
        ''' type with no properties yields an empty array.
        ''' </summary>
        Public Function GetPropertiesValues() As Object()
            Dim myProperties = GetProperties()
            Dim arr(myProperties.Length - 1) As Object

            For i As Integer = 0 To myProperties.GetUpperBound(0)
                arr(i) = Me.GetType().GetProperty(myProperties(i).Name).GetValue(Me, Nothing)
            Next
            Return arr
        End Function

    End Class


    Partial Public Class Abonado
        ''' <summary>
        ''' Most supply-point fields are kept as strings exactly as received, including the dates
        ''' and amounts.
        ''' </summary>
        Public Property CUPS As String
        Public Property codigoEmpresaDistribuidora As String
        Public Property nombreEmpresaDistribuidora As String
        Public Property codigoPostalPS As String
        Public Property municipioPS As String
        Public Property codigoProvinciaPS As String
        Public Property fechaAltaSuministro As String
        Public Property codigoTarifaATREnVigor As String
        Public Property codigoTensionV As String
        Public Property potenciaMaximaBIEW As String
        Public Property potenciaMaximaAPMW As String
        Public Property codigoClasificacionPS As String
        Public Property codigoDisponibilidadICP As String
        Public Property tipoPerfilConsumo As String
        Public Property valorDerechosExtensionW As String
        Public Property valorDerechosAccesoW As String
        Public Property codigoPropiedadEquipoMedida As String
        Public Property codigoPropiedadICP As String

        ''' <summary>
        ''' The six contracted powers are nullable, so a missing period stays Nothing instead of
        ''' reading as zero.
        ''' </summary>
        Public Property potenciasContratadasEnWP1 As Nullable(Of Double)
        Public Property potenciasContratadasEnWP2 As Nullable(Of Double)

        Public Property potenciasContratadasEnWP3 As Nullable(Of Double)

        Public Property potenciasContratadasEnWP4 As Nullable(Of Double)

        Public Property potenciasContratadasEnWP5 As Nullable(Of Double)

        Public Property potenciasContratadasEnWP6 As Nullable(Of Double)

        Public Property fechaUltimoMovimientoContrato As String
        Public Property fechaUltimoCambioComercializador As String
        Public Property fechaLimiteDerechosReconocidos As String

        Public Property fechaUltimaLectura As String
        Public Property informacionImpagos As String
        Public Property importeDepositoGarantiaEuros As String

    End Class
End Class

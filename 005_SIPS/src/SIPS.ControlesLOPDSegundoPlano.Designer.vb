Partial Class SIPS
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtTensionV1 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtTarV1 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtAltaInstV1 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtDistribuidoraV1 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtCUPSDetV1 As System.Windows.Forms.TextBox
    Friend WithEvents btnCerrarDetalle1V1 As System.Windows.Forms.Button
    Friend WithEvents txtFiltroNombreV1 As System.Windows.Forms.TextBox
    Friend WithEvents txtTarifaV1 As System.Windows.Forms.TextBox
    Friend WithEvents txtDisV1 As System.Windows.Forms.TextBox
    Friend WithEvents txtFiltroProvinciaV1 As System.Windows.Forms.TextBox
    Friend WithEvents btnListadoProv As System.Windows.Forms.Button
    Friend WithEvents pnlCargandoListado As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lblEstadoListado As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents btnListadoMun As System.Windows.Forms.Button
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents btnCerrarPnlTraspasoBus As System.Windows.Forms.Button
    Friend WithEvents btnTraspasarALTABus As System.Windows.Forms.Button
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents btnTraspasarPotencialesBus As System.Windows.Forms.Button
    Friend WithEvents TraspasarBG As System.ComponentModel.BackgroundWorker
    Friend WithEvents TraspasarBGV1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ImportarExcelBG As System.ComponentModel.BackgroundWorker
    Friend WithEvents ImportarExcelBGV1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents BuscarExcelBG As System.ComponentModel.BackgroundWorker
    Friend WithEvents BuscarExcelBGV1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents CargarGridBG As System.ComponentModel.BackgroundWorker
    Friend WithEvents CargarGridBGV1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ListaProvinciasBG As System.ComponentModel.BackgroundWorker
    Friend WithEvents ListaMunicipiosBG As System.ComponentModel.BackgroundWorker
    Friend WithEvents CargarRevisionBG As System.ComponentModel.BackgroundWorker
    Friend WithEvents ExportarInfoBG As System.ComponentModel.BackgroundWorker
    Friend WithEvents ExportarInfoBGV1 As System.ComponentModel.BackgroundWorker
End Class

Partial Class frmSincronizacionGIS_SIGE
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnBuscarCentros As System.Windows.Forms.Button
    Friend WithEvents gridDatosCentros As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents gridBuscarCentros As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents lblResultadosCentros As System.Windows.Forms.Label
    Friend WithEvents chkSeleccionarTodosCentros As System.Windows.Forms.CheckBox
    Friend WithEvents btnDesmarcarSincronizarCentro As System.Windows.Forms.Button
    Friend WithEvents btnMarcarSincronizarCentro As System.Windows.Forms.Button
    Friend WithEvents btnVerMarcadosCentros As System.Windows.Forms.Button
    Friend WithEvents pnlMarcadosCentros As System.Windows.Forms.Panel
    Friend WithEvents btnCerrarPanelMarcadosCentros As System.Windows.Forms.Button
    Friend WithEvents btnDesmarcarTodosCentros As System.Windows.Forms.Button
    Friend WithEvents btnExportarExcelCentros As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents btnEnviarCentros As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents gridMarcadosCentros As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents lblResultadosMarcadosCentros As System.Windows.Forms.Label
    Friend WithEvents tabAbonadosLog As System.Windows.Forms.TabPage
    Friend WithEvents tabCentrosLog As System.Windows.Forms.TabPage
    Friend WithEvents gridCentrosLog As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents txtFechaHastaLogCentros As System.Windows.Forms.TextBox
    Friend WithEvents txtFechaDesdeLogCentros As System.Windows.Forms.TextBox
    Friend WithEvents dtpFechaHastaLogCentros As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFechaDesdeLogCentros As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtResultadoCentroLog As System.Windows.Forms.TextBox
    Friend WithEvents txtCPCentroLog As System.Windows.Forms.TextBox
    Friend WithEvents txtPoblacionCentroLog As System.Windows.Forms.TextBox
    Friend WithEvents txtDireccionCentroLog As System.Windows.Forms.TextBox
    Friend WithEvents txtNombreCentroLog As System.Windows.Forms.TextBox
    Friend WithEvents txtCodCentroLog As System.Windows.Forms.TextBox
    Friend WithEvents lblResultadoLogCentros As System.Windows.Forms.Label
    Friend WithEvents gridAbonadosLog As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents lblResultadoAbonadosLog As System.Windows.Forms.Label
    Friend WithEvents txtResultadoAbonadoLog As System.Windows.Forms.TextBox
    Friend WithEvents txtPoblacionAbonadoLog As System.Windows.Forms.TextBox
    Friend WithEvents txtCentroAbonadoLog As System.Windows.Forms.TextBox
    Friend WithEvents txtNombreAbonadoLog As System.Windows.Forms.TextBox
    Friend WithEvents txtCodAbonadoLog As System.Windows.Forms.TextBox
    Friend WithEvents txtCUPSLog As System.Windows.Forms.TextBox
    Friend WithEvents txtFechaHastaAbonadosLog As System.Windows.Forms.TextBox
    Friend WithEvents txtFechaDesdeAbonadosLog As System.Windows.Forms.TextBox
End Class

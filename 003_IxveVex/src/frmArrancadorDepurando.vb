''' <summary>
''' Start dialog that Sub Main shows instead of reading the command line when a debugger is
''' attached: it asks for the fields the command line carries and sets them in Datos.
''' </summary>
Public Class frmArrancadorDepurando

    Private Sub btnAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        CodigoEmpresa = txtEmpresa.Text
        CodigoUsuario = txtUsuario.Text
        numeroformulario = Val(txtOpcion.Text)
        CoD = cmbCoD.Text
        ParametrosManuales = txtParametros.Text
        Me.Close()
    End Sub

End Class

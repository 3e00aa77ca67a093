' Builds per-user temporary table names when the form loads, appending the user code to each fixed
' prefix and storing the results in fields of the form.
Partial Public Class frmGenerar42015
    Inherits System.Windows.Forms.Form

    Private Sub frmGenerar42015_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Nombre tablas únicas por usuario
        nombretabla1 = "TmpInformacionGEO1" + Datos.CodigoUsuario
        nombretabla1_1 = "TmpInformacionGEO1_1" + Datos.CodigoUsuario
        nombretabla1bis = "TmpInformacionGEO1bis" + Datos.CodigoUsuario
        nombretabla2B = "TmpInformacionGEO2B" + Datos.CodigoUsuario
        nombretabla11 = "TmpInformacionGEO11" + Datos.CodigoUsuario
        nombretabla12 = "TmpInformacionGEO12" + Datos.CodigoUsuario
        nombretabla20 = "TmpInformacionGEO20" + Datos.CodigoUsuario
        nombretabla26D = "TmpInformacionGEO26" + Datos.CodigoUsuario

    End Sub

End Class

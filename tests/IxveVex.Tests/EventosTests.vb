Imports System.Reflection

''' <summary>Events joined to their handlers (issue 13), raised on the constructed forms as the controls raise them.</summary>
Public Class EventosTests

    ''' <summary>Raises a control's event through its protected On&lt;Event&gt; method, as a key or click does.</summary>
    Private Shared Sub Lanzar(control As Object, evento As String, args As EventArgs)
        control.GetType().GetMethod("On" & evento, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(control, {args})
    End Sub

    <Fact>
    Public Sub GenerarD1_FechaDesdeSoloAdmiteCifrasYBarra()
        Using f As New IxveVex.frmGenerarD1
            Dim letra As New KeyPressEventArgs("x"c), cifra As New KeyPressEventArgs("7"c), barra As New KeyPressEventArgs("/"c)
            Lanzar(f.TxtDesde, "KeyPress", letra)
            Lanzar(f.TxtDesde, "KeyPress", cifra)
            Lanzar(f.TxtDesde, "KeyPress", barra)
            Assert.True(letra.Handled)
            Assert.False(cifra.Handled)
            Assert.False(barra.Handled)
        End Using
    End Sub

    <Fact>
    Public Sub Grafica_AcercarYVerCompletoCambianLaEscala()
        Using f As New IxveVex.frmGrafica
            f.tabControl.SelectedTab = f.tabGeneral
            Dim barra = f.graficoAct.ChartArea.AxisX.ScrollBar
            Lanzar(f.btnAcercar, "Click", EventArgs.Empty)
            Assert.Equal(0.5, barra.Scale)
            Assert.True(f.btnVerCompleto.Enabled)
            Lanzar(f.btnVerCompleto, "Click", EventArgs.Empty)
            Assert.Equal(1.0, barra.Scale)
            Assert.False(f.btnVerCompleto.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ControlFactuWeb_EnviarSinFilasPideSeleccionarlas()
        ' Without a database the form's set-up already shows its error, so it is built among message boxes too.
        Dim f As IxveVex.frmControlFactuWeb = Nothing
        Mensajes(Sub() f = New IxveVex.frmControlFactuWeb)
        Using f
            Dim textos = Mensajes(Sub() Lanzar(f.Enviar, "Click", EventArgs.Empty))
            Assert.Equal({"MSG Debe seleccionar algún Registro"}, textos)
        End Using
    End Sub

End Class

Imports System.Reflection

''' <summary>
''' Test helper: started as "IxveVex.Tests.exe company----user----option----C|D|G----data", it runs
''' IxveVex's Sub Main in this process with that command line, writes each window the program
''' opens (a message box's text, or a form's class and title) and the fields Main set, and closes it.
''' </summary>
Public Module Lanzador

    <STAThread>
    Public Sub Main()
        Dim vigilante As New Timer With {.Interval = 200}
        AddHandler vigilante.Tick, AddressOf Vigilar
        vigilante.Start()
        IxveVex.Datos.Main()
        Console.WriteLine("FIN")
    End Sub

    Private Sub Vigilar(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            Console.WriteLine(Describir(f))
            Console.WriteLine("DATOS opcion=" & IxveVex.Datos.numeroformulario & ";CoD=" & IxveVex.Datos.CoD &
                              ";cliente=" & IxveVex.Datos.cliente & ";año=" & IxveVex.Datos.año & ";mes=" & IxveVex.Datos.mes &
                              ";distribuidora=" & IxveVex.Datos.codigoEmpresaDistribuidora)
            f.Close()
        Next
    End Sub

    ''' <summary>A message box's text (Mono keeps it in MessageBoxForm.msgbox_text), or the form's class and title.</summary>
    Public Function Describir(f As Form) As String
        Dim texto = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If texto IsNot Nothing Then Return "MSG " & CStr(texto.GetValue(f))
        Return "FORM " & f.GetType().Name & " " & f.Text
    End Function

End Module

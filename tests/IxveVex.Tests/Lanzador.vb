Imports System.Reflection
Imports System.Threading

' The forms share Datos' globals and Mono's drawing is not safe across threads: tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helper: started as "IxveVex.Tests.exe company----user----option----C|D|G----data", it runs
''' IxveVex's Sub Main in this process with that command line, writes each window the program
''' opens (a message box's text, or a form's class and title) and the fields Main set, and closes it.
''' </summary>
Public Module Lanzador

    <STAThread>
    Public Sub Main()
        Dim vigilante As New System.Windows.Forms.Timer With {.Interval = 200}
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

    ''' <summary>Sets a form's private field, as Load would from the database.</summary>
    Public Sub Campo(f As Object, nombre As String, valor As Object)
        f.GetType().GetField(nombre, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, valor)
    End Sub

    ''' <summary>Runs accion and returns the texts of the message boxes it showed, closing each one.</summary>
    Public Function Mensajes(accion As Action) As List(Of String)
        Dim textos As New List(Of String)
        Dim cerrados As New HashSet(Of Form)
        Dim fin As New ManualResetEvent(False)
        Dim vigilante As New Thread(
            Sub()
                Do
                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                        Dim texto = Describir(f)
                        If texto.StartsWith("MSG ") AndAlso cerrados.Add(f) Then
                            textos.Add(texto)
                            f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                        End If
                    Next
                Loop Until fin.WaitOne(100)
            End Sub) With {.IsBackground = True}
        vigilante.Start()
        accion()
        fin.Set()
        vigilante.Join()
        Return textos
    End Function

    ''' <summary>Starts this exe (so Sub Main) in a new process with the command line linea and returns what it printed.</summary>
    Public Function Arrancar(linea As String) As String
        Dim exe = GetType(Lanzador).Assembly.Location
        Dim info As New ProcessStartInfo("mono", """" & exe & """ """ & linea & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = IO.Path.GetDirectoryName(exe)}
        Using p = Process.Start(info)
            Dim salida = p.StandardOutput.ReadToEndAsync()
            If Not p.WaitForExit(120000) Then p.Kill()
            Return salida.Result
        End Using
    End Function

End Module

' Form for choosing a file and rewriting it in place so that every semicolon followed by a line
' feed becomes a carriage return. Button1 puts the chosen path into TextBox1, and Button2 reads
' that path, writes a ".tmp" copy, then puts the copy in the original's place.
Imports System.IO

Public Class frmTestFicherosPlanos

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        On Error GoTo vbError
        With OpenFileDialog1
            .Title = "Seleccionar archivos"
            .Filter = "Texto plano comprimido (*.gz)|*.gz|Archivos Excel(*.xls;*.xlsx)|*.xls;*.xlsx|Todos los archivos (*.*)|*.*"
            .Multiselect = False
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                TextBox1.Text = .FileName
            End If
        End With
        Exit Sub
' Shows the error text, then Resume Next continues at the statement after the one that failed.
vbError:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim sFichero As String
        Dim sBuffer As String
        Dim oStreamWriter As StreamWriter = Nothing
        Try
            'Leemos el archivo
            sFichero = TextBox1.Text
            sBuffer = Nothing
            With My.Computer.FileSystem
                If .FileExists(sFichero) Then
                    sBuffer = My.Computer.FileSystem.ReadAllText(sFichero)
                Else
                    MsgBox("ruta inválida", MsgBoxStyle.Critical, "error")
                    Exit Sub
                End If
            End With
            ' For example, "a;" & vbLf & "b" becomes "a" & vbCr & "b". A semicolon not followed by
            ' a line feed stays unchanged.
            sBuffer = sBuffer.Replace(";" & vbLf, vbCr)

            'Generamos el nuevo arhivo
            oStreamWriter = New StreamWriter(sFichero & ".tmp")
            ' WriteLine adds one more line terminator after the whole buffer.
            oStreamWriter.WriteLine(sBuffer)
            oStreamWriter.Flush()
            oStreamWriter.Close()
            oStreamWriter.Dispose()
            ' Clearing the reference stops the Finally block from disposing the writer a second
            ' time after success.
            oStreamWriter = Nothing

            'Borramos el archivo original
            File.Delete(sFichero)
            ' The original is deleted first because File.Move throws if the destination already
            ' exists.
            File.Move(sFichero & ".tmp", sFichero)
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical)
        Finally
            If oStreamWriter IsNot Nothing Then oStreamWriter.Dispose()
        End Try
    End Sub
End Class

' Validates an XML file against an XSD in the application's FicherosXSD folder, and reports
' background worker progress on the form. validarXML clears the shared errorValidacion flag, which
' settings_ValidationEventHandler sets on any schema error or warning, then reads the file node by
' node. When the worker finishes, the user is told and the form closes.
Imports System.Xml.Serialization
Imports System.IO
Imports System.Data.OleDb
Imports C1.Win.C1TrueDBGrid
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Schema

Partial Public Class frmFormulariosOCSUM
    Inherits System.Windows.Forms.Form

    ' Propiedades


    ' Métodos
    Private Function validarXML(ByVal fichero As String) As Boolean
        ' Without this reset, a failure left from an earlier file would fail this one.
        errorValidacion = False
        Dim settings As New XmlReaderSettings()
        Dim sPath As String = System.IO.Path.Combine(Datos.AppPath(True) & "FicherosXSD\SolicitudesRealizadas_V1.0.xsd")
        Using schemaReader As XmlReader = XmlReader.Create(sPath)
            settings.Schemas.Add(Nothing, schemaReader)
        End Using
        settings.ValidationType = ValidationType.Schema
        ' Warnings also reach the handler, so they fail the file too.
        settings.ValidationFlags = XmlSchemaValidationFlags.ReportValidationWarnings

        AddHandler settings.ValidationEventHandler, AddressOf Me.settings_ValidationEventHandler
        settings.IgnoreWhitespace = True
        settings.IgnoreComments = True

        Dim i As Object = 1

        Try
            Dim sPath2 As String = System.IO.Path.Combine(fichero)

            Using vreader As XmlReader = XmlReader.Create(sPath2, settings)
                While vreader.Read()
                    ' Checked after each Read, so reading stops at the first node that raised a
                    ' problem.
                    If errorValidacion Then
                        Return False
                    End If
                    i = i + 1
                End While
            End Using
        Catch ex As Exception
            ' Malformed XML or an unreadable file also counts as failure.
            Return False
        End Try

        Return True

    End Function
    Public Sub settings_ValidationEventHandler(sender As Object, e As System.Xml.Schema.ValidationEventArgs)
        errorValidacion = True
    End Sub
    Private Sub bg_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bg.ProgressChanged
        Label1.Text = CStr(e.UserState)
        ' Centres the label horizontally: a form width of 400 and a label width of 100 give X =
        ' 150.
        Label1.Location = New Point(CInt((Me.Width / 2) - (Label1.Width / 2)), Label1.Location.Y)
    End Sub

    Private Sub bg_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bg.RunWorkerCompleted
        MessageBox.Show("Proceso completado")
        Me.Close()

    End Sub

End Class

Imports Ionic.Zip
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports ClosedXML.Excel
Imports IxviLixTools

Partial Public Class frmSincronizacionGIS_SIGE
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms

    Dim rutaFTP = "sftp.example"
    Dim puertoFTP = 2222
    Dim usuarioFTP = "sftpuser"
    Dim passFTP = "<FTP_PASSWORD>"
    ''' <summary>
    ''' Host key fingerprint the SFTP server must present; a connection showing any other key is
    ''' refused.
    ''' </summary>
    Dim huellaFTP = "<SSH_HOST_KEY_FINGERPRINT>"
    Dim nombreGIS As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Kept in Finally so the base form is still disposed even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class

' Carries the settings for sending one message: credentials, host, port, SSL flag, recipient
' lists, sender, subject, body text and attachment paths, plus a client number, an invoice number
' and a connection text. ToString flattens every value into one ¬-separated line in a fixed order.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Management
Imports System.Security.Cryptography
Imports System.Dynamic
Imports C1.Win.C1TrueDBGrid
Imports C1.C1Excel
Imports ClosedXML.Excel
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports WinSCP
Imports Renci.SshNet
Imports Renci.SshNet.Sftp
Imports System.Net.WebRequestMethods
Imports System.Data.Odbc
Imports C1.Win.C1Input
Imports C1.Util
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports IxveVex.JSON
Imports IxveVex.API
Imports IxveVex.Funciones
Imports IxveVex.DistFunctions
Imports System.Xml.Xsl.Runtime.XmlQueryRuntime
Imports DataDis
Imports DataDis.DatosF5D
Imports ICSharpCode.SharpZipLib
Imports System.ComponentModel
Imports System.Net.Mail
Imports ClosedXML

Partial Module Datos

    Public Class TransferenciaDTO

        ''' <summary>
        ''' The empty constructor allows object-initializer use. Unset strings stay Nothing, the
        ''' Boolean stays False and the Longs stay 0.
        ''' </summary>
        Sub New()

        End Sub
        Public Property user As String

        Public Property passw As String

        Public Property UseDefaultCredentials As Boolean

        Public Property Host As String

        ''' <summary>
        ''' Port and EnableSsl are kept as text, so nothing here checks that they parse.
        ''' </summary>
        Public Property Port As String

        Public Property EnableSsl As String

        Public Property correos As String

        Public Property correosBCO As String

        Public Property correosCCO As String

        Public Property address As String

        Public Property displayName As String

        Public Property Subject As String

        Public Property textomostrar As String


        Public Property Ruta As String

        Public Property AdjuntoExtra As String

        Public Property FicheroAdjuntar As String

        Public Property Cliente As Long

        Public Property Factura As Long

        Public Property Conexion As String

        ''' <summary>
        ''' Always emits 19 fields and 18 separators, with UseDefaultCredentials first, ahead of
        ''' user and passw. Nothing strings become empty, so a new instance yields "False" followed
        ''' by fourteen ¬-joined empty fields and "¬0¬0¬".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return UseDefaultCredentials & "¬" & user & "¬" & passw & "¬" & Host & "¬" & Port & "¬" & EnableSsl & "¬" & correos & "¬" & correosBCO & "¬" & correosCCO & "¬" & address & "¬" & displayName & "¬" & Subject & "¬" & textomostrar & "¬" & Ruta & "¬" & AdjuntoExtra & "¬" & FicheroAdjuntar & "¬" & Cliente & "¬" & Factura & "¬" & Conexion
        End Function

    End Class

End Module

' Lazily created shared instance plus two helpers that load XML into a `DataSet`. Each helper
' parses once; if that throws, it cuts out the text from `<ds:Signature ` up to (not including)
' `</facturasctd>` and parses again. Success returns True; failure of the second attempt returns
' False with the exception text in `descripcionError`.
Imports IxveVex.IxveVex
Imports System.IO
Imports System.Xml

Public Class Utilidades

    Private Shared _instancia As Utilidades = Nothing
    Private Shared ObjBloqueo As New Object

    ''' <summary>
    ''' The lock is taken on every call, so only one instance is ever created even under concurrent
    ''' first calls.
    ''' </summary>
    Public Shared Function OBJ() As Utilidades

        'LOCK se usa para garantizar que sólo se ejecute a la vez
        SyncLock (ObjBloqueo)
            If (_instancia Is Nothing) Then
                _instancia = New Utilidades()
            End If
        End SyncLock

        Return _instancia

    End Function

    ''' <summary>
    ''' `ds` is `ByRef` because the retry replaces it with a new `DataSet`, discarding tables partly
    ''' loaded by the first attempt.
    ''' </summary>
    Public Function ReadXMLFromPath(ByRef ds As DataSet, ByVal path As String, Optional ByRef descripcionError As String = "") As Boolean
        ReadXMLFromPath = True

        Try
            Using lectorFichero As New XmlTextReader(path)
                ' With no resolver, external DTDs and entities are not fetched while parsing.
                lectorFichero.XmlResolver = Nothing
                ds.ReadXml(lectorFichero)
            End Using
        Catch ex As Exception
            Try
                ds = New DataSet
                Dim xml As String = File.ReadAllText(path)
                Dim posIniSignature As Integer = xml.IndexOf("<ds:Signature ")
                Dim posFinSignature As Integer = xml.IndexOf("</facturasctd>")

                ' If either marker is absent, `IndexOf` gives -1 and `Substring` throws, so the
                ' method returns False. For example, with start 120 and end 900, characters 0–119
                ' are kept and the text resumes at the closing tag.
                Dim xmlLeft As String = xml.Substring(0, posIniSignature)
                Dim xmlRight As String = xml.Substring(posFinSignature)

                Dim xmlSinSignature As String = xmlLeft + xmlRight

                Dim xmlReader As XmlTextReader = New XmlTextReader(New StringReader(xmlSinSignature))
                xmlReader.XmlResolver = Nothing
                ds.ReadXml(xmlReader)
            Catch ex2 As Exception
                descripcionError = ex2.ToString
                Return False
            End Try
        End Try
    End Function

    Public Function ReadXMLFromContenido(ByRef ds As DataSet, ByVal texto As String, Optional ByRef descripcionError As String = "") As Boolean

        ReadXMLFromContenido = True

        Try
            ' This check returns False before any parsing, so a Nothing input never reaches the
            ' retry path.
            If texto Is Nothing Then
                descripcionError = "El texto del xml está vacío"
                Return False
            End If
            Dim xmlReader As XmlTextReader = New XmlTextReader(New StringReader(texto))
            xmlReader.XmlResolver = Nothing
            ds.ReadXml(xmlReader)
        Catch ex As Exception
            Try
                ' Same marker-stripping retry as `ReadXMLFromPath`, applied to the given text
                ' instead of the file contents.
                ds = New DataSet
                Dim posIniSignature As Integer = texto.IndexOf("<ds:Signature ")
                Dim posFinSignature As Integer = texto.IndexOf("</facturasctd>")

                Dim xmlLeft As String = texto.Substring(0, posIniSignature)
                Dim xmlRight As String = texto.Substring(posFinSignature)

                Dim xmlSinSignature As String = xmlLeft + xmlRight

                Dim xmlReader As XmlTextReader = New XmlTextReader(New StringReader(xmlSinSignature))
                xmlReader.XmlResolver = Nothing
                ds.ReadXml(xmlReader)
            Catch ex2 As Exception
                descripcionError = ex2.ToString
                Return False
            End Try
        End Try
    End Function
End Class

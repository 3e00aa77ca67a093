Imports System.IO

''' <summary>
''' Reads settings from an INI file the way GetPrivateProfileString does: section and key names
''' ignore case and surrounding blanks, lines starting with ; or # are comments, and a value in
''' double quotes loses them. A missing file, section or key gives the default.
''' Shared by 003 and 005 (SIPS.vbproj links this file).
''' </summary>
Public Class cIniArray

    Public Function IniGet(ByVal sFileName As String, ByVal sSection As String, ByVal sKeyName As String, Optional ByVal sDefault As String = "") As String
        If Not File.Exists(sFileName) Then Return sDefault
        Dim enSeccion As Boolean = False
        For Each linea As String In File.ReadAllLines(sFileName, System.Text.Encoding.Default)
            Dim l As String = linea.Trim()
            If l = "" OrElse l.StartsWith(";") OrElse l.StartsWith("#") Then Continue For
            If l.StartsWith("[") Then
                If enSeccion Then Exit For
                Dim fin As Integer = l.IndexOf("]"c)
                If fin > 0 Then enSeccion = String.Equals(l.Substring(1, fin - 1).Trim(), sSection.Trim(), StringComparison.OrdinalIgnoreCase)
                Continue For
            End If
            Dim igual As Integer = l.IndexOf("="c)
            If enSeccion AndAlso igual > 0 AndAlso String.Equals(l.Substring(0, igual).Trim(), sKeyName.Trim(), StringComparison.OrdinalIgnoreCase) Then
                Dim valor As String = l.Substring(igual + 1).Trim()
                If valor.Length >= 2 AndAlso valor.StartsWith("""") AndAlso valor.EndsWith("""") Then valor = valor.Substring(1, valor.Length - 2)
                Return valor
            End If
        Next
        Return sDefault
    End Function

End Class

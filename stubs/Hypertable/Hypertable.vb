' Stand-in for the Hypertable .NET client library (ht4n, namespace Hypertable): only the members SIPS calls.
' There is no database server: the client is opened on a folder and keeps each table as a plain text file.
'
' Opening:   Context.Create(connectionString).CreateClient()
'            The connection string is either a folder path, or "key=value;" pairs whose Uri key holds the folder
'            (e.g. "Provider=Hyper;Uri=/data/sips" or "Uri=file:///data/sips"). A relative folder is taken from
'            the current directory.
' Layout:    namespace "ns"     -> folder <root>/ns          (a namespace "a/b" is the folder <root>/a/b)
'            table "T" of "ns"  -> file   <root>/ns/T.tsv     (UTF-8, one cell a line)
' A line:    row <TAB> family[:qualifier] <TAB> value
'            the value may hold \t, \n, \r and \\ escapes; a line with no value field is a cell whose Value is
'            Nothing; empty lines and lines starting with # are skipped.
'            e.g.  ES0021000000000001AB<TAB>codigoPostalPS<TAB>46001
'                  ES0021000000000001AB<TAB>activa1:2023-01-31<TAB>12345
' Scans:     cells come sorted by row key (ordinal), the cells of one row in file order. A ScanSpec keeps:
'            rows given by AddRow; rows matching RowRegex; rows having a cell of a ColumnPredicate's family
'            whose value is equal (MatchKind.Exact) or starts with (MatchKind.Prefix) its SearchValue (several
'            predicates: any one); then only cells of the AddColumn families ("family" or "family:qualifier"),
'            or, with predicates and no AddColumn, of the predicates' families; cells whose value matches
'            ValueRegex; at most MaxRows rows (0 = all). KeysOnly leaves Cell.Value Nothing. ScanAndFilter
'            changes nothing in the result. The file is read when the scanner is created.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Hypertable

    Public Enum MatchKind
        Exact = 1
        Prefix = 2
    End Enum

    Public Interface IClient
        Function OpenNamespace(name As String) As INamespace
    End Interface

    Public Interface INamespace
        Inherits IDisposable
        Function OpenTable(name As String) As ITable
    End Interface

    Public Interface ITable
        Inherits IDisposable
        Function CreateScanner(scanSpec As ScanSpec) As ITableScanner
    End Interface

    Public Interface ITableScanner
        Inherits IDisposable
        Function [Next](cell As Cell) As Boolean
    End Interface

    Public Class Context
        Private ReadOnly carpeta As String

        Private Sub New(carpeta As String)
            Me.carpeta = carpeta
        End Sub

        Public Shared Function Create(connectionString As String) As Context
            Dim ruta As String = connectionString.Trim()
            If ruta.Contains("=") Then
                ruta = Nothing
                For Each parte As String In connectionString.Split(";"c)
                    Dim kv As String() = parte.Split(New Char() {"="c}, 2)
                    If kv.Length = 2 AndAlso kv(0).Trim().Equals("Uri", StringComparison.OrdinalIgnoreCase) Then ruta = kv(1).Trim()
                Next
                If ruta Is Nothing Then Throw New ArgumentException("The connection string names no Uri: " & connectionString)
            End If
            If ruta.StartsWith("file://", StringComparison.OrdinalIgnoreCase) Then ruta = New Uri(ruta).LocalPath
            Return New Context(Path.GetFullPath(ruta))
        End Function

        Public Function CreateClient() As IClient
            If Not Directory.Exists(carpeta) Then Throw New DirectoryNotFoundException("Hypertable folder not found: " & carpeta)
            Return New Cliente(carpeta)
        End Function
    End Class

    Friend Class Cliente
        Implements IClient
        Private ReadOnly carpeta As String

        Public Sub New(carpeta As String)
            Me.carpeta = carpeta
        End Sub

        Public Function OpenNamespace(name As String) As INamespace Implements IClient.OpenNamespace
            Dim ruta As String = Path.Combine(carpeta, name.Trim("/"c))
            If Not Directory.Exists(ruta) Then Throw New DirectoryNotFoundException("Namespace does not exist: " & name)
            Return New Espacio(ruta)
        End Function
    End Class

    Friend Class Espacio
        Implements INamespace
        Private ReadOnly carpeta As String

        Public Sub New(carpeta As String)
            Me.carpeta = carpeta
        End Sub

        Public Function OpenTable(name As String) As ITable Implements INamespace.OpenTable
            Dim fichero As String = Path.Combine(carpeta, name & ".tsv")
            If Not File.Exists(fichero) Then Throw New FileNotFoundException("Table does not exist: " & name, fichero)
            Return New Tabla(fichero)
        End Function

        ' Holds no open handle: each table file is read whole when a scanner is created.
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Friend Class Tabla
        Implements ITable
        Private ReadOnly fichero As String

        Public Sub New(fichero As String)
            Me.fichero = fichero
        End Sub

        Public Function CreateScanner(scanSpec As ScanSpec) As ITableScanner Implements ITable.CreateScanner
            Dim celdas As New List(Of Cell)
            For Each linea As String In File.ReadAllLines(fichero, Encoding.UTF8)
                If linea.Trim() = "" OrElse linea.StartsWith("#") Then Continue For
                Dim campos As String() = linea.Split(New Char() {ControlChars.Tab}, 3)
                If campos.Length < 2 Then Throw New InvalidDataException("Bad cell line in " & fichero & ": " & linea)
                Dim columna As String() = campos(1).Split(New Char() {":"c}, 2)
                Dim c As New Cell
                c.Key = New Key With {.Row = campos(0), .ColumnFamily = columna(0), .ColumnQualifier = If(columna.Length > 1, columna(1), "")}
                If campos.Length > 2 Then c.Value = Encoding.UTF8.GetBytes(Desescapar(campos(2)))
                celdas.Add(c)
            Next
            ' OrderBy is stable, so the cells of one row keep their file order.
            Return New Escaner(Filtrar(celdas.OrderBy(Function(c) c.Key.Row, StringComparer.Ordinal).ToList(), If(scanSpec, New ScanSpec)))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Private Shared Function Desescapar(s As String) As String
            If Not s.Contains("\") Then Return s
            Dim sb As New StringBuilder
            Dim i As Integer = 0
            While i < s.Length
                If s(i) = "\"c AndAlso i + 1 < s.Length Then
                    i += 1
                    Select Case s(i)
                        Case "t"c : sb.Append(ControlChars.Tab)
                        Case "n"c : sb.Append(ControlChars.Lf)
                        Case "r"c : sb.Append(ControlChars.Cr)
                        Case Else : sb.Append(s(i))
                    End Select
                Else
                    sb.Append(s(i))
                End If
                i += 1
            End While
            Return sb.ToString()
        End Function

        Private Shared Function Filtrar(celdas As List(Of Cell), spec As ScanSpec) As List(Of Cell)
            Dim filas As HashSet(Of String) = If(spec.Rows.Count > 0, New HashSet(Of String)(spec.Rows, StringComparer.Ordinal), Nothing)
            Dim regFila As Regex = If(String.IsNullOrEmpty(spec.RowRegex), Nothing, New Regex(spec.RowRegex))
            Dim regValor As Regex = If(String.IsNullOrEmpty(spec.ValueRegex), Nothing, New Regex(spec.ValueRegex))
            Dim columnas As List(Of String) = spec.Columns
            If columnas.Count = 0 AndAlso spec.ColumnPredicates.Count > 0 Then columnas = spec.ColumnPredicates.Select(Function(p) p.ColumnFamily).ToList()

            ' Rows that pass the row list, the row regex and the column predicates.
            Dim elegidas As New HashSet(Of String)(StringComparer.Ordinal)
            For Each c As Cell In celdas
                Dim fila As String = c.Key.Row
                If filas IsNot Nothing AndAlso Not filas.Contains(fila) Then Continue For
                If regFila IsNot Nothing AndAlso Not regFila.IsMatch(fila) Then Continue For
                If spec.ColumnPredicates.Count = 0 OrElse spec.ColumnPredicates.Any(Function(p) Cumple(p, c)) Then elegidas.Add(fila)
            Next

            Dim salida As New List(Of Cell)
            Dim nFilas As Integer = 0
            Dim ultima As String = Nothing
            For Each c As Cell In celdas
                If Not elegidas.Contains(c.Key.Row) Then Continue For
                If columnas.Count > 0 AndAlso Not columnas.Any(Function(col) col = c.Key.ColumnFamily OrElse col = c.Key.ColumnFamily & ":" & c.Key.ColumnQualifier) Then Continue For
                If regValor IsNot Nothing AndAlso (c.Value Is Nothing OrElse Not regValor.IsMatch(Encoding.UTF8.GetString(c.Value))) Then Continue For
                If c.Key.Row <> ultima Then
                    If spec.MaxRows > 0 AndAlso nFilas = spec.MaxRows Then Exit For
                    nFilas += 1
                    ultima = c.Key.Row
                End If
                salida.Add(New Cell With {.Key = c.Key, .Value = If(spec.KeysOnly, Nothing, c.Value)})
            Next
            Return salida
        End Function

        Private Shared Function Cumple(p As ColumnPredicate, c As Cell) As Boolean
            If p.ColumnFamily <> c.Key.ColumnFamily OrElse c.Value Is Nothing Then Return False
            Dim buscado As Byte() = If(p.SearchValue, New Byte() {})
            If p.Match = MatchKind.Exact AndAlso c.Value.Length <> buscado.Length Then Return False
            If c.Value.Length < buscado.Length Then Return False
            For i As Integer = 0 To buscado.Length - 1
                If c.Value(i) <> buscado(i) Then Return False
            Next
            Return True
        End Function
    End Class

    Friend Class Escaner
        Implements ITableScanner
        Private ReadOnly celdas As List(Of Cell)
        Private posicion As Integer

        Public Sub New(celdas As List(Of Cell))
            Me.celdas = celdas
        End Sub

        ' Public so that callers holding the scanner as Object reach it late-bound.
        Public Function [Next](cell As Cell) As Boolean Implements ITableScanner.Next
            If posicion >= celdas.Count Then Return False
            cell.Key = celdas(posicion).Key
            cell.Value = celdas(posicion).Value
            posicion += 1
            Return True
        End Function

        ' A disposed scanner returns no more cells.
        Public Sub Dispose() Implements IDisposable.Dispose
            posicion = celdas.Count
        End Sub
    End Class

    Public Class Key
        Public Property Row As String
        Public Property ColumnFamily As String
        Public Property ColumnQualifier As String
    End Class

    Public Class Cell
        Public Property Key As Key = New Key
        Public Property Value As Byte()
    End Class

    Public Class ColumnPredicate
        Public Property ColumnFamily As String
        Public Property SearchValue As Byte()
        Public Property Match As MatchKind = MatchKind.Exact
    End Class

    Public Class ScanSpec
        Friend ReadOnly Rows As New List(Of String)
        Friend ReadOnly Columns As New List(Of String)
        Friend ReadOnly ColumnPredicates As New List(Of ColumnPredicate)

        Public Property KeysOnly As Boolean
        Public Property ScanAndFilter As Boolean
        Public Property MaxRows As Integer
        Public Property RowRegex As String
        Public Property ValueRegex As String

        Public Function AddRow(row As String) As ScanSpec
            Rows.Add(row)
            Return Me
        End Function

        Public Function AddRow(rows As IEnumerable(Of String)) As ScanSpec
            Me.Rows.AddRange(rows)
            Return Me
        End Function

        Public Function AddColumn(column As String) As ScanSpec
            Columns.Add(column)
            Return Me
        End Function

        Public Function AddColumnPredicate(columnPredicate As ColumnPredicate) As ScanSpec
            ColumnPredicates.Add(columnPredicate)
            Return Me
        End Function
    End Class

End Namespace

' Stand-in for Crystal Reports (CrystalDecisions.CrystalReports.Engine): the report document IxveVex loads, binds,
' fills formula fields in and exports. It cannot read .rpt templates; it keeps the bound tables and formula
' values, and ExportToDisk writes them as a plain PDF listing.
Imports System.IO
Imports System.Text

Namespace CrystalDecisions.CrystalReports.Engine

    ''' <summary>An area of the report layout; named only as a property type by the typed reports.</summary>
    Public Class Section
    End Class

    Public Class SectionCollection
        Private ReadOnly _sections As New List(Of Section)

        ''' <summary>The stand-in reads no layout, so there are no sections to return.</summary>
        Default Public ReadOnly Property Item(index As Integer) As Section
            Get
                ' The list is never filled, so every index throws ArgumentOutOfRangeException,
                ' whereas Crystal Reports returns the sections of the loaded report.
                Return _sections(index)
            End Get
        End Property
    End Class

    Public Class ReportDefinitionInfo
        Public ReadOnly Property Sections As New SectionCollection
    End Class

    ''' <summary>One table of the report; its rows come from SetDataSource.</summary>
    Public Class ReportTable
        Friend Data As DataTable

        Public Sub SetDataSource(val As Object)
            Data = ToTable(val)
        End Sub

        Friend Shared Function ToTable(val As Object) As DataTable
            If TypeOf val Is DataTable Then Return DirectCast(val, DataTable)
            If TypeOf val Is DataView Then Return DirectCast(val, DataView).ToTable()
            If TypeOf val Is DataSet AndAlso DirectCast(val, DataSet).Tables.Count > 0 Then Return DirectCast(val, DataSet).Tables(0)
            ' Object collections and data readers throw here, though Crystal Reports also accepts
            ' them as data sources.
            Throw New ArgumentException("Unsupported data source: " & If(val Is Nothing, "Nothing", val.GetType().FullName))
        End Function
    End Class

    ''' <summary>The report's tables by position; a position the caller binds is taken as existing.</summary>
    Public Class ReportTables
        Friend ReadOnly Items As New List(Of ReportTable)

        Default Public ReadOnly Property Item(index As Integer) As ReportTable
            Get
                If index < 0 Then Throw New ArgumentOutOfRangeException(NameOf(index))
                While Items.Count <= index
                    Items.Add(New ReportTable)
                End While
                Return Items(index)
            End Get
        End Property
    End Class

    Public Class ReportDatabase
        Public ReadOnly Property Tables As New ReportTables
    End Class

    Public Class FormulaFieldDefinition
        Public ReadOnly Property Name As String
        Public Property Text As String = ""

        Friend Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    ''' <summary>Formula fields by name, kept in the order the caller first names them.</summary>
    Public Class FormulaFieldDefinitions
        Friend ReadOnly Items As New List(Of FormulaFieldDefinition)

        Default Public ReadOnly Property Item(name As String) As FormulaFieldDefinition
            Get
                For Each f As FormulaFieldDefinition In Items
                    If String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase) Then Return f
                Next
                ' An unknown name adds a new field with empty Text, whereas Crystal Reports fails
                ' when the report defines no formula of that name.
                Dim field As New FormulaFieldDefinition(name)
                Items.Add(field)
                Return field
            End Get
        End Property
    End Class

    Public Class ReportDataDefinition
        Public ReadOnly Property FormulaFields As New FormulaFieldDefinitions
    End Class

    Public Class ReportDocument
        Inherits System.ComponentModel.Component

        Private _fileName As String
        Private _database As New ReportDatabase
        Private _dataDefinition As New ReportDataDefinition
        Private _reportDefinition As New ReportDefinitionInfo

        Public ReadOnly Property Database As ReportDatabase
            Get
                Return _database
            End Get
        End Property

        Public ReadOnly Property DataDefinition As ReportDataDefinition
            Get
                Return _dataDefinition
            End Get
        End Property

        Public ReadOnly Property ReportDefinition As ReportDefinitionInfo
            Get
                Return _reportDefinition
            End Get
        End Property

        ''' <summary>Opens a report template file; the file must exist.</summary>
        Public Sub Load(filename As String)
            ' Only the path is kept and the file is never read, so any existing file loads, even
            ' one that is not a report.
            If Not File.Exists(filename) Then Throw New FileNotFoundException("Report file not found: " & filename, filename)
            _fileName = filename
        End Sub

        ''' <summary>A DataTable binds the first table; a DataSet binds its tables by position.</summary>
        Public Sub SetDataSource(dataSet As Object)
            If TypeOf dataSet Is DataSet Then
                Dim ds As DataSet = DirectCast(dataSet, DataSet)
                ' Tables are matched by position, whereas Crystal Reports matches a DataSet's
                ' tables to the report's tables by name.
                For i As Integer = 0 To ds.Tables.Count - 1
                    _database.Tables(i).SetDataSource(ds.Tables(i))
                Next
            Else
                _database.Tables(0).SetDataSource(dataSet)
            End If
        End Sub

        ''' <summary>Writes the report's formula values and bound rows to fileName.</summary>
        Public Sub ExportToDisk(formatType As CrystalDecisions.Shared.ExportFormatType, fileName As String)
            If Not IsLoaded Then Throw New InvalidOperationException("The report has not been loaded.")
            PdfListing.Write(fileName, ListingLines())
        End Sub

        ''' <summary>Releases the template and the bound data.</summary>
        Public Sub Close()
            _fileName = Nothing
            _database = New ReportDatabase
            _dataDefinition = New ReportDataDefinition
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Friend Overridable ReadOnly Property IsLoaded As Boolean
            Get
                Return _fileName IsNot Nothing
            End Get
        End Property

        Friend Overridable ReadOnly Property Title As String
            Get
                Return If(_fileName Is Nothing, "", Path.GetFileName(_fileName))
            End Get
        End Property

        ''' <summary>The bound tables, in report order.</summary>
        Friend Function BoundTables() As List(Of DataTable)
            Dim result As New List(Of DataTable)
            For Each t As ReportTable In _database.Tables.Items
                If t.Data IsNot Nothing Then result.Add(t.Data)
            Next
            Return result
        End Function

        Friend Function FormulaSummary() As String
            Dim parts As New List(Of String)
            For Each f As FormulaFieldDefinition In _dataDefinition.FormulaFields.Items
                parts.Add(f.Name & ": " & f.Text)
            Next
            Return String.Join("   ", parts)
        End Function

        Private Function ListingLines() As List(Of String)
            Dim lines As New List(Of String) From {Title, ""}
            For Each f As FormulaFieldDefinition In _dataDefinition.FormulaFields.Items
                lines.Add(f.Name & ": " & f.Text)
            Next
            For Each t As DataTable In BoundTables()
                lines.Add("")
                lines.Add(t.TableName & " (" & t.Rows.Count & ")")
                Dim cells As New List(Of String)
                For Each c As DataColumn In t.Columns
                    cells.Add(c.ColumnName)
                Next
                lines.Add(String.Join(" | ", cells))
                For Each r As DataRow In t.Rows
                    cells.Clear()
                    For Each v As Object In r.ItemArray
                        cells.Add(Convert.ToString(v))
                    Next
                    lines.Add(String.Join(" | ", cells))
                Next
            Next
            Return lines
        End Function
    End Class

    ''' <summary>A report compiled into the program; its template is the embedded resource it names.</summary>
    Public Class ReportClass
        Inherits ReportDocument

        Public Overridable Property ResourceName As String
        Public Overridable Property NewGenerator As Boolean
        Public Overridable Property FullResourceName As String

        Friend Overrides ReadOnly Property IsLoaded As Boolean
            Get
                ' Counts as loaded without reading any embedded resource, so ExportToDisk goes
                ' ahead even when ResourceName is unset.
                Return True
            End Get
        End Property

        Friend Overrides ReadOnly Property Title As String
            Get
                Return If(ResourceName, Me.GetType().Name)
            End Get
        End Property
    End Class

    ''' <summary>Writes text lines as a minimal PDF: Courier 8 pt on A4 pages.</summary>
    Friend NotInheritable Class PdfListing
        Private Const CharsPerLine As Integer = 110
        Private Const LinesPerPage As Integer = 76

        Friend Shared Sub Write(fileName As String, lines As IEnumerable(Of String))
            Dim wrapped As New List(Of String)
            For Each line As String In lines
                Dim rest As String = If(line, "")
                Do
                    Dim n As Integer = Math.Min(CharsPerLine, rest.Length)
                    wrapped.Add(rest.Substring(0, n))
                    rest = rest.Substring(n)
                Loop While rest.Length > 0
            Next
            Dim pageCount As Integer = Math.Max(1, (wrapped.Count + LinesPerPage - 1) \ LinesPerPage)

            ' Objects: 1 catalog, 2 page tree, 3 font, then a page and its content stream for each page.
            Dim objects As New List(Of Byte())
            Dim kids As New StringBuilder
            For p As Integer = 0 To pageCount - 1
                kids.Append(4 + 2 * p).Append(" 0 R ")
            Next
            objects.Add(Bytes("<< /Type /Catalog /Pages 2 0 R >>"))
            objects.Add(Bytes("<< /Type /Pages /Kids [" & kids.ToString() & "] /Count " & pageCount & " >>"))
            objects.Add(Bytes("<< /Type /Font /Subtype /Type1 /BaseFont /Courier /Encoding /WinAnsiEncoding >>"))
            For p As Integer = 0 To pageCount - 1
                Dim content As New StringBuilder("BT /F1 8 Tf 10 TL 36 806 Td" & vbLf)
                For i As Integer = p * LinesPerPage To Math.Min(wrapped.Count, (p + 1) * LinesPerPage) - 1
                    content.Append("(").Append(Escape(wrapped(i))).Append(") Tj T*").Append(vbLf)
                Next
                content.Append("ET")
                Dim stream As Byte() = Bytes(content.ToString())
                objects.Add(Bytes("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " & (5 + 2 * p) & " 0 R >>"))
                objects.Add(Bytes("<< /Length " & stream.Length & " >>" & vbLf & "stream" & vbLf).Concat(stream).Concat(Bytes(vbLf & "endstream")).ToArray())
            Next

            Using ms As New MemoryStream
                Dim put = Sub(b As Byte()) ms.Write(b, 0, b.Length)
                put(Bytes("%PDF-1.4" & vbLf))
                Dim offsets As New List(Of Long)
                For i As Integer = 0 To objects.Count - 1
                    offsets.Add(ms.Position)
                    put(Bytes((i + 1) & " 0 obj" & vbLf))
                    put(objects(i))
                    put(Bytes(vbLf & "endobj" & vbLf))
                Next
                Dim xref As Long = ms.Position
                Dim table As New StringBuilder("xref" & vbLf & "0 " & (objects.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each o As Long In offsets
                    table.Append(o.ToString("0000000000")).Append(" 00000 n ").Append(vbLf)
                Next
                table.Append("trailer" & vbLf & "<< /Size " & (objects.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
                put(Bytes(table.ToString()))
                File.WriteAllBytes(fileName, ms.ToArray())
            End Using
        End Sub

        Private Shared Function Escape(s As String) As String
            Return s.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)").Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ")
        End Function

        ''' <summary>WinAnsi bytes: Latin-1 characters as they are, the euro sign as 0x80, anything else as '?'.</summary>
        Private Shared Function Bytes(s As String) As Byte()
            Dim b(s.Length - 1) As Byte
            For i As Integer = 0 To s.Length - 1
                Dim c As Integer = AscW(s(i))
                b(i) = CByte(If(c = &H20AC, &H80, If(c < 256, c, AscW("?"c))))
            Next
            Return b
        End Function
    End Class

End Namespace

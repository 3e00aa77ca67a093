' Stand-in for the Crystal Reports viewer (CrystalDecisions.Windows.Forms.CrystalReportViewer). It cannot render
' a report layout; it shows the report's formula values above a grid of its bound rows.
Namespace CrystalDecisions.Windows.Forms

    Public Enum ToolPanelViewType
        None
    End Enum

    Public Class CrystalReportViewer
        Inherits UserControl

        Private ReadOnly _header As New Label With {.Dock = DockStyle.Top, .AutoEllipsis = True}
        Private ReadOnly _grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
                                                         .AllowUserToDeleteRows = False}
        Private _reportSource As Object

        Public Sub New()
            Controls.Add(_grid)
            Controls.Add(_header)
        End Sub

        Public Property ActiveViewIndex As Integer = -1
        Public Property ToolPanelView As ToolPanelViewType = ToolPanelViewType.None
        Public Property ShowGroupTreeButton As Boolean = True

        ''' <summary>The report shown: a ReportDocument, or a cached report that creates one.</summary>
        Public Property ReportSource As Object
            Get
                Return _reportSource
            End Get
            Set(value As Object)
                _reportSource = value
                Dim report As CrystalDecisions.CrystalReports.Engine.ReportDocument = TryCast(value, CrystalDecisions.CrystalReports.Engine.ReportDocument)
                If report Is Nothing AndAlso TypeOf value Is CrystalDecisions.ReportSource.ICachedReport Then
                    report = DirectCast(value, CrystalDecisions.ReportSource.ICachedReport).CreateReport()
                End If
                If report Is Nothing Then
                    _header.Text = ""
                    _grid.DataSource = Nothing
                    Return
                End If
                _header.Text = (report.Title & "   " & report.FormulaSummary()).Trim()
                Dim tables As List(Of DataTable) = report.BoundTables()
                ' Only the first bound table is shown, and rows of further tables never appear,
                ' whereas the real viewer lays out every table through the report.
                _grid.DataSource = If(tables.Count > 0, tables(0), Nothing)
            End Set
        End Property

    End Class

End Namespace

' Stand-in for Crystal Reports (CrystalDecisions.Shared and CrystalDecisions.ReportSource): the export format,
' the marker and request types and the cache interface that IxveVex's report wrappers implement.
Namespace CrystalDecisions.[Shared]

    Public Enum ExportFormatType
        PortableDocFormat
    End Enum

    ''' <summary>Named only by the report wrappers' toolbox attribute.</summary>
    Public Class ExportOptions
    End Class

    ''' <summary>The request a cached report is asked for; the wrappers ignore it.</summary>
    Public Class RequestContext
    End Class

End Namespace

Namespace CrystalDecisions.ReportSource

    Public Interface ICachedReport
        Property IsCacheable As Boolean
        Property ShareDBLogonInfo As Boolean
        Property CacheTimeOut As TimeSpan
        Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Function GetCustomizedCacheKey(request As CrystalDecisions.Shared.RequestContext) As String
    End Interface

    Public NotInheritable Class CachedReportConstants
        Private Sub New()
        End Sub

        Public Shared ReadOnly DEFAULT_TIMEOUT As TimeSpan = TimeSpan.FromMinutes(30)
    End Class

End Namespace

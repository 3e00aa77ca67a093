' Lets a caching report host use crTPTablaClientes through ICachedReport. Fixed property values
' say the report is cacheable, uses the default timeout and does not share logons, and
' CreateReport builds each instance.
Imports System.ComponentModel
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedcrTPTablaClientes
    Inherits Component
    Implements ICachedReport
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Because the setters are empty, assigning to IsCacheable, ShareDBLogonInfo or CacheTimeOut
    ''' has no effect; overriding is the only way to change them.
    ''' </summary>
    Public Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set
        End Set
    End Property

    Public Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set
        End Set
    End Property

    Public Overridable Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
        Get
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set
        End Set
    End Property

    ''' <summary>
    ''' A fresh crTPTablaClientes is created on each call and given this component's Site, so it
    ''' sits in the same container.
    ''' </summary>
    Public Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport
        Dim rpt As New crTPTablaClientes()
        rpt.Site = Me.Site

        Return rpt
    End Function

    Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
        Dim key As String = Nothing

        Return key
    End Function
End Class

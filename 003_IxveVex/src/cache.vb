' Wraps each of eight report classes in a designer component that implements Crystal Reports'
' ICachedReport, so the reporting engine can ask the wrapper for report instances and caching
' settings. Every wrapper follows the same pattern: CreateReport builds a fresh report of its
' paired type and hands it the wrapper's own Site, and the other four members return fixed
' answers. Caching is switched on, database logon info is not shared, the timeout is
' CachedReportConstants.DEFAULT_TIMEOUT, and no custom cache key is produced. Property setters
' have empty bodies, so assigning these properties changes nothing, and a different policy needs a
' subclass that overrides the getter.
Option Explicit On

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.ComponentModel

''' <summary>
''' The ToolboxBitmap attribute takes the "report.bmp" resource from the assembly that holds
''' ExportOptions, so the designer toolbox shows this component with that icon. The class keeps no
''' fields; everything it reports comes from the members below.
''' </summary>
<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedcrTPApliTarifaPlanaFacturasControl
Inherits Component
            Implements ICachedReport
             ''' <summary>
             ''' Builds a new report object on every call and keeps no reference to it, so any cache
             ''' sits outside this class. Copying Me.Site lets the report reach the same designer
             ''' container services as this wrapper; if the wrapper has not been sited, Me.Site is
             ''' Nothing and the report gets Nothing too.
             ''' </summary>
             Public Overridable Function CreateReport() As ReportDocument Implements _
                CrystalDecisions.ReportSource.ICachedReport.CreateReport
                 Dim report As crTPApliTarifaPlanaFacturasControl = New crTPApliTarifaPlanaFacturasControl
                report.Site = Me.Site
                Return report
            End Function
             ''' <summary>
             ''' The request argument is never read, so every request gets the same Nothing result.
             ''' A key that varies with the request, for example with its parameters, would have to
             ''' be built here.
             ''' </summary>
             Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements _
                CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
                 Dim key As String = Nothing
                Return key
            End Function
             ''' <summary>
             ''' The getter always returns True and the setter body is empty, so code that sets
             ''' IsCacheable to False still reads back True. To turn caching off for this report,
             ''' override this property instead.
             ''' </summary>
             Public Overridable Property IsCacheable() As Boolean Implements _
                CrystalDecisions.ReportSource.ICachedReport.IsCacheable
                 Get
                    Return true
                End Get
                Set
                End Set
            End Property
             ''' <summary>
             ''' Returns False, which keeps database logon details from being shared between cached
             ''' report instances. As with the other properties, assignments are discarded.
             ''' </summary>
             Public Overridable Property ShareDBLogonInfo() As Boolean Implements _
                CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
                 Get
                    Return False
                End Get
                Set
                End Set
            End Property
             ''' <summary>
             ''' The timeout comes from the shared CachedReportConstants.DEFAULT_TIMEOUT, so
             ''' changing that constant changes every wrapper in this file at once. Setting
             ''' CacheTimeOut on one instance has no effect.
             ''' </summary>
             Public Overridable Property CacheTimeOut() As TimeSpan Implements _
                CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
                 Get
                    Return CachedReportConstants.DEFAULT_TIMEOUT
                End Get
                Set
                End Set
            End Property
        End Class

''' <summary>
''' Same pattern as the wrapper above, paired with crTPConsulFacturaBaseILiqui; only the report type
''' created differs.
''' </summary>
<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedcrTPConsulFacturaBaseILiqui
Inherits Component
            Implements ICachedReport
             ''' <summary>
             ''' Each call returns a separate crTPConsulFacturaBaseILiqui that carries this
             ''' component's Site.
             ''' </summary>
             Public Overridable Function CreateReport() As ReportDocument Implements _
                CrystalDecisions.ReportSource.ICachedReport.CreateReport
                 Dim report As crTPConsulFacturaBaseILiqui = New crTPConsulFacturaBaseILiqui
                report.Site = Me.Site
                Return report
            End Function
             ''' <summary>
             ''' Returns Nothing whatever the request holds.
             ''' </summary>
             Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements _
                CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
                 Dim key As String = Nothing
                Return key
            End Function
             ''' <summary>
             ''' Fixed at True; the empty Set drops any assigned value.
             ''' </summary>
             Public Overridable Property IsCacheable() As Boolean Implements _
                CrystalDecisions.ReportSource.ICachedReport.IsCacheable
                 Get
                    Return true
                End Get
                Set
                End Set
            End Property
             Public Overridable Property ShareDBLogonInfo() As Boolean Implements _
                CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
                 Get
                    Return False
                End Get
                Set
                End Set
            End Property
             ''' <summary>
             ''' Shares the default timeout constant used by all eight wrappers.
             ''' </summary>
             Public Overridable Property CacheTimeOut() As TimeSpan Implements _
                CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
                 Get
                    Return CachedReportConstants.DEFAULT_TIMEOUT
                End Get
                Set
                End Set
            End Property
        End Class

''' <summary>
''' Wrapper for crTPConsulLiquiFacturas with the same fixed caching answers as the wrappers above.
''' </summary>
<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedcrTPConsulLiquiFacturas
Inherits Component
            Implements ICachedReport
             ''' <summary>
             ''' A new report per call, so two callers never receive the same object from this
             ''' method.
             ''' </summary>
             Public Overridable Function CreateReport() As ReportDocument Implements _
                CrystalDecisions.ReportSource.ICachedReport.CreateReport
                 Dim report As crTPConsulLiquiFacturas = New crTPConsulLiquiFacturas
                report.Site = Me.Site
                Return report
            End Function
             Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements _
                CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
                 Dim key As String = Nothing
                Return key
            End Function
             ''' <summary>
             ''' Reads back True even after it has been assigned False.
             ''' </summary>
             Public Overridable Property IsCacheable() As Boolean Implements _
                CrystalDecisions.ReportSource.ICachedReport.IsCacheable
                 Get
                    Return true
                End Get
                Set
                End Set
            End Property
             ''' <summary>
             ''' Logon info is not shared for this report either.
             ''' </summary>
             Public Overridable Property ShareDBLogonInfo() As Boolean Implements _
                CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
                 Get
                    Return False
                End Get
                Set
                End Set
            End Property
             Public Overridable Property CacheTimeOut() As TimeSpan Implements _
                CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
                 Get
                    Return CachedReportConstants.DEFAULT_TIMEOUT
                End Get
                Set
                End Set
            End Property
        End Class

''' <summary>
''' Wrapper for crTPConsulRecibosLiqui; the members differ from the others only in the report type
''' created.
''' </summary>
<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedcrTPConsulRecibosLiqui
Inherits Component
            Implements ICachedReport
             ''' <summary>
             ''' The Site is copied before the report is returned, so the caller gets an already
             ''' sited instance.
             ''' </summary>
             Public Overridable Function CreateReport() As ReportDocument Implements _
                CrystalDecisions.ReportSource.ICachedReport.CreateReport
                 Dim report As crTPConsulRecibosLiqui = New crTPConsulRecibosLiqui
                report.Site = Me.Site
                Return report
            End Function
             ''' <summary>
             ''' The ignored request means this report's cache key never depends on the request.
             ''' </summary>
             Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements _
                CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
                 Dim key As String = Nothing
                Return key
            End Function
             Public Overridable Property IsCacheable() As Boolean Implements _
                CrystalDecisions.ReportSource.ICachedReport.IsCacheable
                 Get
                    Return true
                End Get
                Set
                End Set
            End Property
             Public Overridable Property ShareDBLogonInfo() As Boolean Implements _
                CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
                 Get
                    Return False
                End Get
                Set
                End Set
            End Property
             Public Overridable Property CacheTimeOut() As TimeSpan Implements _
                CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
                 Get
                    Return CachedReportConstants.DEFAULT_TIMEOUT
                End Get
                Set
                End Set
            End Property
        End Class

''' <summary>
''' Wrapper for crTPDetallada, which is separate from the crTPDetalladaControl wrapper below; each
''' creates only its own report type.
''' </summary>
<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedcrTPDetallada
Inherits Component
            Implements ICachedReport
             ''' <summary>
             ''' Changing the type created here changes only this wrapper.
             ''' </summary>
             Public Overridable Function CreateReport() As ReportDocument Implements _
                CrystalDecisions.ReportSource.ICachedReport.CreateReport
                 Dim report As crTPDetallada = New crTPDetallada
                report.Site = Me.Site
                Return report
            End Function
             Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements _
                CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
                 Dim key As String = Nothing
                Return key
            End Function
             ''' <summary>
             ''' Being Overridable, this and the other members can be replaced in a subclass, which
             ''' is the only way to change their values.
             ''' </summary>
             Public Overridable Property IsCacheable() As Boolean Implements _
                CrystalDecisions.ReportSource.ICachedReport.IsCacheable
                 Get
                    Return true
                End Get
                Set
                End Set
            End Property
             Public Overridable Property ShareDBLogonInfo() As Boolean Implements _
                CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
                 Get
                    Return False
                End Get
                Set
                End Set
            End Property
             Public Overridable Property CacheTimeOut() As TimeSpan Implements _
                CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
                 Get
                    Return CachedReportConstants.DEFAULT_TIMEOUT
                End Get
                Set
                End Set
            End Property
        End Class

''' <summary>
''' Wrapper for crTPDetalladaControl with the same settings as every other class in this file.
''' </summary>
<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedcrTPDetalladaControl
Inherits Component
            Implements ICachedReport
             ''' <summary>
             ''' A new crTPDetalladaControl is built and given this component's Site on every call.
             ''' </summary>
             Public Overridable Function CreateReport() As ReportDocument Implements _
                CrystalDecisions.ReportSource.ICachedReport.CreateReport
                 Dim report As crTPDetalladaControl = New crTPDetalladaControl
                report.Site = Me.Site
                Return report
            End Function
             Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements _
                CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
                 Dim key As String = Nothing
                Return key
            End Function
             Public Overridable Property IsCacheable() As Boolean Implements _
                CrystalDecisions.ReportSource.ICachedReport.IsCacheable
                 Get
                    Return true
                End Get
                Set
                End Set
            End Property
             Public Overridable Property ShareDBLogonInfo() As Boolean Implements _
                CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
                 Get
                    Return False
                End Get
                Set
                End Set
            End Property
             ''' <summary>
             ''' Returns the shared default timeout; the empty setter means callers cannot shorten
             ''' or lengthen it per instance.
             ''' </summary>
             Public Overridable Property CacheTimeOut() As TimeSpan Implements _
                CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
                 Get
                    Return CachedReportConstants.DEFAULT_TIMEOUT
                End Get
                Set
                End Set
            End Property
        End Class

''' <summary>
''' Wrapper for crTPLiquiDesvios, which is paired with the crTPLiquiDesviosControl wrapper that
''' follows.
''' </summary>
<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedcrTPLiquiDesvios
Inherits Component
            Implements ICachedReport
             ''' <summary>
             ''' A new crTPLiquiDesvios per call, sited like the wrapper.
             ''' </summary>
             Public Overridable Function CreateReport() As ReportDocument Implements _
                CrystalDecisions.ReportSource.ICachedReport.CreateReport
                 Dim report As crTPLiquiDesvios = New crTPLiquiDesvios
                report.Site = Me.Site
                Return report
            End Function
             Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements _
                CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
                 Dim key As String = Nothing
                Return key
            End Function
             Public Overridable Property IsCacheable() As Boolean Implements _
                CrystalDecisions.ReportSource.ICachedReport.IsCacheable
                 Get
                    Return true
                End Get
                Set
                End Set
            End Property
             ''' <summary>
             ''' False here as well, whatever is assigned.
             ''' </summary>
             Public Overridable Property ShareDBLogonInfo() As Boolean Implements _
                CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
                 Get
                    Return False
                End Get
                Set
                End Set
            End Property
             Public Overridable Property CacheTimeOut() As TimeSpan Implements _
                CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
                 Get
                    Return CachedReportConstants.DEFAULT_TIMEOUT
                End Get
                Set
                End Set
            End Property
        End Class

''' <summary>
''' Last wrapper, for crTPLiquiDesviosControl; like the others it holds no state of its own.
''' </summary>
<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedcrTPLiquiDesviosControl
Inherits Component
            Implements ICachedReport
             ''' <summary>
             ''' The report is new on each call, and its Site is whatever this component's Site is
             ''' at that moment.
             ''' </summary>
             Public Overridable Function CreateReport() As ReportDocument Implements _
                CrystalDecisions.ReportSource.ICachedReport.CreateReport
                 Dim report As crTPLiquiDesviosControl = New crTPLiquiDesviosControl
                report.Site = Me.Site
                Return report
            End Function
             ''' <summary>
             ''' Returns Nothing for every request, the same as the other seven wrappers.
             ''' </summary>
             Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String Implements _
                CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
                 Dim key As String = Nothing
                Return key
            End Function
             ''' <summary>
             ''' Always True, so this report is always reported as cacheable.
             ''' </summary>
             Public Overridable Property IsCacheable() As Boolean Implements _
                CrystalDecisions.ReportSource.ICachedReport.IsCacheable
                 Get
                    Return true
                End Get
                Set
                End Set
            End Property
             Public Overridable Property ShareDBLogonInfo() As Boolean Implements _
                CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
                 Get
                    Return False
                End Get
                Set
                End Set
            End Property
             ''' <summary>
             ''' Bound to CachedReportConstants.DEFAULT_TIMEOUT like every other wrapper here.
             ''' </summary>
             Public Overridable Property CacheTimeOut() As TimeSpan Implements _
                CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
                 Get
                    Return CachedReportConstants.DEFAULT_TIMEOUT
                End Get
                Set
                End Set
            End Property
        End Class

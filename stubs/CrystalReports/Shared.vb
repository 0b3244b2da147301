' Stand-in for the shared types of Crystal Reports (CrystalDecisions.Shared and
' CrystalDecisions.ReportSource): only those that the parts name.
Namespace CrystalDecisions.Shared

    Public Enum Alignment
        DefaultAlign = 0
        LeftAlign = 1
        HorizontalCenterAlign = 2
    End Enum

    Public Enum LineStyle
        NoLine = 0
        SingleLine = 1
    End Enum

    Public Enum ReportObjectKind
        FieldObject = 1
        TextObject = 2
        LineObject = 3
    End Enum

    ''' <summary>Named by the typed reports' toolbox-bitmap attributes.</summary>
    Public Class ExportOptions
    End Class

    Public Class RequestContext
    End Class

End Namespace

Namespace CrystalDecisions.ReportSource

    Public Interface ICachedReport
        Property IsCacheable As Boolean
        Property ShareDBLogonInfo As Boolean
        Property CacheTimeOut As System.TimeSpan
        Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String
    End Interface

    Public NotInheritable Class CachedReportConstants
        Public Shared ReadOnly DEFAULT_TIMEOUT As System.TimeSpan = System.TimeSpan.FromHours(48)
    End Class

End Namespace

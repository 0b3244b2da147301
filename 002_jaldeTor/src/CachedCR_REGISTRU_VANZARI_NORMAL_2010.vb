' Wraps the CR_REGISTRU_VANZARI_NORMAL_2010 report so that a Crystal Reports report source can ask
' it for new report instances and for cache settings. CreateReport makes each instance. The
' properties and GetCustomizedCacheKey just hand back the fields below or a fixed Nothing.
Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

<ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
Public Class CachedCR_REGISTRU_VANZARI_NORMAL_2010
    Inherits Component
    Implements ICachedReport

#Region " Instance Variables "

    ''' <summary>
    ''' Defaults to True, so caching is offered until IsCacheable is set to False.
    ''' </summary>
    Private m_isCacheable As Boolean = True

    ''' <summary>
    ''' Defaults to False, so database logon details stay unshared between cached copies unless
    ''' ShareDBLogonInfo changes it.
    ''' </summary>
    Private m_shareDBLogonInfo As Boolean = False

    Private m_cacheTimeOut As TimeSpan = CachedReportConstants.DEFAULT_TIMEOUT

#End Region

#Region " Constructors & Destructor "

    Public Sub New()

    End Sub

#End Region

#Region " CachedCR_REGISTRU_VANZARI_NORMAL_2010 Report Creation Method "

    Public Overridable Function CreateReport() As ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport

        Dim rpt As New CR_REGISTRU_VANZARI_NORMAL_2010
        ' Each call creates a fresh document carrying this component's Site, which stays Nothing
        ' if the component has no container.
        rpt.Site = Me.Site

        Return rpt

    End Function

#End Region

#Region " ICachedReport Properties "

    Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get

            Return Me.m_isCacheable

        End Get

        Set(ByVal Value As Boolean)

            Me.m_isCacheable = Value

        End Set
    End Property

    Public Overridable Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get

            Return Me.m_shareDBLogonInfo

        End Get

        Set(ByVal Value As Boolean)

            Me.m_shareDBLogonInfo = Value

        End Set
    End Property

    Public Overridable Property CacheTimeOut() As TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
        Get

            Return Me.m_cacheTimeOut

        End Get

        Set(ByVal Value As TimeSpan)

            Me.m_cacheTimeOut = Value

        End Set
    End Property

#End Region

#Region " ICachedReport Methods "

    Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey

        ' The request argument is ignored and Nothing is returned for every call, so no custom
        ' cache key comes from here.
        Dim key As String = Nothing

        Return key

    End Function

#End Region


End Class

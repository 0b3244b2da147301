' Exposes the embedded layout CR_REGISTRU_CUMPARARI_NORMAL.rpt as a typed report class, together
' with a cached-report component that creates it on demand. CreateReport on the component builds a
' new report and hands it the component's Site, while the component's cache settings are constants
' that ignore assignment. The report class names its embedded resource and maps sixteen section
' properties onto fixed positions in the layout, with the same names and indexes as the CONTINUARE
' report. Those positions hold only while the .rpt keeps its section order.
Option Explicit On

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

    
''' <summary>
''' The icon comes from the report.bmp resource located beside ExportOptions in the Crystal shared
''' library, not from this project.
''' </summary>
<Global.System.Drawing.ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedCR_REGISTRU_CUMPARARI_NORMAL
    Inherits Global.System.ComponentModel.Component
    Implements ICachedReport

    ''' <summary>
    ''' Each call yields a separate CR_REGISTRU_CUMPARARI_NORMAL instance; nothing is kept on the
    ''' component between calls.
    ''' </summary>
    Public Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport

        Dim rpt As New CR_REGISTRU_CUMPARARI_NORMAL
        ' Copying Site gives the new report access to the same container and services as this
        ' component, if it was sited in one.
        rpt.Site = me.Site
        return rpt

    End Function

    ''' <summary>
    ''' The request is not inspected, so this report never adds its own part to the cache key.
    ''' </summary>
    Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
        Dim key As String
        ' By default the key returned by RequestContext is used
        key = Nothing
        Return key
    End Function

    ''' <summary>
    ''' Reports itself as always cacheable; the empty setter means callers cannot switch caching off
    ''' through this property.
    ''' </summary>
    Public Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
        Get
            return True
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Fixed at False, so logon information is not shared between cached instances; writes to the
    ''' property are dropped.
    ''' </summary>
    Public Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Always the library's default timeout constant; the setter is a no-op, so change the getter
    ''' or override it to use another span.
    ''' </summary>
    Public Overridable Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
        Get
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal value As TimeSpan)

        End Set
    End Property

End Class

''' <summary>
''' Typed report class for the NORMAL layout, built on ReportClass, with every writable property
''' turned into a constant.
''' </summary>
Public Class CR_REGISTRU_CUMPARARI_NORMAL
    inherits global.CrystalDecisions.CrystalReports.Engine.ReportClass

    ''' <summary>
    ''' Short resource name of the .rpt; it has to agree with the file name and with the tail of
    ''' FullResourceName.
    ''' </summary>
    Public Overrides Property ResourceName() As String
        Get
            Return "CR_REGISTRU_CUMPARARI_NORMAL.rpt"
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Constant True, with writes ignored, so the base class always gets the same answer.
    ''' </summary>
    Public Overrides Property NewGenerator() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Namespace-qualified name of the embedded .rpt; it must equal the manifest resource name, so
    ''' a rename of the file or root namespace means editing it here.
    ''' </summary>
    Public Overrides Property FullResourceName() As String
        Get
            Return "jaldeTor.CR_REGISTRU_CUMPARARI_NORMAL.rpt"
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Section lookups go purely by position in ReportDefinition.Sections; the attributes keep
    ''' these properties out of the property grid and out of designer-generated code.
    ''' </summary>
    <Global.System.ComponentModel.Browsable(false),Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly property Section1() As Global.CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(0)
        End Get
    End Property
    <Global.System.ComponentModel.Browsable(false),Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly property PageHeaderSection1() As Global.CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(1)
        End Get
    End Property
    <Global.System.ComponentModel.Browsable(false),Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly property Section13() As Global.CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' The numbers in the names are not positions: Section13 returns index 2, the third
            ' section in the layout.
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property
    <Global.System.ComponentModel.Browsable(false),Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly property Section2() As Global.CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Section2 returns index 3, so moving sections in the .rpt silently changes what this
            ' property hands back.
            Return Me.ReportDefinition.Sections(3)
        End Get
    End Property
    <Global.System.ComponentModel.Browsable(false),Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly property Section6() As Global.CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(4)
        End Get
    End Property
    <Global.System.ComponentModel.Browsable(false),Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly property Section9() As Global.CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Section9 returns index 5, right after Section6 at index 4.
            Return Me.ReportDefinition.Sections(5)
        End Get
    End Property
    <Global.System.ComponentModel.Browsable(false),Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly property Section7() As Global.CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(6)
        End Get
    End Property
    <Global.System.ComponentModel.Browsable(false),Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly property Section11() As Global.CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(7)
        End Get
    End Property
    <Global.System.ComponentModel.Browsable(false),Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly property Section12() As Global.CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(8)
        End Get
    End Property
    <Global.System.ComponentModel.Browsable(false),Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly property Section3() As Global.CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(9)
        End Get
    End Property
    <Global.System.ComponentModel.Browsable(false),Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly property Section14() As Global.CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Section14 returns index 10; Section15 follows at index 11.
            Return Me.ReportDefinition.Sections(10)
        End Get
    End Property
    <Global.System.ComponentModel.Browsable(false),Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly property Section15() As Global.CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(11)
        End Get
    End Property
    <Global.System.ComponentModel.Browsable(false),Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly property Section8() As Global.CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(12)
        End Get
    End Property
    <Global.System.ComponentModel.Browsable(false),Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly property Section10() As Global.CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(13)
        End Get
    End Property
    <Global.System.ComponentModel.Browsable(false),Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly property Section4() As Global.CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(14)
        End Get
    End Property
    <Global.System.ComponentModel.Browsable(false),Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly property Section5() As Global.CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Index 15 is the highest used, so the layout must contain at least 16 sections for
            ' all of these getters to work.
            Return Me.ReportDefinition.Sections(15)
        End Get
    End Property
End Class

' Provides the embedded layout CR_REGISTRU_CUMPARARI_SPECIAL.rpt as a typed report class, plus a
' cached-report component that produces it. A caller obtains a report through the component's
' CreateReport, which creates a fresh object and copies the component's Site to it. Every cache
' setting on the component is a constant whose setter does nothing. The report class points the
' engine at its embedded resource by name and reaches sixteen sections by fixed index, in the same
' order as the other two purchase-register reports. Reordering sections in the .rpt therefore
' changes what each section property returns.
Option Explicit On

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

    
''' <summary>
''' The report.bmp icon is taken from the assembly holding ExportOptions, so no bitmap is needed in
''' this project.
''' </summary>
<Global.System.Drawing.ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedCR_REGISTRU_CUMPARARI_SPECIAL
    Inherits Global.System.ComponentModel.Component
    Implements ICachedReport

    ''' <summary>
    ''' A new CR_REGISTRU_CUMPARARI_SPECIAL is created per call; the component holds no report of
    ''' its own.
    ''' </summary>
    Public Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport

        Dim rpt As New CR_REGISTRU_CUMPARARI_SPECIAL
        ' The report receives the component's Site so it shares that container and its services.
        rpt.Site = me.Site
        return rpt

    End Function

    ''' <summary>
    ''' Since the request is ignored, this report supplies no custom key and relies on the default
    ''' one.
    ''' </summary>
    Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
        Dim key As String
        ' By default the key returned by RequestContext is used
        key = Nothing
        Return key
    End Function

    ''' <summary>
    ''' Constant True; because the setter is empty, caching cannot be disabled through this
    ''' property.
    ''' </summary>
    Public Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
        Get
            return True
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Constant False, so cached copies do not share database logon details, whatever value is
    ''' assigned.
    ''' </summary>
    Public Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Returns the standard timeout constant from the library, and assignments are discarded, so a
    ''' different timeout means changing this getter.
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
''' Typed report class for the SPECIAL layout; like its cached companion, its settable properties
''' ignore writes.
''' </summary>
Public Class CR_REGISTRU_CUMPARARI_SPECIAL
    inherits global.CrystalDecisions.CrystalReports.Engine.ReportClass

    ''' <summary>
    ''' File name of the embedded layout, to be kept in line with the actual .rpt and with
    ''' FullResourceName.
    ''' </summary>
    Public Overrides Property ResourceName() As String
        Get
            Return "CR_REGISTRU_CUMPARARI_SPECIAL.rpt"
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Always True; the setter drops any value given.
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
    ''' Full manifest name of the embedded .rpt, root namespace first; it must change along with any
    ''' rename of the file or namespace, or the layout will not be found.
    ''' </summary>
    Public Overrides Property FullResourceName() As String
        Get
            Return "jaldeTor.CR_REGISTRU_CUMPARARI_SPECIAL.rpt"
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Every section property indexes ReportDefinition.Sections by position; the attributes keep it
    ''' hidden in the property grid and unserialized by the designer.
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
            ' Section13 is the third section, index 2, showing that the names carry no positional
            ' meaning.
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property
    <Global.System.ComponentModel.Browsable(false),Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly property Section2() As Global.CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Section2 is at index 3; changing section order in the .rpt changes what this and the
            ' neighbouring properties return.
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
            ' Section9 is at index 5, the sixth section.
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
            ' Section14 reads index 10, and Section15 reads index 11.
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
            ' The final property reads index 15, so all of these getters resolve only when the
            ' layout has at least 16 sections.
            Return Me.ReportDefinition.Sections(15)
        End Get
    End Property

End Class

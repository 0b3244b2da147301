Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' Typed wrapper for the embedded CR_REPORT_JVN layout. Its setters throw away what they are given,
''' so assigning ResourceName, NewGenerator or FullResourceName has no effect.
''' </summary>
Public Class CR_REPORT_JVN
    Inherits ReportClass

    Public Overrides Property ResourceName() As String
        Get
            Return "CR_REPORT_JVN.rpt"
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property

    Public Overrides Property NewGenerator() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' This must equal the manifest name of the embedded .rpt, prefix included, or the layout
    ''' cannot be found when the report definition is first read.
    ''' </summary>
    Public Overrides Property FullResourceName() As String
        Get
            Return "jaldeTor.CR_REPORT_JVN.rpt"
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property
    ''' <summary>
    ''' Section13, Section2 and Section9 map to positions 0, 1 and 2 of the definition's section
    ''' list, whatever their names suggest. Keep their order in step with the layout file; the
    ''' attributes keep them out of the designer.
    ''' </summary>
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section13() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(0)
        End Get
    End Property
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section2() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(1)
        End Get
    End Property
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section9() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property
End Class

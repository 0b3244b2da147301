' Stand-in for the Crystal Reports engine (CrystalDecisions.CrystalReports.Engine), a renderer that
' is not to be had here. A report's layout is read from the manifest resource that
' FullResourceName names in the report's own assembly, in this stand-in's own plain text form:
'   [SectionName]                         starts a section
'   text  Name Left Top Text...           a text object
'   field Name Left Top                   a field object
'   line  Name Left Top Right Bottom      a line object
' Only the members that the parts call are here.
Imports System.Collections.Generic
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Inherits System.ComponentModel.Component

        Private mDefinition As ReportDefinition
        Private ReadOnly mDatabase As New Database()

        Public Event Refreshed As System.EventHandler

        Public Overridable Property FullResourceName As String

        Public ReadOnly Property ReportDefinition As ReportDefinition
            Get
                If mDefinition Is Nothing Then mDefinition = ReportDefinition.Load(Me.GetType().Assembly, FullResourceName)
                Return mDefinition
            End Get
        End Property

        Public ReadOnly Property Database As Database
            Get
                Return mDatabase
            End Get
        End Property

        ''' <summary>
        ''' In this stub, Refresh only raises Refreshed and reloads no data, unlike Crystal Reports,
        ''' where it refreshes the report's data from its source.
        ''' </summary>
        Public Sub Refresh()
            RaiseEvent Refreshed(Me, System.EventArgs.Empty)
        End Sub

    End Class

    Public Class ReportClass
        Inherits ReportDocument

        Public Overridable Property ResourceName As String
        Public Overridable Property NewGenerator As Boolean

    End Class

    Public Class ReportDefinition

        Private ReadOnly mSections As New Sections()

        Public ReadOnly Property Sections As Sections
            Get
                Return mSections
            End Get
        End Property

        Friend Shared Function Load(ByVal owner As System.Reflection.Assembly, ByVal resourceName As String) As ReportDefinition
            Dim definition As New ReportDefinition()
            Dim stream As System.IO.Stream = owner.GetManifestResourceStream(resourceName)
            If stream Is Nothing Then Throw New System.IO.FileNotFoundException("Report layout not found: " & resourceName)
            Using reader As New System.IO.StreamReader(stream)
                Dim section As Section = Nothing
                Do
                    Dim line As String = reader.ReadLine()
                    If line Is Nothing Then Exit Do
                    line = line.Trim()
                    If line = "" Then Continue Do
                    If line.StartsWith("[") Then
                        section = New Section(line.Trim("["c, "]"c))
                        definition.Sections.Add(section)
                        Continue Do
                    End If
                    Dim parts() As String = line.Split(New Char() {" "c}, 5, System.StringSplitOptions.RemoveEmptyEntries)
                    Dim item As ReportObject
                    Select Case parts(0).ToLowerInvariant()
                        Case "text"
                            item = New TextObject() With {.Text = If(parts.Length > 4, parts(4), "")}
                        Case "field"
                            item = New FieldObject()
                        Case "line"
                            Dim extent() As String = parts(4).Split(" "c)
                            item = New LineObject() With {.Right = CInt(extent(0)), .Bottom = CInt(extent(1))}
                        Case Else
                            Throw New System.IO.InvalidDataException("Unknown report object: " & line)
                    End Select
                    item.Name = parts(1)
                    item.Left = CInt(parts(2))
                    item.Top = CInt(parts(3))
                    section.ReportObjects.Add(item)
                Loop
            End Using
            Return definition
        End Function

    End Class

    Public Class Sections
        Inherits System.Collections.ObjectModel.Collection(Of Section)
    End Class

    Public Class Section

        Private ReadOnly mObjects As New ReportObjects()

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String

        Public ReadOnly Property ReportObjects As ReportObjects
            Get
                Return mObjects
            End Get
        End Property

    End Class

    Public Class ReportObjects
        Inherits System.Collections.ObjectModel.Collection(Of ReportObject)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As ReportObject
            Get
                For Each candidate As ReportObject In Me
                    If String.Equals(candidate.Name, name, System.StringComparison.OrdinalIgnoreCase) Then Return candidate
                Next
                Throw New System.ArgumentException("No report object named " & name)
            End Get
        End Property

    End Class

    Public MustInherit Class ReportObject

        Private ReadOnly mFormat As New ObjectFormat()

        Public Property Name As String
        Public Property Left As Integer
        Public Property Top As Integer
        Public MustOverride ReadOnly Property Kind As ReportObjectKind

        Public ReadOnly Property ObjectFormat As ObjectFormat
            Get
                Return mFormat
            End Get
        End Property

    End Class

    Public Class ObjectFormat
        Public Property HorizontalAlignment As Alignment
    End Class

    Public Class TextObject
        Inherits ReportObject

        Public Property Text As String

        Public Overrides ReadOnly Property Kind As ReportObjectKind
            Get
                Return ReportObjectKind.TextObject
            End Get
        End Property

    End Class

    Public Class FieldObject
        Inherits ReportObject

        Public Overrides ReadOnly Property Kind As ReportObjectKind
            Get
                Return ReportObjectKind.FieldObject
            End Get
        End Property

    End Class

    Public Class LineObject
        Inherits ReportObject

        Public Property Right As Integer
        Public Property Bottom As Integer
        Public Property LineColor As System.Drawing.Color
        Public Property LineStyle As LineStyle

        Public Overrides ReadOnly Property Kind As ReportObjectKind
            Get
                Return ReportObjectKind.LineObject
            End Get
        End Property

    End Class

    Public Class Database

        Private ReadOnly mTables As New Tables()

        Public ReadOnly Property Tables As Tables
            Get
                Return mTables
            End Get
        End Property

    End Class

    Public Class Tables

        ''' <summary>
        ''' Every report here gets exactly one empty table, whatever its layout, unlike Crystal
        ''' Reports, whose tables follow the report's own database definition.
        ''' </summary>
        Private ReadOnly mTables As New List(Of Table) From {New Table()}

        Default Public ReadOnly Property Item(ByVal index As Integer) As Table
            Get
                Return mTables(index)
            End Get
        End Property

    End Class

    Public Class Table

        ''' <summary>The rows of the last data source, as a list a grid can bind to.</summary>
        Public ReadOnly Property Rows As System.Collections.IList

        Public Sub SetDataSource(ByVal val As Object)
            ' In this stub, a DataSet gives only its first table, unlike Crystal Reports, which
            ' matches the set's tables to the report's tables by name.
            If TypeOf val Is System.Data.DataSet Then val = CType(val, System.Data.DataSet).Tables(0)
            If TypeOf val Is System.ComponentModel.IListSource Then
                _Rows = CType(val, System.ComponentModel.IListSource).GetList()
            ElseIf TypeOf val Is System.Collections.IList Then
                _Rows = CType(val, System.Collections.IList)
            Else
                _Rows = New System.Collections.ArrayList(CType(val, System.Collections.IEnumerable).Cast(Of Object)().ToList())
            End If
        End Sub

    End Class

End Namespace

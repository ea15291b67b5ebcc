' STAND-IN for the Crystal Reports runtime, which cannot be had here (it is COM, and no package
' serves it): the report engine's CRAXDDRT type library and CrystalDecisions.Shared.ReportObjectKind.
' It holds only the members this project calls and keeps what those calls set, so that a run can be
' checked. It connects to no database and renders and prints nothing.
Imports System.Collections.Generic

Namespace CRAXDDRT

    ''' <summary>A report: its database, its sections, and the subreports placed in those sections.</summary>
    Public Class Report
        Public ReadOnly Property Database As New Database
        Public ReadOnly Property Sections As New List(Of Section)
        ''' <summary>How many times PrintOut was called.</summary>
        Public Property PrintOutCalls As Integer

        ''' <summary>The report of the subreport object of that name in one of the sections.</summary>
        Public Function OpenSubreport(ByVal subreportName As String) As Report
            For Each sect As Section In Sections
                For Each obj As Object In sect.ReportObjects
                    Dim placed As SubreportObject = TryCast(obj, SubreportObject)
                    If placed IsNot Nothing AndAlso placed.SubreportName = subreportName Then Return placed.Report
                Next
            Next
            Throw New ArgumentException("No subreport named " & subreportName)
        End Function

        ''' <summary>Only records the call: nothing is printed.</summary>
        Public Sub PrintOut()
            PrintOutCalls += 1
        End Sub
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New DatabaseTables
        ''' <summary>The arguments of each LogOnServer call, in order.</summary>
        Public ReadOnly Property LogOnServerCalls As New List(Of String())

        Public Sub LogOnServer(ByVal dllName As String, ByVal serverName As String, ByVal databaseName As String, ByVal userId As String, ByVal password As String)
            LogOnServerCalls.Add({dllName, serverName, databaseName, userId, password})
        End Sub
    End Class

    ''' <summary>The report's tables, numbered from 1.</summary>
    Public Class DatabaseTables
        Implements IEnumerable

        Private ReadOnly tables As New List(Of DatabaseTable)

        Public ReadOnly Property Item(ByVal index As Integer) As DatabaseTable
            Get
                Return tables(index - 1)
            End Get
        End Property

        Public Function Add(ByVal location As String) As DatabaseTable
            Dim table As New DatabaseTable(location)
            tables.Add(table)
            Return table
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return tables.GetEnumerator()
        End Function
    End Class

    Public Class DatabaseTable
        Private loc As String

        Public Sub New(ByVal location As String)
            loc = location
        End Sub

        Public ReadOnly Property ConnectionProperties As New ConnectionProperties
        ''' <summary>How many times Location was set.</summary>
        Public Property LocationSets As Integer

        Public Property Location As String
            Get
                Return loc
            End Get
            Set(ByVal value As String)
                loc = value
                LocationSets += 1
            End Set
        End Property
    End Class

    ''' <summary>A table's connection properties by name; one never set has the value Nothing.</summary>
    Public Class ConnectionProperties
        Private ReadOnly props As New Dictionary(Of String, ConnectionProperty)

        Public ReadOnly Property Item(ByVal name As String) As ConnectionProperty
            Get
                Dim prop As ConnectionProperty = Nothing
                If Not props.TryGetValue(name, prop) Then
                    prop = New ConnectionProperty
                    props.Add(name, prop)
                End If
                Return prop
            End Get
        End Property
    End Class

    Public Class ConnectionProperty
        Public Property Value As Object
    End Class

    ''' <summary>A report section; ReportObjects holds what is placed in it, each with a Kind.</summary>
    Public Class Section
        Public ReadOnly Property ReportObjects As New List(Of Object)
    End Class

    ''' <summary>A subreport placed in a section: its name and the report it shows.</summary>
    Public Class SubreportObject
        Public Sub New(ByVal subreportName As String, ByVal report As Report)
            Me.SubreportName = subreportName
            Me.Report = report
        End Sub

        Public ReadOnly Property Kind As CrystalDecisions.Shared.ReportObjectKind = CrystalDecisions.Shared.ReportObjectKind.SubreportObject
        Public ReadOnly Property SubreportName As String
        Public ReadOnly Property Report As Report
    End Class

End Namespace

Namespace CrystalDecisions.Shared

    Public Enum ReportObjectKind
        SubreportObject
    End Enum

End Namespace

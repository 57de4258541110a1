' Plain stand-in for the Crystal Reports engine and viewer (a renderer, not rebuilt): a report
' loads its layout (lines "table NAME", "section NAME", "text NAME") from the embedded resource
' its ResourceName names; the viewer shows the report as plain text.
Imports System.IO
Imports System.Windows.Forms

Namespace CrystalDecisions.Shared
    Public Enum Alignment
        DefaultAlign
        LeftAlign
        HorizontalCenterAlign
        RightAlign
    End Enum
End Namespace

Namespace CrystalDecisions.CrystalReports.Engine
    Public Class ObjectFormat
        Public Property HorizontalAlignment As CrystalDecisions.Shared.Alignment
    End Class

    Public Class TextObject
        Public Property Name As String
        Public Property Text As String = ""
        Public ReadOnly Property ObjectFormat As New ObjectFormat
    End Class

    Public Class Section
        Public ReadOnly Property Name As String
        Friend ReadOnly Objects As New List(Of TextObject)

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property ReportObjects(ByVal name As String) As TextObject
            Get
                Dim found = Objects.Find(Function(o) o.Name = name)
                If found Is Nothing Then Throw New KeyNotFoundException(name & " is not in " & Me.Name)
                Return found
            End Get
        End Property
    End Class

    Public Class Table
        Public Property Name As String
        Public Property Data As DataTable

        Public Sub SetDataSource(ByVal source As DataTable)
            Data = source
        End Sub
    End Class

    Public Class Database
        Public ReadOnly Tables As New List(Of Table)
    End Class

    Public Class ReportDefinition
        Public ReadOnly Sections As New Dictionary(Of String, Section)
    End Class

    Public Class ReportClass
        Inherits System.ComponentModel.Component

        Public ReadOnly Property Database As New Database
        Public ReadOnly Property ReportDefinition As New ReportDefinition

        Public Overridable Property ResourceName As String

        Public Sub New()
            Dim current As Section = Nothing
            Using reader As New StreamReader(Me.GetType().Assembly.GetManifestResourceStream(Me.GetType(), ResourceName))
                Do While reader.Peek() >= 0
                    Dim parts = reader.ReadLine().Split({" "c}, 2)
                    Select Case parts(0)
                        Case "table" : Database.Tables.Add(New Table With {.Name = parts(1)})
                        Case "section"
                            current = New Section(parts(1))
                            ReportDefinition.Sections.Add(current.Name, current)
                        Case "text" : current.Objects.Add(New TextObject With {.Name = parts(1)})
                    End Select
                Loop
            End Using
        End Sub

        ' The data given stays; nothing is reloaded.
        Public Sub Refresh()
        End Sub

        ' Releases the data given to the report's tables.
        Public Sub Close()
            For Each table In Database.Tables
                table.Data = Nothing
            Next
        End Sub
    End Class
End Namespace

Namespace CrystalDecisions.Windows.Forms
    Public Class CrystalReportViewer
        Inherits TextBox

        Private m_ReportSource As Object

        Public Sub New()
            Multiline = True
            Me.ReadOnly = True
            ScrollBars = System.Windows.Forms.ScrollBars.Both
            WordWrap = False
        End Sub

        Public Property ActiveViewIndex As Integer
        ''' <summary>
        ''' The selection formulas are only stored in this stub, while the Crystal Reports viewer
        ''' applies them to filter the records it shows.
        ''' </summary>
        Public Property SelectionFormula As String
        Public Property ViewTimeSelectionFormula As String

        ''' <summary>
        ''' Zoom does nothing in this stub, unlike the Crystal Reports viewer, which changes the
        ''' displayed zoom level.
        ''' </summary>
        Public Sub Zoom(ByVal level As Integer)
        End Sub

        Public Property ReportSource As Object
            Get
                Return m_ReportSource
            End Get
            Set(ByVal value As Object)
                m_ReportSource = value
                Dim report As CrystalDecisions.CrystalReports.Engine.ReportClass = value
                Dim lines As New List(Of String)
                For Each section In report.ReportDefinition.Sections.Values
                    For Each o In section.Objects
                        lines.Add(o.Text.Trim())
                    Next
                Next
                For Each table In report.Database.Tables
                    If table.Data Is Nothing Then Continue For
                    lines.Add(String.Join(vbTab, table.Data.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)))
                    For Each row As DataRow In table.Data.Rows
                        lines.Add(String.Join(vbTab, row.ItemArray))
                    Next
                Next
                Text = String.Join(vbCrLf, lines)
            End Set
        End Property
    End Class
End Namespace

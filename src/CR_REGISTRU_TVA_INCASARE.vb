Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' A generated report class whose only logic is the fixed layout name and the lookup of three
''' sections by name.
''' </summary>
Public Class CR_REGISTRU_TVA_INCASARE
    Inherits ReportClass

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The setter discards its value, so the report always loads the layout named in the getter.
    ''' </summary>
    Public Overrides Property ResourceName() As String
        Get
            Return "CR_REGISTRU_TVA_INCASARE.rpt"
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    ''' <summary>
    ''' Each section property looks its section up by name on every read instead of keeping a
    ''' reference.
    ''' </summary>
    Public ReadOnly Property Section5() As Section
        Get
            Return Me.ReportDefinition.Sections("Section5")
        End Get
    End Property

    Public ReadOnly Property Section9() As Section
        Get
            Return Me.ReportDefinition.Sections("Section9")
        End Get
    End Property

    Public ReadOnly Property Section13() As Section
        Get
            Return Me.ReportDefinition.Sections("Section13")
        End Get
    End Property
End Class

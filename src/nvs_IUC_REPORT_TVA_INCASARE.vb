' Shows a journal report for the ActiveX host. The host sets IdAuthor, TipJurnal, Dela, PanaLa and
' ConnectionString. The view button then runs a stored procedure, binds its two result tables to a
' Crystal report and shows it in the embedded viewer. Setting ConnectionString also initializes
' the partner combo, whose value goes to the procedure, so it must be set before a report is
' requested. FILL_HEADER_REPORT fills the report's header text after binding. The remaining
' members pass focus, validation, colors and events between the control and its COM host.
Imports System.Data.SqlClient
<ComClass(nvs_IUC_REPORT_TVA_INCASARE.ClassId, nvs_IUC_REPORT_TVA_INCASARE.InterfaceId, nvs_IUC_REPORT_TVA_INCASARE.EventsId)> _
Partial Public Class nvs_IUC_REPORT_TVA_INCASARE
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' These three identifiers feed the ComClass attribute on the class, giving COM clients fixed
    ''' identities for the class, its interface and its event interface.
    ''' </summary>
    Public Const ClassId As String = "feda26f1-1686-4833-aada-be88e5dfa436"
    Public Const InterfaceId As String = "5e71ffc7-271c-4da1-acd5-c900eac7d25c"
    Public Const EventsId As String = "56b0e9af-bc60-4902-8f22-3a25c2c2a011"

#Region "Registration"

    ''' <summary>
    ''' Runs when the assembly is registered for COM and hands the control's type to
    ''' ComRegistration.RegisterControl.
    ''' </summary>
    <System.Runtime.InteropServices.ComRegisterFunctionAttribute(), _
    System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Shared Sub Register(ByVal t As Type)

        ComRegistration.RegisterControl(t)

    End Sub

    <System.Runtime.InteropServices.ComUnregisterFunctionAttribute(), _
    System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Shared Sub Unregister(ByVal t As Type)

        ComRegistration.UnregisterControl(t)

    End Sub

#End Region

#Region "component specific events"

    ''' <summary>
    ''' Shadows the base Click with a parameterless event so COM hosts receive a plain Click, raised
    ''' from the base Click handler below.
    ''' </summary>
    Public Shadows Event Click()

    Public Event DblClick()

    Public Event Unload()
#End Region

    Private Sub InteropUserControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub InteropUserControl_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        RaiseEvent DblClick()
    End Sub


#Region "control specific properties and methods"



    Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Visible = Value
        End Set
    End Property

    Shadows Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' The host passes colors as OLE color integers, which are converted through
    ''' ActiveXControlHelpers to and from the base ForeColor.
    ''' </summary>
    Shadows Property ForegroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(Value)
        End Set
    End Property

    Shadows Property BackgroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.BackColor = ActiveXControlHelpers.GetColorFromOleColor(Value)
        End Set
    End Property

    ''' <summary>
    ''' The getter always returns Nothing and the setter always clears the base image, showing a
    ''' message only when a non-null image was given.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Image)

            If Not Value Is Nothing Then
                MsgBox("Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", MsgBoxStyle.Information)
            End If

            MyBase.BackgroundImage = Nothing

        End Set
    End Property

    Dim m_IdAuthor As Integer
    Public Property IdAuthor() As Integer
        Get
            Return m_IdAuthor
        End Get
        Set(ByVal Value As Integer)
            m_IdAuthor = Value
        End Set
    End Property

    Dim m_Dela As Date
    ''' <summary>
    ''' The setter also moves dtpDela. The query and header read the picker, not this field, so a
    ''' later change made in the picker wins.
    ''' </summary>
    Public Property Dela() As Date
        Get
            Return m_Dela
        End Get
        Set(ByVal Value As Date)
            m_Dela = Value
            dtpDela.Value = m_Dela
        End Set
    End Property
    Dim m_PanaLa As Date
    Public Property PanaLa() As Date
        Get
            Return m_PanaLa
        End Get
        Set(ByVal Value As Date)
            m_PanaLa = Value
            dtpPanaLa.Value = m_PanaLa
        End Set
    End Property
    Dim m_TipJurnal As Integer
    Public Property TipJurnal() As Integer
        Get
            Return m_TipJurnal
        End Get
        Set(ByVal Value As Integer)
            m_TipJurnal = Value
        End Set
    End Property

    Dim strConnect As String
    Public Property ConnectionString() As String
        Get
            Return strConnect
        End Get
        Set(ByVal Value As String)
            ' Besides storing the string used by the report query and header, the setter binds
            ' cboPartener to ap_Parteneri rows where Visible = -1 and reinitializes it.
            strConnect = Value

            cboPartener.sSQLConexiune = strConnect
            cboPartener.Bound = True
            cboPartener.sBoundId = " IdPartener"
            cboPartener.sBoundText = " Nume as Partener , CodFiscal as [Cod fiscal]"
            cboPartener.sBoundWhere = " Visible =-1"
            cboPartener.Table_Bound = "ap_Parteneri "
            cboPartener.INIT_CONTROLS()
        End Set
    End Property

    Public Overrides Sub Refresh()

        MyBase.Refresh()

    End Sub

#End Region

    Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub
    Dim strReportName As String
    Dim rpt As Object
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' OnCreateControl is called right after InitializeComponent, so its setup runs during
        ' construction.
        OnCreateControl()

    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        ' Focus arriving raises Enter. A left or right button press reported by a child raises
        ' Enter only when focus is not already inside, so Enter is not raised twice.
        If (m.Msg = ActiveXControlHelpers.WM_SETFOCUS) Then

            OnEnter(New System.EventArgs)

        ElseIf (m.Msg = ActiveXControlHelpers.WM_PARENTNOTIFY) AndAlso (m.WParam.ToInt32 = ActiveXControlHelpers.WM_LBUTTONDOWN OrElse m.WParam.ToInt32 = ActiveXControlHelpers.WM_RBUTTONDOWN) Then

            If (Not Me.ContainsFocus) Then
                OnEnter(New System.EventArgs)
            End If

        ElseIf m.Msg = 2 AndAlso Not IsDisposed AndAlso Not Disposing Then
            ' On message 2 the control disposes itself unless already disposed or disposing; the
            ' message still reaches the base WndProc afterwards.
            Dispose()
        End If

        ' Every message, handled above or not, is passed on to the base.
        MyBase.WndProc(m)

    End Sub

    Private Sub InteropUserControl_ControlAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Every child control added gets ValidationHandler wired to it through
        ' ActiveXControlHelpers.WireUpHandlers.
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub

    ''' <summary>
    ''' Raises Leave, then Validating and Validated for the control as a whole, but only once focus
    ''' is outside it; while any child still has focus it returns at once.
    ''' </summary>
    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As System.EventArgs)

        If (Me.ContainsFocus) Then
            Return
        End If

        OnLeave(e)

        If (CausesValidation) Then

            Dim ValidationArgs As New ComponentModel.CancelEventArgs

            OnValidating(ValidationArgs)

            ' A cancelled Validating sends focus back to the active child and suppresses
            ' Validated.
            If (ValidationArgs.Cancel AndAlso (Not (ActiveControl) Is Nothing)) Then
                ActiveControl.Focus()
            Else
                OnValidated(e)
            End If

        End If

    End Sub

    Private Sub cbutVizualizare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbutVizualizare.Click
        Try
            ' A new report instance is made on each click and kept in rpt, so the Catch can tell
            ' whether it ever reached the viewer.
            rpt = New CR_REGISTRU_TVA_INCASARE

            ' Arguments go in order: author id, start date, end date, journal type and partner
            ' value. The escaped slashes stay literal whatever the culture's date separator, so
            ' month 3, day 5 is sent as '03/05/' followed by the year.
            Dim daDateRep As New SqlDataAdapter("exec CONTA_RAPORT_TVA_INCASARE " & m_IdAuthor & " , '" & Format(dtpDela.Value, "MM\/dd\/yyyy") & "' , '" & Format(dtpPanaLa.Value, "MM\/dd\/yyyy") & "' ," & m_TipJurnal.ToString & "," & cboPartener.Value, strConnect)
            Dim dsDateRep As New DataSet
            Using myFirstConnection As New SqlConnection(strConnect)
                myFirstConnection.Open()
                daDateRep.Fill(dsDateRep)
                ' The first two result sets bind to report tables 0 and 1. If the procedure
                ' returns fewer tables, indexing throws and the Catch handles it.
                rpt.Database.Tables(0).SetDataSource(dsDateRep.Tables(0))
                rpt.Database.Tables(1).SetDataSource(dsDateRep.Tables(1))
                ' The header is filled while rpt is still detached, before the viewer receives it.
                FILL_HEADER_REPORT()
                ' The report shown until now is closed once the new one replaces it.
                If CrystalReportViewer1.ReportSource IsNot Nothing Then CrystalReportViewer1.ReportSource.Close() : CrystalReportViewer1.ReportSource.Dispose()
                CrystalReportViewer1.ReportSource = rpt
                CrystalReportViewer1.Zoom(1)
                rpt.Refresh()
                myFirstConnection.Close()
                myFirstConnection.Dispose()
            End Using

        Catch ex As Exception
            ' A report that never reached the viewer is closed too.
            If rpt IsNot CrystalReportViewer1.ReportSource Then rpt.Close() : rpt.Dispose()
            ' Any failure is shown to the user as a message box and is not rethrown.
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub FILL_HEADER_REPORT()
        Dim myWord As CrystalDecisions.CrystalReports.Engine.TextObject

        ' Each header field is set on its own; a missing object or failed step moves on to the
        ' next statement, so the remaining fields are still filled.
        On Error Resume Next

        myWord = Nothing
        ' Each header object is looked up in Section13 first and then in Section9, so one routine
        ' serves layouts that place it in either section.
        myWord = rpt.Section13.ReportObjects("Text2")
        If myWord Is Nothing Then myWord = rpt.Section9.ReportObjects("Text2")
        ' TipJurnal 1 selects the VANZARI title. Any other value, 0 included, selects the
        ' CUMPARARI title.
        myWord.Text = IIf(m_TipJurnal = 1, "REGISTRUL JURNAL PENTRU VANZARI IN REGIM TVA LA INCASARE", "REGISTRUL JURNAL PENTRU CUMPARARI IN REGIM TVA LA INCASARE")
        myWord.ObjectFormat.HorizontalAlignment = CrystalDecisions.Shared.Alignment.HorizontalCenterAlign

        myWord = Nothing
        myWord = rpt.Section13.ReportObjects("Text25")
        If myWord Is Nothing Then myWord = rpt.Section9.ReportObjects("Text25")
        ' The two leading line breaks push the caption down within its box; the caption follows
        ' the same TipJurnal choice as the title.
        myWord.Text = vbCrLf & vbCrLf & IIf(m_TipJurnal = 1, "Denumire client", "Denumire furnizor")
        myWord.ObjectFormat.HorizontalAlignment = CrystalDecisions.Shared.Alignment.HorizontalCenterAlign

        myWord = Nothing
        myWord = rpt.Section13.ReportObjects("txtDela")
        If myWord Is Nothing Then myWord = rpt.Section9.ReportObjects("txtDela")
        ' The dd.MMM.yyyy pattern prints the day, the current culture's abbreviated month name and
        ' the year, separated by dots.
        myWord.Text = Format(dtpDela.Value, "dd.MMM.yyyy")
        myWord.ObjectFormat.HorizontalAlignment = CrystalDecisions.Shared.Alignment.HorizontalCenterAlign


        myWord = Nothing
        myWord = rpt.Section13.ReportObjects("txtPanaLa")
        If myWord Is Nothing Then myWord = rpt.Section9.ReportObjects("txtPanaLa")
        myWord.Text = Format(dtpPanaLa.Value, "dd.MMM.yyyy")
        myWord.ObjectFormat.HorizontalAlignment = CrystalDecisions.Shared.Alignment.HorizontalCenterAlign

        myWord = Nothing
        myWord = rpt.Section13.ReportObjects("txtData")
        If myWord Is Nothing Then myWord = rpt.Section9.ReportObjects("txtData")
        ' The print date comes from the dtpDataPrintarii picker, not from the system clock.
        myWord.Text = "Printat :" & Format(dtpDataPrintarii.Value, "dd.MMM.yyyy")
        myWord.ObjectFormat.HorizontalAlignment = CrystalDecisions.Shared.Alignment.LeftAlign

        myWord = Nothing
        ' Text7 is looked up only in Section5, with no fallback section. It repeats the title
        ' left-aligned.
        myWord = rpt.Section5.ReportObjects("Text7")
        myWord.Text = IIf(m_TipJurnal = 1, "REGISTRUL JURNAL PENTRU VANZARI IN REGIM TVA LA INCASARE", "REGISTRUL JURNAL PENTRU CUMPARARI IN REGIM TVA LA INCASARE")
        myWord.ObjectFormat.HorizontalAlignment = CrystalDecisions.Shared.Alignment.LeftAlign

        Dim delimiter As String() = {";"}
        myWord = Nothing
        myWord = rpt.Section13.ReportObjects("txtUtilizator")
        If myWord Is Nothing Then myWord = rpt.Section9.ReportObjects("txtUtilizator")
        ' The user is taken from the first semicolon-separated segment with UID= removed, so
        ' "UID=u1;PWD=x" prints "Utilizator : u1". A string starting with another key prints that
        ' whole segment.
        Dim connectParts As String() = strConnect.Split(delimiter, StringSplitOptions.None)
        myWord.Text = "Utilizator : " & Replace(connectParts(0), "UID=", "")
        myWord.ObjectFormat.HorizontalAlignment = CrystalDecisions.Shared.Alignment.HorizontalCenterAlign
    End Sub

    ''' <summary>
    ''' The close button only raises Unload; actually closing or hiding the control is left to the
    ''' host.
    ''' </summary>
    Private Sub cbutInchidere_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbutInchidere.Click
        RaiseEvent Unload()
    End Sub
End Class

Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Win32 messages, OLE colour conversion and focus handling for a control hosted by COM.
''' </summary>
Friend Module ActiveXControlHelpers

    Public Const WM_SETFOCUS As Integer = &H7
    Public Const WM_PARENTNOTIFY As Integer = &H210
    Public Const WM_LBUTTONDOWN As Integer = &H201
    Public Const WM_RBUTTONDOWN As Integer = &H204

    ' An OLE colour with the high bit set is a system colour: &H80000000 plus its GetSysColor index.
    Private ReadOnly SystemColorsByIndex As KnownColor() = {KnownColor.ScrollBar, KnownColor.Desktop,
        KnownColor.ActiveCaption, KnownColor.InactiveCaption, KnownColor.Menu, KnownColor.Window, KnownColor.WindowFrame,
        KnownColor.MenuText, KnownColor.WindowText, KnownColor.ActiveCaptionText, KnownColor.ActiveBorder,
        KnownColor.InactiveBorder, KnownColor.AppWorkspace, KnownColor.Highlight, KnownColor.HighlightText,
        KnownColor.Control, KnownColor.ControlDark, KnownColor.GrayText, KnownColor.ControlText,
        KnownColor.InactiveCaptionText, KnownColor.ControlLightLight, KnownColor.ControlDarkDark, KnownColor.ControlLight,
        KnownColor.InfoText, KnownColor.Info, 0, KnownColor.HotTrack, KnownColor.GradientActiveCaption,
        KnownColor.GradientInactiveCaption, KnownColor.MenuHighlight, KnownColor.MenuBar}

    Public Function GetOleColorFromColor(ByVal color As Color) As Integer
        Dim index = If(color.IsSystemColor, Array.IndexOf(SystemColorsByIndex, color.ToKnownColor()), -1)
        Return If(index < 0, ColorTranslator.ToOle(color), &H80000000 Or index)
    End Function

    Public Function GetColorFromOleColor(ByVal oleColor As Integer) As Color
        Return If(oleColor < 0, Color.FromKnownColor(SystemColorsByIndex(oleColor And &HFF)), ColorTranslator.FromOle(oleColor))
    End Function

    ''' <summary>
    ''' The handler runs whenever the control, or any control inside it (also one added later),
    ''' loses focus.
    ''' </summary>
    Public Sub WireUpHandlers(ByVal control As Control, ByVal handler As EventHandler)
        AddHandler control.LostFocus, handler
        AddHandler control.ControlAdded, Sub(sender, e) WireUpHandlers(e.Control, handler)
        For Each child As Control In control.Controls
            WireUpHandlers(child, handler)
        Next
    End Sub

    ''' <summary>
    ''' A COM host does not raise Leave or validation for the control itself. When the control
    ''' loses focus, the same check as for a child runs: once focus has left the whole control,
    ''' Leave and validation are raised.
    ''' </summary>
    Public Sub HandleFocus(ByVal control As nvs_IUC_REPORT_TVA_INCASARE)
        control.ValidationHandler(control, EventArgs.Empty)
    End Sub

End Module

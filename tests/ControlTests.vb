Imports System.Drawing
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Public Class ControlTests
    <Fact>
    Public Sub InchidereRaisesUnload()
        Dim control = Hosted()
        Dim unloaded = False
        AddHandler control.Unload, Sub() unloaded = True
        CType(Find(control, "cbutInchidere"), Button).PerformClick()
        Assert.True(unloaded)
    End Sub

    <Fact>
    Public Sub ClickAndDblClickReachTheHost()
        Dim control = Hosted()
        Dim raised As New List(Of String)
        AddHandler control.Click, Sub() raised.Add("Click")
        AddHandler control.DblClick, Sub() raised.Add("DblClick")
        Raise(control, "OnClick", EventArgs.Empty)
        Raise(control, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal({"Click", "DblClick"}, raised)
    End Sub

    <Fact>
    Public Sub ColoursAreOleColours()
        Dim control = Hosted()
        control.ForegroundColor = &HFF
        ' &H80000005 has the high bit set, so it is read as system colour index 5, which the
        ' helper table maps to Window; &HFF is red because OLE colours store blue, green, red from
        ' high byte to low.
        control.BackgroundColor = &H80000005
        Assert.Equal(Color.Red.ToArgb(), control.ForeColor.ToArgb())
        Assert.Equal(SystemColors.Window, control.BackColor)
        Assert.Equal(&HFF, control.ForegroundColor)
        Assert.Equal(&H80000005, control.BackgroundColor)
    End Sub

    <Fact>
    Public Sub FocusAndValidation()
        Dim control = Hosted()
        Dim child = Find(control, "dtpDela")
        Dim raised As New List(Of String)
        Dim cancel = False
        AddHandler control.Enter, Sub() raised.Add("Enter")
        AddHandler control.Leave, Sub() raised.Add("Leave")
        AddHandler control.Validated, Sub() raised.Add("Validated")
        AddHandler control.Validating, Sub(sender, e)
                                           raised.Add("Validating")
                                           e.Cancel = cancel
                                       End Sub
        child.Focus()
        Application.DoEvents()
        raised.Clear()
        ' Focus moving inside the control raises nothing.
        Raise(child, "OnLostFocus", EventArgs.Empty)
        ' &H210 is WM_PARENTNOTIFY carrying WM_LBUTTONDOWN, as a click on a child sends; with
        ' focus already inside, no Enter may follow.
        Raise(control, "WndProc", Message.Create(control.Handle, &H210, New IntPtr(&H201), IntPtr.Zero))
        Assert.Empty(raised)
        ' Focusing Outside first makes the next child LostFocus count as focus leaving the whole
        ' control, so Leave and the validation pair follow.
        Outside.Focus()
        Application.DoEvents()
        raised.Clear()
        Raise(child, "OnLostFocus", EventArgs.Empty)
        Assert.Equal({"Leave", "Validating", "Validated"}, raised)
        raised.Clear()
        ' With Validating cancelled, only the first two events are checked, and focus must end up
        ' back inside the control.
        cancel = True
        Raise(control, "OnLostFocus", EventArgs.Empty)
        Application.DoEvents()
        Assert.Equal({"Leave", "Validating"}, raised.Take(2))
        Assert.True(control.ContainsFocus)
        cancel = False
        Outside.Focus()
        Application.DoEvents()
        raised.Clear()
        ' A right-button WM_PARENTNOTIFY while focus is outside raises Enter, and a WM_SETFOCUS
        ' (&H7) on the control raises it again.
        Raise(control, "WndProc", Message.Create(control.Handle, &H210, New IntPtr(&H204), IntPtr.Zero))
        Assert.Equal({"Enter"}, raised)
        Raise(control, "WndProc", Message.Create(control.Handle, &H7, IntPtr.Zero, IntPtr.Zero))
        Assert.Equal({"Enter", "Enter"}, raised)
    End Sub

    <Fact>
    Public Sub ComRegistrationWritesAndRemovesTheKeys()
        Dim type = GetType(nvs_IUC_REPORT_TVA_INCASARE)
        ' The braces are added because the registration key uses the braced GUID form.
        Dim key = "CLSID\{" & nvs_IUC_REPORT_TVA_INCASARE.ClassId & "}\"
        For Each registering In {True, False}
            Dim attribute = If(registering, GetType(ComRegisterFunctionAttribute), GetType(ComUnregisterFunctionAttribute))
            type.GetMethods(BindingFlags.Static Or BindingFlags.NonPublic).Single(Function(m) m.IsDefined(attribute, False)).Invoke(Nothing, {type})
            Dim values = {"Control", "MiscStatus", "Version", "TypeLib"}.Select(Function(name) Registry.ClassesRoot.OpenSubKey(key & name)?.GetValue("", ""))
            ' After registering, Control has an empty default value, MiscStatus the OLEMISC flags
            ' and Version "1.0"; after unregistering none of the keys opens.
            Assert.Equal(If(registering, {"", "131457", "1.0"}, {Nothing, Nothing, Nothing}), values.Take(3))
            ' TypeLib is only checked to start with a brace, as its GUID comes from the assembly.
            Assert.Equal(registering, values.Last() IsNot Nothing AndAlso values.Last().ToString().StartsWith("{"))
        Next
    End Sub

    <Fact>
    Public Sub WindowDestroyedDisposesTheControl()
        Dim control = Hosted()
        Raise(control, "DestroyHandle")
        Assert.True(control.IsDisposed)
    End Sub
End Class

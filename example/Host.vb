' The example COM host: a window holding the control.
' Host.exe CONNECTIONSTRING IDAUTHOR TIPJURNAL DELA PANALA   (dates as yyyy-MM-dd)
' Host.exe /regserver | /unregserver   calls the class's COM register or unregister function
Module Host
    Sub Main(ByVal args As String())
        Dim control As Type = GetType(nvs_IUC_REPORT_TVA_INCASARE)
        If args(0) = "/regserver" OrElse args(0) = "/unregserver" Then
            Dim attribute As Type = If(args(0) = "/regserver", GetType(ComRegisterFunctionAttribute), GetType(ComUnregisterFunctionAttribute))
            For Each method In control.GetMethods(BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                If method.IsDefined(attribute, False) Then method.Invoke(Nothing, {control})
            Next
            Return
        End If
        Dim report As New nvs_IUC_REPORT_TVA_INCASARE With {.Dock = DockStyle.Fill}
        Dim window As New Form With {.Text = "TVA la incasare", .ClientSize = report.Size}
        window.Controls.Add(report)
        report.ConnectionString = args(0)
        report.IdAuthor = CInt(args(1))
        report.TipJurnal = CInt(args(2))
        report.Dela = CDate(args(3))
        report.PanaLa = CDate(args(4))
        AddHandler report.Unload, Sub() window.Close()
        Application.Run(window)
    End Sub
End Module

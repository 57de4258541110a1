''' <summary>
''' Exercises the control and its register procedure against a running database: the partner
''' drop-down, the two result sets CONTA_RAPORT_TVA_INCASARE returns, the report the Vizualizare
''' button shows, and recovery after failed runs. Register calls the procedure directly and flattens
''' each result set's rows into space-joined strings, so assertions compare plain text. ShowReport
''' clicks the button and reads the viewer's text with tabs turned into bars. The failure test stops
''' or alters a server it started and closes the resulting message boxes from a timer.
''' </summary>
Public Class DatabaseTests
    <Fact>
    Public Sub PartnerListShowsTheVisiblePartners()
        Dim partner As Object = Find(Hosted(StandIn.ConnectionString), "cboPartener")
        Dim list As ComboBox = partner.Controls(0)
        ' Partners are listed as name and fiscal code joined by " - ", and since nothing is
        ' selected at first, Value is 0.
        Assert.Equal({"Alfa SRL - RO111", "Gama SA - RO333"}, list.Items.Cast(Of String)())
        Assert.Equal(0L, partner.Value)
        list.SelectedIndex = 1
        ' Selecting the second item gives that row's id, 3, not its list index.
        Assert.Equal(3L, partner.Value)
    End Sub

    ' The rows of the register's two result sets, each as "value value ...".
    Private Function Register(ByVal arguments As String) As String()()
        Dim data As New DataSet
        ' Arguments are author, start and end date as MM/dd/yyyy, journal type and partner id; the
        ' tests below show partner 0 returning every partner.
        Call New SqlDataAdapter("exec CONTA_RAPORT_TVA_INCASARE " & arguments, StandIn.ConnectionString).Fill(data)
        Return data.Tables.Cast(Of DataTable).Select(Function(t) t.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)).ToArray()).ToArray()
    End Function

    <Fact>
    Public Sub RegisterTakesThePeriodAuthorJournalAndPartner()
        Assert.Equal({"F1 2024-03-01 Alfa SRL RO111 100 19 119", "F2 2024-03-31 Gama SA RO333 200 38 238"}, Register("5, '03/01/2024', '03/31/2024', 1, 0")(0))
        Assert.Equal({"F2 2024-03-31 Gama SA RO333 200 38 238"}, Register("5, '03/01/2024', '03/31/2024', 1, 3")(0))
        Assert.Equal({"F5 2024-03-10 Gama SA RO333 500 95 595"}, Register("5, '03/01/2024', '03/31/2024', 2, 0")(0))
        Assert.Equal({"F6 2024-03-15 Alfa SRL RO111 600 114 714"}, Register("6, '03/01/2024', '03/31/2024', 1, 0")(0))
    End Sub

    <Fact>
    Public Sub CollectionsInThePeriodGiveTheirDueVat()
        ' F1's 59.5 collected carries 19 × 59.5 / 119 = 9.5 due VAT; in the last case F5's 100 of
        ' 595 gives 95 × 100 / 595 ≈ 15.97.
        Assert.Equal({"F3 2024-03-05 119 19", "F1 2024-03-10 59.5 9.5"}, Register("5, '03/01/2024', '03/31/2024', 1, 0")(1))
        Assert.Empty(Register("5, '03/01/2024', '03/31/2024', 1, 3")(1))
        Assert.Equal({"F5 2024-03-20 100 15.97"}, Register("5, '03/01/2024', '03/31/2024', 2, 3")(1))
    End Sub

    Private Function ShowReport(ByVal control As nvs_IUC_REPORT_TVA_INCASARE) As String
        CType(Find(control, "cbutVizualizare"), Button).PerformClick()
        Return Find(control, "CrystalReportViewer1").Text.Replace(vbTab, "|")
    End Function

    <Fact>
    Public Sub VizualizareShowsTheRegister()
        Dim control = Hosted(StandIn.ConnectionString)
        control.IdAuthor = 5
        control.TipJurnal = 1
        control.Dela = New Date(2024, 3, 1)
        control.PanaLa = New Date(2024, 3, 31)
        Dim partner As Object = Find(control, "cboPartener")
        partner.Value = 1L
        Dim sales = "REGISTRUL JURNAL PENTRU VANZARI IN REGIM TVA LA INCASARE"
        ' The viewer shows the section texts first (title twice, partner label, period bounds,
        ' print date, user), then each table's column names and rows.
        Assert.Equal(String.Join(vbCrLf, sales, sales, "Denumire client", Format(control.Dela, "dd.MMM.yyyy"), Format(control.PanaLa, "dd.MMM.yyyy"),
                                 "Printat :" & Format(Date.Today, "dd.MMM.yyyy"), "Utilizator : raportor",
                                 "Numar|Data|Nume|CodFiscal|Baza|TVA|Total", "F1|2024-03-01|Alfa SRL|RO111|100|19|119",
                                 "Numar|Data|Suma|TVAExigibil", "F3|2024-03-05|119|19", "F1|2024-03-10|59.5|9.5"), ShowReport(control))
        ' Keeps the first report so the next run can be checked to have closed it.
        Dim shown As Object = CType(Find(control, "CrystalReportViewer1"), Object).ReportSource
        control.TipJurnal = 2
        Dim purchases = "REGISTRUL JURNAL PENTRU CUMPARARI IN REGIM TVA LA INCASARE"
        Assert.StartsWith(String.Join(vbCrLf, purchases, purchases, "Denumire furnizor"), ShowReport(control))
        ' The report it replaced is closed.
        Assert.Null(shown.Database.Tables(0).Data)
    End Sub

    <Fact>
    Public Sub AFailingRunShowsItsMessageAndTheControlStaysUsable()
        Dim server As Process = Nothing
        ' The server is killed right after the control is created, so the first run fails before
        ' it connects.
        Dim control = Hosted(ConnectionTo(Start(server)))
        server.Kill()
        server.WaitForExit()
        ' Closes the message box, keeping its texts.
        Dim shown As New List(Of String)
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    For Each dialog In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList()
                                        ' The message texts are taken from the dialog's private
                                        ' string fields before it is closed.
                                        shown.AddRange(dialog.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Select(Function(f) TryCast(f.GetValue(dialog), String)))
                                        dialog.Close()
                                    Next
                                End Sub
        closer.Start()
        Assert.Equal("", ShowReport(control))
        closer.Stop()
        Assert.Contains(shown, Function(text) text IsNot Nothing AndAlso text.Contains("error"))
        control.ConnectionString = StandIn.ConnectionString
        Assert.Contains("Utilizator : raportor", ShowReport(control))
        ' A run that fails after connecting leaves no connection open: two are all a run needs.
        Dim connection = ConnectionTo(Start(server))
        ' A connection leaked by the failing run would leave this pool of two one short for the
        ' next run; the test's own connection uses another pool.
        control = Hosted(connection & ";Max Pool Size=2")
        Using database As New SqlConnection(connection)
            database.Open()
            ' Renaming ap_Incasari makes the run fail after it has connected; the rename is undone
            ' before the next run.
            Call New SqlCommand("ALTER TABLE ap_Incasari RENAME TO ap_Plati", database).ExecuteNonQuery()
            closer.Start()
            Assert.Equal("", ShowReport(control))
            Call New SqlCommand("ALTER TABLE ap_Plati RENAME TO ap_Incasari", database).ExecuteNonQuery()
            Assert.Contains("Utilizator : raportor", ShowReport(control))
            closer.Stop()
        End Using
        server.Kill()
    End Sub
End Class

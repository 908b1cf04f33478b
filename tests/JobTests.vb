Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports WindowsApplication1

''' <summary>
''' The program's jobs, run through Main and SelectParams as the program joins them,
''' against the SQL Server stand-in, which these tests start in their own process.
''' </summary>
Public Class JobTests
    Shared Sub New()
        SqlServerStandIn.StandIn.Start()
        ' Main reads SQL.txt and writes Log.txt in the current directory, where the build puts SQL.txt.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
    End Sub

    <Fact>
    Public Sub StartOpensTheSetupDialogFromMainsLoad()
        ' The program's start names Main as its main form.
        Dim app As New WindowsApplication1.My.MyApplication()
        Dim appType As Type = GetType(Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase)
        appType.GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
        Assert.IsType(Of Main)(appType.GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(app))

        RunMain(Sub(main)
                    Assert.Equal(IconBytes(WindowsApplication1.My.Resources.Perennial), IconBytes(main.Icon))
                    main.cmdExit.PerformClick()
                End Sub,
                Function(f)
                    ' Main's Load is still waiting for the dialog: nothing is logged yet.
                    Assert.Equal("Validation Setup", f.Text)
                    Assert.False(File.Exists("Log.txt"))
                    Return Choose(0, {0}, False)(f)
                End Function)
    End Sub

    <Fact>
    Public Sub SetupDialogListsTheCompaniesAndTheFirstOnesActiveMonitoringCompanies()
        RunMain(AddressOf ExitMain,
                Function(f)
                    Dim dialog As SelectParams = f
                    Assert.Equal({"Northwind Alarm", "Southgate Security", "Eastfield Systems", "Westbrook Guarding"},
                                 dialog.lstcompanies.Items.Cast(Of Object).Select(Function(item) item.ToString()))
                    Assert.Equal(0, dialog.lstcompanies.SelectedIndex)
                    Assert.True(dialog.lsvCompanies.CheckBoxes)
                    Assert.Equal({"CMS - Central Monitoring Services", "RAP - Rapid Response"}, Texts(dialog.lsvCompanies))
                    Return Choose(0, {0}, False)(f)
                End Function)

        ' With no companies in the master the dialog opens with empty lists, and a click on the list opens nothing.
        Using master As New SqlClient.SqlConnection("Data Source=localhost;Initial Catalog=QualelixMaster;User ID=QualelixUser;Pwd=YOUR_PASSWORD;Pooling=False")
            master.Open()
            Call New SqlClient.SqlCommand("delete from Company", master).ExecuteNonQuery()
            Try
                RunMain(AddressOf ExitMain,
                        Function(f)
                            Dim dialog As SelectParams = f
                            Assert.Empty(dialog.lstcompanies.Items)
                            Raise(dialog.lstcompanies, "OnClick")
                            Assert.Empty(dialog.lsvCompanies.Items)
                            dialog.Close()
                            Return True
                        End Function,
                        AddressOf ClickOK)
            Finally
                Call New SqlClient.SqlCommand("drop table Company; " & File.ReadAllText(Path.Combine("seed", "QualelixMaster.sql")), master).ExecuteNonQuery()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingAnotherCompanyReloadsItsMonitoringCompanies()
        RunMain(AddressOf ExitMain,
                Function(f)
                    Dim dialog As SelectParams = f
                    dialog.lstcompanies.SelectedIndex = 1
                    Raise(dialog.lstcompanies, "OnClick")
                    Assert.Equal({"SEC - Secure Watch", "GRD - Guardian Central"}, Texts(dialog.lsvCompanies))
                    dialog.lsvCompanies.Items(0).Checked = True
                    Raise(dialog.lsvCompanies, "OnDoubleClick")
                    Assert.Equal(2, dialog.lsvCompanies.Items.Count)
                    Assert.False(dialog.lsvCompanies.Items(0).Checked)
                    Return Choose(1, {0}, False)(f)
                End Function)
        Assert.Contains("Initial Catalog=Southgate;User ID=QualelixUser;Pwd=YOUR_PASSWORD;Pooling=False;", File.ReadAllText("Log.txt"))
    End Sub

    <Fact>
    Public Sub OpenStaysWithNothingTickedAndHandsTheTickedCompaniesToMain()
        RunMain(AddressOf ExitMain,
                Function(f)
                    Dim dialog As SelectParams = f
                    dialog.cmdOK.PerformClick()
                    Assert.True(dialog.Visible)
                    Assert.Equal("", dialog.CS_company)
                    Choose(0, {0, 1}, True)(f)
                    Assert.False(dialog.Visible)
                    Assert.Equal("3, 7", dialog.CS_company)
                    Assert.True(dialog.bSite)
                    Return True
                End Function)
        Dim log As String = File.ReadAllText("Log.txt")
        Assert.Contains("and y.Alarm_Company_Id in (3, 7)", log)
        Assert.Contains("on s.SiteLink = m.CONTID", log)
    End Sub

    <Fact>
    Public Sub ReportListsTheUnmatchedAccountsAtSystemAndSiteLevel()
        ' System level, Manitou on the local server, CMS ticked (RAP's and the inactive company's accounts left out).
        Dim rows As String() = Report(Choose(0, {0}, False))
        Dim log As String = File.ReadAllText("Log.txt")
        Assert.Equal({"Missing in Manitou,,,C200,S200-1,A200", "Missing in Manitou,,,,,A400", "Missing in SedonaOffice,S200,C200,,,"}, rows)
        Assert.Contains("Manitou connection: Manitou, localhost, Manitou, mUser, ********", log)
        Assert.DoesNotContain("mSecret", log)
        Assert.Contains("from [Manitou].dbo.Account a", log)
        Assert.Contains("join [Northwind].dbo.CS_Alarm_Company y", log)
        Assert.Contains("on s.SystemLink = m.SERIALNO + '-' + m.COMMSNO", log)
        Assert.Contains("where m.TXID is null or s.Alarm_Account is null", log)

        ' Site level, Manitou through a linked server.
        rows = Report(Choose(1, {0, 1}, True))
        log = File.ReadAllText("Log.txt")
        Assert.Equal({"Missing in Manitou,,,D200,T200-1,B200", "Missing in SedonaOffice,T300,D300,,,"}, rows)
        Assert.Contains("from [MANITOUSRV].[Manitou].dbo.Account a", log)
        Assert.Contains("on s.SiteLink = m.CONTID", log)
        Assert.Contains("where m.CONTID is null or s.SiteLink is null", log)
    End Sub

    <Fact>
    Public Sub ReportLogsAMissingIntegrationRecordAndShowsAnError()
        Assert.Empty(Report(Choose(2, {0}, False)))
        Assert.Contains("No integration record found" & Environment.NewLine & Environment.NewLine & "Query executed" & Environment.NewLine & "Data displayed", File.ReadAllText("Log.txt"))

        ' Westbrook's Manitou record names a database that isn't there; Export still logs after the error.
        RunMain(Sub(main)
                    main.cmdExport.PerformClick()
                    main.cmdExit.PerformClick()
                End Sub,
                Choose(3, {0}, False), AddressOf ClickOK, Function(f) Press(f, "Cancel", "cancelled.csv"))
        Assert.Contains("no such table: ManitouArchive.Account", File.ReadAllText("Log.txt"))
        Assert.EndsWith("Export started" & Environment.NewLine, File.ReadAllText("Log.txt"))
    End Sub

    <Fact>
    Public Sub ExportWritesTheListAsQuotedCsv()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        RunMain(Sub(main)
                    main.cmdExport.PerformClick()
                    main.cmdExport.PerformClick()
                    main.cmdExit.PerformClick()
                End Sub,
                Choose(0, {0}, False),
                Function(f) Press(f, "Save", Path.Combine(folder, "report.csv")),
                AddressOf ClickOK,
                Function(f) Press(f, "Cancel", Path.Combine(folder, "cancelled.csv")))
        Assert.Equal("""Status"",""Manitou serialno"",""Manitou contid"",""Manitou instid"",""Fullname"",""Manitou commstate"",""Manitou commdate"",""Manitou decomdate"",""Manitou classcode"",""SedonaOffice Site Link"",""SedonaOffice System Link"",""SedonaOffice Alarm Account"",""SedonaOffice Customer Number"",""SedonaOffice Site Name"",""SedonaOffice Customer Status"",""SedonaOffice Customer Since"",""SedonaOffice Customer Type""" & Environment.NewLine &
                     """Missing in Manitou"","""","""","""","""","""","""","""","""",""C200"",""S200-1"",""A200"",""N1002"",""Maple House"",""Active"",""2020-06-15"",""Residential""" & Environment.NewLine &
                     """Missing in Manitou"","""","""","""","""","""","""","""","""","""","""",""A400"",""N1004"",""Old Mill"",""Cancelled"",""2018-03-03"",""Commercial""" & Environment.NewLine &
                     """Missing in SedonaOffice"",""S200"",""C200"",""I1"",""Maple House"",""Active"",""2020-06-16"","""",""RES"","""","""","""","""","""","""","""",""""" & Environment.NewLine,
                     File.ReadAllText(Path.Combine(folder, "report.csv")))
        Assert.Equal({"report.csv"}, Directory.GetFiles(folder).Select(AddressOf Path.GetFileName))
        Directory.Delete(folder, True)
        Assert.EndsWith("Export started" & Environment.NewLine & "Export complete" & Environment.NewLine & "Export started" & Environment.NewLine, File.ReadAllText("Log.txt"))
    End Sub

    <Fact>
    Public Sub ExitClosesTheLogAndTheWindow()
        Dim shown As Main = Nothing
        RunMain(Sub(main)
                    shown = main
                    main.cmdExit.PerformClick()
                End Sub, Choose(0, {0}, False))
        Assert.True(shown.IsDisposed)
        Using log As New FileStream("Log.txt", FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Assert.EndsWith("Query executed" & Environment.NewLine & "Data displayed" & Environment.NewLine, New StreamReader(log).ReadToEnd())
        End Using
    End Sub

    ''' <summary>
    ''' Runs Main on a thread of its own as the program's start shows it, then the test's own actions. Each
    ''' modal form that the program shows meanwhile goes to the next step, which hands back whether it took
    ''' the form; after a failure the forms are closed so that the program's calls return.
    ''' </summary>
    Private Shared Sub RunMain(afterLoad As Action(Of Main), ParamArray steps As Func(Of Form, Boolean)())
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim nStep As Integer = 0
        Dim ui As New Thread(Sub()
                                 Dim timer As New Windows.Forms.Timer With {.Interval = 100}
                                 AddHandler timer.Tick, Sub()
                                                            Dim shown As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(form) form.Visible AndAlso form.Modal)
                                                            If shown Is Nothing Then Return
                                                            Try
                                                                If failure IsNot Nothing Then
                                                                    shown.Close()
                                                                ElseIf nStep < steps.Length AndAlso steps(nStep)(shown) Then
                                                                    nStep += 1
                                                                End If
                                                            Catch ex As Exception
                                                                failure = ExceptionDispatchInfo.Capture(ex)
                                                            End Try
                                                        End Sub
                                 timer.Start()
                                 Try
                                     File.Delete("Log.txt")
                                     Dim main As New Main()
                                     main.Show()
                                     afterLoad(main)
                                 Catch ex As Exception
                                     If failure Is Nothing Then failure = ExceptionDispatchInfo.Capture(ex)
                                 End Try
                                 timer.Dispose()
                             End Sub)
        ui.IsBackground = True
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        Assert.True(ui.Join(TimeSpan.FromMinutes(2)), "The program did not come back from its dialogs.")
        If failure IsNot Nothing Then failure.Throw()
        Assert.Equal(steps.Length, nStep)
    End Sub

    ''' <summary>
    ''' The setup dialog's step: click a company, tick monitoring companies, choose the level and Open.
    ''' </summary>
    Private Shared Function Choose(company As Integer, ticks As Integer(), site As Boolean) As Func(Of Form, Boolean)
        Return Function(f)
                   Dim dialog As SelectParams = f
                   dialog.lstcompanies.SelectedIndex = company
                   Raise(dialog.lstcompanies, "OnClick")
                   For Each n In ticks
                       dialog.lsvCompanies.Items(n).Checked = True
                   Next
                   dialog.RadioButton1.Checked = site
                   dialog.RadioButton2.Checked = Not site
                   dialog.cmdOK.PerformClick()
                   Return True
               End Function
    End Function

    ''' <summary>
    ''' Runs the report through the given steps and hands back its rows: Status, Manitou serialno and contid,
    ''' and the Site Link, System Link and Alarm Account.
    ''' </summary>
    Private Shared Function Report(ParamArray steps As Func(Of Form, Boolean)()) As String()
        Dim rows As String() = Nothing
        RunMain(Sub(main)
                    rows = main.lsvOutput.Items.Cast(Of ListViewItem).Select(Function(item) String.Join(",", {0, 1, 2, 9, 10, 11}.Select(Function(n) item.SubItems(n).Text))).ToArray()
                    main.cmdExit.PerformClick()
                End Sub, steps)
        Return rows
    End Function

    Private Shared Sub ExitMain(main As Main)
        main.cmdExit.PerformClick()
    End Sub

    ''' <summary>
    ''' Answers a file dialog: types the name into its file name box and presses the named button.
    ''' </summary>
    Private Shared Function Press(dialog As Form, button As String, fileName As String) As Boolean
        Dim nameBox As ComboBox = Controls(dialog).OfType(Of ComboBox).Single(Function(box) box.DropDownStyle = ComboBoxStyle.DropDown)
        nameBox.Text = fileName
        Controls(dialog).OfType(Of Button).Single(Function(b) b.Text.Replace("&", "") = button).PerformClick()
        Return True
    End Function

    Private Shared Function ClickOK(messageBox As Form) As Boolean
        Controls(messageBox).OfType(Of Button).Single(Function(b) b.Text = "OK").PerformClick()
        Return True
    End Function

    Private Shared Function Controls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function

    Private Shared Function Texts(list As ListView) As String()
        Return list.Items.Cast(Of ListViewItem).Select(Function(item) item.Text).ToArray()
    End Function

    ''' <summary>
    ''' Raises a control's event as a user's click would, through its protected On... method.
    ''' </summary>
    Private Shared Sub Raise(control As Control, method As String)
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    Private Shared Function IconBytes(icon As Drawing.Icon) As Byte()
        Dim stream As New MemoryStream()
        icon.Save(stream)
        Return stream.ToArray()
    End Function
End Class

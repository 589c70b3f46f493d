''' <summary>
''' Drives Form1 as a user would, against the stand-in for the Appx cmdlets and a package store that
''' each test writes. Message boxes are answered with Answer and kept in Answered.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' The store each test starts from. It has five User lines, with Gamma.Pinned NonRemovable, and
    ''' Alpha.Notes_1_x64 again under OtherUser. Beta.Game is only under OtherUser, and there are
    ''' three Provisioned lines. So a current-user fetch finds 5 packages, an all-users fetch 6
    ''' distinct full names, and a local-machine fetch 3.
    ''' </summary>
    Private Shared ReadOnly Store As String() = {
        "User" & vbTab & "Zeta.Tool" & vbTab & "Zeta.Tool_1_x64",
        "User" & vbTab & "Microsoft.WindowsStore" & vbTab & "Microsoft.WindowsStore_1_x64",
        "User" & vbTab & "Microsoft.BingWeather" & vbTab & "Microsoft.BingWeather_1_x64",
        "User" & vbTab & "Gamma.Pinned" & vbTab & "Gamma.Pinned_1_x64" & vbTab & "NonRemovable",
        "User" & vbTab & "Alpha.Notes" & vbTab & "Alpha.Notes_1_x64",
        "OtherUser" & vbTab & "Alpha.Notes" & vbTab & "Alpha.Notes_1_x64",
        "OtherUser" & vbTab & "Beta.Game" & vbTab & "Beta.Game_1_x64",
        "Provisioned" & vbTab & "Microsoft.WindowsStore" & vbTab & "Microsoft.WindowsStore_1_neutral",
        "Provisioned" & vbTab & "Microsoft.BingWeather" & vbTab & "Microsoft.BingWeather_1_neutral",
        "Provisioned" & vbTab & "Alpha.Notes" & vbTab & "Alpha.Notes_1_neutral"}

    ''' <summary>
    ''' A fresh temporary file for each instance; Start fills it and Dispose deletes it, so no test
    ''' sees another's removals.
    ''' </summary>
    Private ReadOnly StorePath As String = IO.Path.GetTempFileName()
    ''' <summary>
    ''' Boxes in the order they appeared, so tests can check how many opened and their titles.
    ''' </summary>
    Private ReadOnly Answered As New List(Of Form)
    ''' <summary>
    ''' The reply for boxes that open next; a test sets it before the click that shows them.
    ''' </summary>
    Private Answer As DialogResult = DialogResult.Yes
    ''' <summary>
    ''' A Windows Forms timer ticks on this thread whenever messages are pumped, even inside a modal
    ''' box's own loop, so boxes shown during a synchronous click still get answered.
    ''' </summary>
    Private WithEvents BoxAnswerer As New Timer With {.Interval = 50}
    Private Form As Form1

    ''' <summary>
    ''' Writes the store and opens Form1 on the test's thread, with the context that
    ''' Application.Run would give it.
    ''' </summary>
    Private Sub Start()
        IO.File.WriteAllLines(StorePath, Store)
        ' PowerShell.Invoke reads APPX_STORE on every call, so every fetch and removal reads and
        ' writes this file; the variable is process-wide.
        Environment.SetEnvironmentVariable("APPX_STORE", StorePath)
        ' Work posted through SynchronizationContext.Current then returns to this thread and runs
        ' only when messages are pumped.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Form = New Form1()
        ' Show rather than ShowDialog keeps control with the test; nothing runs until something
        ' pumps messages.
        Form.Show()
        ' Started after Form is set, so the first tick already skips the main window.
        BoxAnswerer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer goes first so no tick runs against a disposed form.
        BoxAnswerer.Dispose()
        If Form IsNot Nothing Then Form.Dispose()
        IO.File.Delete(StorePath)
    End Sub

    Private Sub BoxAnswerer_Tick(sender As Object, e As EventArgs) Handles BoxAnswerer.Tick
        ' Copied first because answered boxes close and leave OpenForms; any open form other than
        ' Form1 is taken as a message box.
        For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' A box stays open until the posted call runs, so Answered keeps a later tick from
            ' answering it twice.
            If box IsNot Form And Not Answered.Contains(box) Then
                Answered.Add(box)
                ' Setting DialogResult on a modal form closes it and its show call returns Answer;
                ' BeginInvoke runs this from the box's own loop.
                box.BeginInvoke(New MethodInvoker(Sub() box.DialogResult = Answer))
            End If
        Next
    End Sub

    Private Function Find(Of T As Control)(name As String) As T
        ' Searches nested containers; Single throws unless exactly one control has the name, so a
        ' wrong name fails at once.
        Return Form.Controls.Find(name, True).Single()
    End Function

    ''' <summary>
    ''' Pumps messages until no fetch or removal is running.
    ''' </summary>
    Private Sub WaitIdle()
        ' The deadline stops a hung fetch from looping forever; the asserts that follow then fail
        ' instead.
        Dim deadline As DateTime = DateTime.Now.AddSeconds(20)
        Do
            ' The visible progress bar is the busy signal; the loop pumps at least once, so
            ' handlers that never show it still run.
            Application.DoEvents()
        Loop While Find(Of ProgressBar)("ProgressBar1").Visible And DateTime.Now < deadline
    End Sub

    Private Sub Click(name As String)
        Find(Of Button)(name).PerformClick()
        WaitIdle()
    End Sub

    Private Sub SetChecked(name As String, value As Boolean)
        ' Setting Checked can rename a tab or refetch a list, as the tests show, so this waits
        ' too.
        Find(Of CheckBox)(name).Checked = value
        WaitIdle()
    End Sub

    Private Sub ShowTab(name As String)
        Find(Of TabControl)("TabControl1").SelectedTab = Find(Of TabPage)(name)
        ' One pump lets the tab change be handled; it does not wait for a fetch.
        Application.DoEvents()
    End Sub

    Private Function Items(list As String) As String()
        Return Find(Of CheckedListBox)(list).Items.Cast(Of String).ToArray()
    End Function

    Private Sub Tick(list As String, ParamArray names As String())
        Dim box As CheckedListBox = Find(Of CheckedListBox)(list)
        For Each name In names
            ' IndexOf gives -1 for a name not listed, and SetItemChecked then throws, so a
            ' misspelt name fails the test.
            box.SetItemChecked(box.Items.IndexOf(name), True)
        Next
    End Sub

    Private Function Log() As String
        Return Find(Of RichTextBox)("rtbLog").Text
    End Function

    Private Function StoreLines() As String()
        Return IO.File.ReadAllLines(StorePath)
    End Function

    <Fact>
    Public Sub Start_OpensFormWithRemovalDisabledAndSystemAppsHidden()
        Start()
        Assert.NotNull(Form.Icon)
        Assert.Equal({"Current User", "Local Machine"}, Find(Of TabControl)("TabControl1").TabPages.Cast(Of TabPage).Select(Function(page) page.Text))
        Assert.Equal("", Log())
        For Each name In {"btnRemoveApp_CU", "btnCheckAll_CU", "btnUncheckAll_CU", "btnRemoveApp_LM", "btnCheckAll_LM", "btnUncheckAll_LM"}
            Assert.False(Find(Of Button)(name).Enabled, name)
        Next
        Assert.True(Find(Of CheckBox)("chkboxHideSystemApps").Checked)
        Assert.False(Find(Of CheckBox)("chkboxHideDefaultApps").Checked)
        Assert.False(Find(Of ProgressBar)("ProgressBar1").Visible)
    End Sub

    <Fact>
    Public Sub GetApps_CurrentUser_ListsOwnPackagesSortedWithoutSystemApps()
        Start()
        Click("btnGetApps_CU")
        Assert.Equal({"Alpha.Notes", "Gamma.Pinned", "Microsoft.BingWeather", "Zeta.Tool"}, Items("CheckedListBox_Apps_CU"))
        Assert.Equal("Refresh", Find(Of Button)("btnGetApps_CU").Text)
        Assert.Contains("List of apps for current user has been updated", Log())
        ' Five User packages, with Microsoft.WindowsStore hidden as a system app, leaving four.
        Assert.Contains("Found total of 5 items - Showing 4 items", Log())
    End Sub

    <Fact>
    Public Sub AllUsers_RenamesTabAndFetchesAndRemovesForEveryUser()
        Start()
        SetChecked("chkboxAllUsers", True)
        Assert.Equal("All Users", Find(Of TabPage)("TabPage_CurrentUser").Text)
        Click("btnGetApps_CU")
        ' OtherUser lines are added, but Alpha.Notes_1_x64 is kept once by full name and Beta.Game
        ' joins, so six packages are shown as five.
        Assert.Equal({"Alpha.Notes", "Beta.Game", "Gamma.Pinned", "Microsoft.BingWeather", "Zeta.Tool"}, Items("CheckedListBox_Apps_CU"))
        Assert.Contains("List of apps for all users has been updated", Log())
        Tick("CheckedListBox_Apps_CU", "Alpha.Notes")
        Click("btnRemoveApp_CU")
        ' Remove matches both the User and OtherUser lines with that full name and drops both.
        Assert.DoesNotContain(StoreLines(), Function(line) line.Contains("Alpha.Notes_1_x64"))
        ' Provisioned lines lie outside the installed scopes, so they stay.
        Assert.Contains("Alpha.Notes_1_neutral", String.Join(vbLf, StoreLines()))
        SetChecked("chkboxAllUsers", False)
        Assert.Equal("Current User", Find(Of TabPage)("TabPage_CurrentUser").Text)
    End Sub

    <Fact>
    Public Sub CheckAllAndUncheckAll_TickAndUntickEveryItemOnEachTab()
        Start()
        For Each suffix In {"CU", "LM"}
            ShowTab(If(suffix = "CU", "TabPage_CurrentUser", "TabPage_LocalMachine"))
            Click("btnGetApps_" & suffix)
            Dim list As CheckedListBox = Find(Of CheckedListBox)("CheckedListBox_Apps_" & suffix)
            Assert.NotEmpty(list.Items)
            Click("btnCheckAll_" & suffix)
            Assert.Equal(list.Items.Count, list.CheckedItems.Count)
            Click("btnUncheckAll_" & suffix)
            Assert.Empty(list.CheckedItems)
        Next
    End Sub

    <Fact>
    Public Sub RemoveApp_CurrentUser_AsksThenRemovesTickedAndReportsFailures()
        Start()
        Click("btnGetApps_CU")
        Click("btnRemoveApp_CU")
        Assert.Contains("No app(s) were selected to remove for current user", Log())
        Assert.Empty(Answered)

        Tick("CheckedListBox_Apps_CU", "Zeta.Tool", "Gamma.Pinned")
        Answer = DialogResult.No
        Click("btnRemoveApp_CU")
        Assert.Contains("App(s) have not been removed for current user", Log())
        Assert.Equal(Store, StoreLines())

        Answer = DialogResult.Yes
        ' No WaitIdle here, so the next line sees the form while the removal still runs.
        Find(Of Button)("btnRemoveApp_CU").PerformClick()
        Assert.False(Find(Of Button)("btnGetApps_CU").Enabled, "a fetch would clear the lists that the removal reads")
        WaitIdle()
        ' The refused confirmation, this one, then an untitled box after the removal.
        Assert.Equal({"Are you sure?", "Are you sure?", ""}, Answered.Select(Function(box) box.Text))
        ' Gamma.Pinned is NonRemovable, so its removal sets HadErrors and is reported with Error:.
        Assert.Contains("The following app(s) have been removed for current user: Error: Gamma.Pinned, Zeta.Tool", Log())
        Assert.Equal(Store.Where(Function(line) Not line.Contains("Zeta.Tool")), StoreLines())
        ' After the refetch, Zeta.Tool is gone and the failed Gamma.Pinned remains.
        Assert.Equal({"Alpha.Notes", "Gamma.Pinned", "Microsoft.BingWeather"}, Items("CheckedListBox_Apps_CU"))
    End Sub

    <Fact>
    Public Sub GetApps_LocalMachine_ListsProvisionedPackagesByDisplayName()
        Start()
        ShowTab("TabPage_LocalMachine")
        Click("btnGetApps_LM")
        Assert.Equal({"Alpha.Notes", "Microsoft.BingWeather"}, Items("CheckedListBox_Apps_LM"))
        Assert.Contains("List of apps for local machine has been updated", Log())
        Assert.Contains("Found total of 3 items - Showing 2 items", Log())
    End Sub

    <Fact>
    Public Sub RemoveApp_LocalMachine_AsksThenRemovesTickedAndReportsFailures()
        Start()
        ShowTab("TabPage_LocalMachine")
        Click("btnGetApps_LM")
        Click("btnRemoveApp_LM")
        Assert.Contains("No app(s) were selected to remove for local machine", Log())

        Tick("CheckedListBox_Apps_LM", "Alpha.Notes", "Microsoft.BingWeather")
        Answer = DialogResult.No
        Click("btnRemoveApp_LM")
        Assert.Contains("App(s) have not been removed for local machine", Log())
        Assert.Equal(Store, StoreLines())

        ' Gone since the fetch, so its removal fails.
        IO.File.WriteAllLines(StorePath, Store.Where(Function(line) Not line.Contains("BingWeather_1_neutral")))
        ' With no line for BingWeather's full name, Remove finds no match, sets HadErrors and
        ' writes nothing for it.
        Answer = DialogResult.Yes
        Find(Of Button)("btnRemoveApp_LM").PerformClick()
        Assert.False(Find(Of Button)("btnGetApps_LM").Enabled, "a fetch would clear the lists that the removal reads")
        WaitIdle()
        Assert.Contains("The following app(s) have been removed for local machine: Alpha.Notes, Error: Microsoft.BingWeather", Log())
        Assert.DoesNotContain(StoreLines(), Function(line) line.Contains("Alpha.Notes_1_neutral"))
        ' Alpha.Notes was removed, BingWeather was already gone and WindowsStore is hidden, so the
        ' refetch shows nothing.
        Assert.Empty(Items("CheckedListBox_Apps_LM"))
    End Sub

    <Fact>
    Public Sub HideSystemApps_RefetchesTheTabOnScreenOnlyOnceFetched()
        Start()
        ' Nothing was fetched yet, so the change refetches nothing.
        SetChecked("chkboxHideSystemApps", False)
        Assert.Empty(Items("CheckedListBox_Apps_CU"))
        SetChecked("chkboxHideSystemApps", True)
        Click("btnGetApps_CU")
        ' Once fetched, unchecking refetches with WindowsStore shown: five of five.
        SetChecked("chkboxHideSystemApps", False)
        Assert.Contains("Microsoft.WindowsStore", Items("CheckedListBox_Apps_CU"))
        Assert.Contains("Found total of 5 items - Showing 5 items", Log())
    End Sub

    <Fact>
    Public Sub HideDefaultApps_RefetchesTheTabOnScreenWithDefaultAppsHidden()
        Start()
        ShowTab("TabPage_LocalMachine")
        Click("btnGetApps_LM")
        SetChecked("chkboxHideDefaultApps", True)
        ' Hiding default apps drops Microsoft.BingWeather here.
        Assert.Equal({"Alpha.Notes"}, Items("CheckedListBox_Apps_LM"))
        SetChecked("chkboxHideDefaultApps", False)
        Assert.Equal({"Alpha.Notes", "Microsoft.BingWeather"}, Items("CheckedListBox_Apps_LM"))
    End Sub

    <Fact>
    Public Sub ClearLog_EmptiesTheLogOnlyWhenConfirmed()
        Start()
        Click("btnGetApps_CU")
        Dim before As String = Log()
        Answer = DialogResult.No
        Click("btnClearLog")
        Assert.Equal(before, Log())
        Answer = DialogResult.Yes
        Click("btnClearLog")
        Assert.Equal("", Log())
        ' Each click showed a confirmation box, whether refused or not.
        Assert.Equal({"Clear Log?", "Clear Log?"}, Answered.Select(Function(box) box.Text))
    End Sub
End Class

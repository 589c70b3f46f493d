' Lists AppX packages in two tabs and removes the ones the user checks, driving PowerShell from
' four BackgroundWorkers. The current user tab runs Get-AppxPackage (with -AllUsers when that box
' is checked) and Remove-AppxPackage. The local machine tab runs Get-AppxProvisionedPackage
' -Online and Remove-AppxProvisionedPackage -Online. Each fetch fills a list of (shown name,
' package identifier) pairs and skips names on the active hide arrays; its completion handler then
' sorts that list and copies the names into the CheckedListBox, so index i means the same package
' in both. Removal walks those shared indexes, and its completion handler re-enables and clicks
' the tab's Get button to reload.
Imports System.Collections.ObjectModel
Imports System.Management.Automation
Public Class Form1
    ''' <summary>
    ''' Pairs of (Name, PackageFullName) from the last current user fetch. After the completion
    ''' sort, item i matches row i of CheckedListBox_Apps_CU, and the removal worker relies on that.
    ''' </summary>
    Private AppList_CU As New List(Of KeyValuePair(Of String, String))
    ''' <summary>
    ''' Number of packages added to AppList_CU by the last fetch. The removal loop uses it as its
    ''' upper bound, so it has to equal both the list count and the listbox row count.
    ''' </summary>
    Private AppCount_CU As Integer = 0
    ''' <summary>
    ''' Pairs of (DisplayName, PackageName) from the last local machine fetch, kept aligned with
    ''' CheckedListBox_Apps_LM rows in the same way.
    ''' </summary>
    Private AppList_LM As New List(Of KeyValuePair(Of String, String))
    Private AppCount_LM As Integer = 0

    ''' <summary>
    ''' Entries are matched exactly against the Name or DisplayName property. Default string
    ''' equality is case-sensitive, so casing must match what the cmdlets report.
    ''' </summary>
    Dim SystemApps_ReleaseBuild_Win10() As String = New String() {"CortanaListenUIApp", "DesktopLearning", "DesktopView", "DriverToaster", "EnvironmentsApp", "HoloCamera", "HoloItemPlayerApp", "HoloShell", "InputApp", "Microsoft.549981C3F5F10", "Microsoft.AAD.BrokerPlugin", "Microsoft.AccountsControl", "Microsoft.Advertising.Xaml", "Microsoft.Appconnector", "Microsoft.AsyncTextService", "Microsoft.BioEnrollment", "Microsoft.ConnectivityStore", "Microsoft.CredDialogHost", "Microsoft.DesktopAppInstaller", "Microsoft.ECApp", "Microsoft.EdgeDevtoolsPlugin", "Microsoft.HEIFImageExtension", "Microsoft.LockApp", "Microsoft.MicrosoftEdge", "Microsoft.MicrosoftEdge.Stable", "Microsoft.MicrosoftEdgeDevToolsClient", "Microsoft.NET.CoreRuntime.1.1", "Microsoft.NET.CoreRuntime.2.1", "Microsoft.NET.Native.Framework.1.0", "Microsoft.NET.Native.Framework.1.1", "Microsoft.NET.Native.Framework.1.2", "Microsoft.NET.Native.Framework.1.3", "Microsoft.NET.Native.Framework.1.6", "Microsoft.NET.Native.Framework.1.7", "Microsoft.NET.Native.Framework.2.0", "Microsoft.NET.Native.Framework.2.2", "Microsoft.NET.Native.Runtime.1.0", "Microsoft.NET.Native.Runtime.1.1", "Microsoft.NET.Native.Runtime.1.3", "Microsoft.NET.Native.Runtime.1.4", "Microsoft.NET.Native.Runtime.1.6", "Microsoft.NET.Native.Runtime.1.7", "Microsoft.NET.Native.Runtime.2.0", "Microsoft.NET.Native.Runtime.2.2", "Microsoft.OneConnect", "Microsoft.PPIProjection", "Microsoft.Services.Store.Engagement", "Microsoft.StorePurchaseApp", "Microsoft.UI.Xaml.2.0", "Microsoft.UI.Xaml.2.8", "Microsoft.VCLibs.120.00", "Microsoft.VCLibs.120.00.Universal", "Microsoft.VCLibs.140.00", "Microsoft.VCLibs.140.00.Debug", "Microsoft.VCLibs.120.00.Debug.Universal", "Microsoft.VCLibs.140.00.UWPDesktop", "Microsoft.VP9VideoExtensions", "Microsoft.Wallet", "Microsoft.WebMediaExtensions", "Microsoft.WebpImageExtension", "Microsoft.Win32WebViewHost", "Microsoft.Windows.Apprep.ChxApp", "Microsoft.Windows.AssignedAccessLockApp", "Microsoft.Windows.CallingShellApp", "Microsoft.Windows.CapturePicker", "Microsoft.Windows.CloudExperienceHost", "Microsoft.Windows.ContentDeliveryManager", "Microsoft.Windows.Cortana", "Microsoft.Windows.HolographicFirstRun", "Microsoft.Windows.NarratorQuickStart", "Microsoft.Windows.ModalSharePickerHost", "Microsoft.Windows.OOBENetworkCaptivePortal", "Microsoft.Windows.OOBENetworkConnectionFlow", "Microsoft.Windows.ParentalControls", "Microsoft.Windows.PeopleExperienceHost", "Microsoft.Windows.PinningConfirmationDialog", "Microsoft.Windows.Search", "Microsoft.Windows.SecHealthUI", "Microsoft.Windows.SecondaryTileExperience", "Microsoft.Windows.SecureAssessmentBrowser", "Microsoft.Windows.ShellExperienceHost", "Microsoft.Windows.StartMenuExperienceHost", "Microsoft.Windows.XGpuEjectDialog", "Microsoft.Windows.WindowPicker", "Microsoft.WindowsFeedback", "Microsoft.WindowsFeedbackHub", "Microsoft.WindowsStore", "Microsoft.XboxGameCallableUI", "Microsoft.YourPhone", "MicrosoftWindows.Client.CBS", "MicrosoftWindows.UndockedDevKit", "NcsiUwpApp", "Windows.CBSPreview", "Windows.ContactSupport", "windows.devicesflow", "windows.immersivecontrolpanel", "Windows.MiracastView", "Windows.PrintDialog", "Windows.PurchaseDialog", "Microsoft.LanguageExperiencePacken-GB", "1527c705-839a-4832-9118-54d4Bd6a0c89", "c5e2524a-ea46-4f67-841f-6a9465d9d515", "E2A4F912-2574-4A75-9BB0-0D023378592B", "F46D4000-FD22-4DB4-AC8E-4E1DDDE828FE"}
    Dim SystemApps_ReleaseBuild_Win11() As String = New String() {"Microsoft.AV1VideoExtension", "Microsoft.AVCEncoderVideoExtension", "Microsoft.ApplicationCompatibilityEnhancements", "Microsoft.MPEG2VideoExtension", "Microsoft.OneDriveSync", "Microsoft.RawImageExtension", "Microsoft.SecHealthUI", "Microsoft.UI.Xaml.2.3", "Microsoft.UI.Xaml.2.4", "Microsoft.UI.Xaml.2.7", "Microsoft.UI.Xaml.CBS", "Microsoft.Windows.AugLoop.CBS", "Microsoft.Windows.DevHome", "Microsoft.Windows.PrintQueueActionCenter", "Microsoft.WindowsAppRuntime.1.1", "Microsoft.WindowsAppRuntime.1.2", "Microsoft.WindowsAppRuntime.1.3", "Microsoft.WindowsAppRuntime.1.4", "Microsoft.WindowsAppRuntime.1.5", "Microsoft.WindowsAppRuntime.CBS", "MicrosoftWindows.Client.AIX", "MicrosoftWindows.Client.Core", "MicrosoftWindows.Client.FileExp", "MicrosoftWindows.Client.LKG", "MicrosoftWindows.Client.OOBE", "MicrosoftWindows.Client.Photon", "MicrosoftWindows.Client.WebExperience", "MicrosoftWindows.CrossDevice", "Microsoft.WinAppRuntime.DDLM", "MicrosoftCorporationII.WinAppRuntime.Main.1.3", "MicrosoftCorporationII.WinAppRuntime.Singleton"}

    ''' <summary>
    ''' Field initializers run in the order written, so this line must stay below both arrays it
    ''' combines; placed above them it would call Union on Nothing. Union drops entries that appear
    ''' in both arrays.
    ''' </summary>
    Dim SystemAppsNotToShow() As String = SystemApps_ReleaseBuild_Win10.Union(SystemApps_ReleaseBuild_Win11).ToArray

    Dim DefaultApps_Win10() As String = New String() {"Disney.37853FC22B2CE", "SpotifyAB.SpotifyMusic", "Microsoft.3DBuilder", "Microsoft.BingFinance", "Microsoft.BingNews", "Microsoft.BingSports", "Microsoft.BingWeather", "Microsoft.CommsPhone", "Microsoft.GetHelp", "Microsoft.Getstarted", "Microsoft.HEVCVideoExtension", "Microsoft.HologramsApp", "Microsoft.Messaging", "Microsoft.Microsoft3DViewer", "Microsoft.MicrosoftOfficeHub", "Microsoft.MicrosoftSolitaireCollection", "Microsoft.MicrosoftStickyNotes", "Microsoft.MixedReality.Portal", "Microsoft.MSPaint", "Microsoft.Office.OneNote", "Microsoft.Office.Sway", "Microsoft.People", "Microsoft.Print3D", "Microsoft.Reader", "Microsoft.ScreenSketch", "Microsoft.SkypeApp", "Microsoft.Windows.Photos", "Microsoft.WindowsAlarms", "Microsoft.WindowsCalculator", "Microsoft.WindowsCamera", "microsoft.windowscommunicationsapps", "Microsoft.WindowsMaps", "Microsoft.WindowsPhone", "Microsoft.WindowsSoundRecorder", "Microsoft.XboxApp", "Microsoft.XboxIdentityProvider", "Microsoft.Xbox.TCUI", "Microsoft.XboxGameOverlay", "Microsoft.XboxGamingOverlay", "Microsoft.XboxSpeechToTextOverlay", "Microsoft.ZuneMusic", "Microsoft.ZuneVideo"}
    Dim DefaultApps_Win11() As String = New String() {"Clipchamp.Clipchamp", "Microsoft.BingSearch", "Microsoft.Copilot", "Microsoft.GamingApp", "Microsoft.OutlookForWindows", "Microsoft.Paint", "Microsoft.PowerAutomateDesktop", "Microsoft.StartExperiencesApp", "Microsoft.Todos", "Microsoft.WindowsNotepad", "Microsoft.WindowsTerminal", "MicrosoftCorporationII.MicrosoftFamily", "MicrosoftCorporationII.QuickAssist", "MicrosoftTeams", "MSTeams", "AppUp.IntelGraphicsExperience", "C27EB4BA.DropboxOEM", "E046963F.LenovoCompanion", "E0469640.LenovoUtility", "E0469640.SmartAppearance", "DolbyLaboratories.DolbyAccess", "McAfeeWPSSparsePackage", "Microsoft.MicrosoftJournal", "Microsoft.Whiteboard", "AppUp.IntelOptaneMemoryandStorageManagement", "DellInc.DellDigitalDelivery", "DellInc.DellSupportAssistforPCs", "NVIDIACorp.NVIDIAControlPanel"}

    ''' <summary>
    ''' The same union for the default apps, consulted only while chkboxHideDefaultApps is checked.
    ''' </summary>
    Dim DefaultApps() As String = DefaultApps_Win10.Union(DefaultApps_Win11).ToArray

    ''' <summary>
    ''' Active filters that the fetch workers read. The checkbox handlers swap them between the full
    ''' arrays and an empty array, so matching stays a single Contains call either way. This one
    ''' starts as the system list to match the checked box set in Form1_Load.
    ''' </summary>
    Dim SystemItemsNotToShow() As String = SystemAppsNotToShow
    ''' <summary>
    ''' Starts empty, matching the unchecked state that Form1_Load gives the default apps box.
    ''' </summary>
    Dim DefaultItemsNotToShow() As String = {}

    ''' <summary>
    ''' Packages hidden by the last fetch of each tab, reset when that tab's fetch starts.
    ''' </summary>
    Dim ItemsNotToShowCount_CU As Integer = 0
    Dim ItemsNotToShowCount_LM As Integer = 0

    ''' <summary>
    ''' Puts the form in its start state: no list is loaded yet, so the remove and check buttons
    ''' stay off until a fetch completes.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ProgressBar1.Style = ProgressBarStyle.Marquee
        ProgressBar1.MarqueeAnimationSpeed = 50
        ProgressBar1.Visible = False

        '--- Disable Start Up buttons ---
        btnRemoveApp_CU.Enabled = False
        btnCheckAll_CU.Enabled = False
        btnUncheckAll_CU.Enabled = False

        btnRemoveApp_LM.Enabled = False
        btnCheckAll_LM.Enabled = False
        btnUncheckAll_LM.Enabled = False

        ' If these assignments change the designer value, the CheckedChanged handlers run now.
        ' Their refresh needs the Get button to read "Refresh", which no fetch has set yet, so no
        ' fetch starts at load.
        chkboxHideSystemApps.Checked = True
        chkboxHideDefaultApps.Checked = False

        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Fixed3D
    End Sub

    '----------------------------------Current User----------------------------------
    Private Sub btnGetApps_CU_Click(sender As Object, e As EventArgs) Handles btnGetApps_CU.Click
        ' Clears the old results on the UI thread before the worker starts, because the worker
        ' only appends. The disabled controls come back in RunWorkerCompleted.
        If BackgroundWorkerGetApps_CU.IsBusy <> True Then
            AppCount_CU = 0
            AppList_CU.Clear()
            CheckedListBox_Apps_CU.Items.Clear()
            ProgressBar1.Visible = True
            btnGetApps_CU.Enabled = False
            btnRemoveApp_CU.Enabled = False
            btnCheckAll_CU.Enabled = False
            btnUncheckAll_CU.Enabled = False
            CheckedListBox_Apps_CU.Enabled = False
            BackgroundWorkerGetApps_CU.RunWorkerAsync()
        End If
    End Sub
    Private Sub btnRemoveApp_CU_Click(sender As Object, e As EventArgs) Handles btnRemoveApp_CU.Click
        Dim i As Integer = 0
        Dim count As Integer = 0
        If BackgroundWorkerRemoveApp_CU.IsBusy <> True Then
            ' Counts checked rows so that an empty selection only logs a line and never starts the
            ' worker, whose completion handler trims a non-empty result.
            While i < CheckedListBox_Apps_CU.Items.Count
                If CheckedListBox_Apps_CU.GetItemChecked(i) = True Then
                    count += 1
                End If
                i += 1
            End While

            If count <> 0 Then
                Dim dialogResult As DialogResult = MessageBox.Show("Are you sure you wish to remove selected app(s) for current user?",
                                                               "Are you sure?",
                                                               MessageBoxButtons.YesNo,
                                                               MessageBoxIcon.Exclamation)
                If dialogResult = DialogResult.Yes Then
                    ProgressBar1.Visible = True
                    CheckedListBox_Apps_CU.Enabled = False
                    btnRemoveApp_CU.Enabled = False
                    ' A fetch would clear the lists that the worker reads. RunWorkerCompleted
                    ' enables Get Apps again and refreshes.
                    btnGetApps_CU.Enabled = False
                    BackgroundWorkerRemoveApp_CU.RunWorkerAsync()
                Else
                    CheckedListBox_Apps_CU.Enabled = True
                    btnRemoveApp_CU.Enabled = True
                    ' "HH:mm:ss tt" prints the 24-hour clock plus the AM/PM designator, for
                    ' example 14:05:09 PM. Every log line in this form uses it.
                    rtbLog.Text &= DateTime.Now.ToString("HH:mm:ss tt") + " - App(s) have not been removed for current user" & vbLf
                End If
            Else
                rtbLog.Text &= DateTime.Now.ToString("HH:mm:ss tt") + " - No app(s) were selected to remove for current user" & vbLf
            End If

        End If
    End Sub
    ''' <summary>
    ''' Checks every row; it has no effect on an empty list.
    ''' </summary>
    Private Sub btnCheckAll_CU_Click(sender As Object, e As EventArgs) Handles btnCheckAll_CU.Click
        Dim i As Integer = 0
        While i < CheckedListBox_Apps_CU.Items.Count
            CheckedListBox_Apps_CU.SetItemChecked(i, True)
            i += 1
        End While
    End Sub
    Private Sub btnUncheckAll_CU_Click(sender As Object, e As EventArgs) Handles btnUncheckAll_CU.Click
        Dim i As Integer = 0
        While i < CheckedListBox_Apps_CU.Items.Count
            CheckedListBox_Apps_CU.SetItemChecked(i, False)
            i += 1
        End While
    End Sub
    ''' <summary>
    ''' Runs on the worker thread. Get-AppxPackage output is split into shown packages, which are
    ''' added to AppList_CU and counted in AppCount_CU, and hidden ones, which are counted in
    ''' ItemsNotToShowCount_CU; null entries fall into neither count. Example: 120 packages with 85
    ''' on the hide lists give AppCount_CU = 35 and a hidden count of 85.
    ''' </summary>
    Private Sub BackgroundWorkerGetApps_CU_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerGetApps_CU.DoWork
        ItemsNotToShowCount_CU = 0
        Using _powerShell As PowerShell = PowerShell.Create()
            '--- Get AppX package name and full name of installed app(s) ---
            _powerShell.AddCommand("Get-AppxPackage")
            ' The box is read when the worker runs, so toggling it changes the next fetch and
            ' removal, not the list already shown.
            If chkboxAllUsers.Checked = True Then _powerShell.AddParameter("allusers")
            Dim collection As Collection(Of PSObject) = _powerShell.Invoke()
            Dim count As Integer = 0
            For Each app In collection
                If Not app Is Nothing Then
                    ' And evaluates both sides, and a name on either active hide array is skipped.
                    ' With both hide boxes cleared, both arrays are empty and everything is shown.
                    If Not SystemItemsNotToShow.Contains(app.Properties.Item("Name").Value) And
                       Not DefaultItemsNotToShow.Contains(app.Properties.Item("Name").Value) Then
                        ' Key is the name shown in the list. Value is the full package name later
                        ' handed to Remove-AppxPackage.
                        AppList_CU.Add(New KeyValuePair(Of String, String)(app.Properties.Item("Name").Value, app.Properties.Item("PackageFullName").Value))
                        AppCount_CU += 1
                        count += 1
                    Else
                        count += 1
                        ItemsNotToShowCount_CU += 1
                    End If
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Runs on the UI thread, so it is where the listbox gets filled after a fetch. Controls are
    ''' restored even when the fetch failed, and the list then shows whatever the worker had added
    ''' before failing.
    ''' </summary>
    Private Sub BackgroundWorkerGetApps_CU_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerGetApps_CU.RunWorkerCompleted
        '--- Sort list alphabetically ---
        AppList_CU.Sort(Function(x, y) x.Value.CompareTo(y.Value))
        '--- Display app name only in listbox ---
        For Each App As KeyValuePair(Of String, String) In AppList_CU
            CheckedListBox_Apps_CU.Items.Add(App.Key)
        Next
        '--- Restore UI elements ---
        ProgressBar1.Visible = False
        ' Switching to Blocks, zeroing and switching back to Marquee restarts the animation for
        ' the next use. ProgressBar1 is shared by both tabs, so finishing either tab's work hides
        ' it.
        ProgressBar1.Style = ProgressBarStyle.Blocks
        ProgressBar1.Value = 0
        ProgressBar1.Style = ProgressBarStyle.Marquee
        btnGetApps_CU.Enabled = True
        ' The "Refresh" caption is what the hide checkbox handlers test to know that a list has
        ' been loaded once.
        btnGetApps_CU.Text = "Refresh"
        btnRemoveApp_CU.Enabled = True
        btnCheckAll_CU.Enabled = True
        btnUncheckAll_CU.Enabled = True
        CheckedListBox_Apps_CU.Enabled = True

        ' A fetch that threw, for example without elevation, is logged as an error.
        If e.Error IsNot Nothing Then
            rtbLog.Text &= DateTime.Now.ToString("HH:mm:ss tt") + " - Error: " & e.Error.Message & vbLf
            Return
        End If
        If chkboxAllUsers.Checked = True Then
            rtbLog.Text &= DateTime.Now.ToString("HH:mm:ss tt") + " - List of apps for all users has been updated" & vbLf
        Else
            rtbLog.Text &= DateTime.Now.ToString("HH:mm:ss tt") + " - List of apps for current user has been updated" & vbLf
        End If

        ' The total is shown plus hidden; the example above gives "Found total of 120 items -
        ' Showing 35 items".
        rtbLog.Text &= DateTime.Now.ToString("HH:mm:ss tt") + " - Found total of " & AppCount_CU + ItemsNotToShowCount_CU & " items - Showing " & AppCount_CU & " items" & vbLf
    End Sub

    ''' <summary>
    ''' Walks rows 0 to AppCount_CU - 1 and removes each checked one in its own PowerShell instance,
    ''' so one failure does not stop the rest. It builds a ", "-separated result in which failures
    ''' carry an "Error: " prefix, for example "A, Error: B, " when A is removed and B fails.
    ''' </summary>
    Private Sub BackgroundWorkerRemoveApp_CU_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerRemoveApp_CU.DoWork
        Dim a As Integer = 0
        Dim removedApps As String = ""
        While a < AppCount_CU
            ' Reads the check state from the listbox and the identifier from AppList_CU by the
            ' same index, relying on the alignment set up by the completion sort.
            If CheckedListBox_Apps_CU.GetItemChecked(a) = True Then
                Using _powerShell As PowerShell = PowerShell.Create()
                    '--- Remove AppX packages based on package name for current user ----
                    _powerShell.AddCommand("Remove-AppxPackage")
                    If chkboxAllUsers.Checked = True Then _powerShell.AddParameter("allusers")
                    _powerShell.AddParameter("Package", AppList_CU.Item(a).Value)
                    Try
                        _powerShell.Invoke()
                        ' A failed removal is a non-terminating error, which Invoke does not throw.
                        If _powerShell.HadErrors Then Throw New Exception("Removal failed")
                        ' Reached only when Invoke neither threw nor reported errors.
                        removedApps &= AppList_CU.Item(a).Key & ", "
                    Catch ex As Exception
                        removedApps &= "Error: " & AppList_CU.Item(a).Key & ", "
                        ' Shown once per failing package, so two failures raise two boxes, and the
                        ' worker waits on each.
                        MessageBox.Show("Error: One or more Apps could not be removed." & vbLf & "You probably tried to remove a system App," & vbLf & "which is blocked by Microsoft." & vbLf & "Try removing from Local Machine if present")
                    End Try
                End Using
            End If
            a += 1
        End While
        ' Ends with ", " whenever at least one row was checked, which the click handler ensures.
        e.Result = removedApps
    End Sub

    Private Sub BackgroundWorkerRemoveApp_CU_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerRemoveApp_CU.RunWorkerCompleted
        Dim removedApps As String = e.Result
        ' Drops the trailing ", ", turning "A, Error: B, " into "A, Error: B".
        removedApps = removedApps.Substring(0, removedApps.Length - 2)

        ' PerformClick raises Click only for an enabled button, so Get Apps must be enabled first
        ' or the list would not reload.
        btnGetApps_CU.Enabled = True
        btnGetApps_CU.PerformClick()
        ' The fetch started above runs in the background, so this removal line is logged before
        ' that fetch's own log lines.
        rtbLog.Text &= DateTime.Now.ToString("HH:mm:ss tt") + " - The following app(s) have been removed for current user: " & removedApps & vbLf

    End Sub

    '----------------------------------Local Machine----------------------------------
    Private Sub btnGetApps_LM_Click(sender As Object, e As EventArgs) Handles btnGetApps_LM.Click
        ' Mirrors the start of the current user fetch, here for the provisioned package list.
        If BackgroundWorkerGetApps_LM.IsBusy <> True Then
            AppCount_LM = 0
            AppList_LM.Clear()
            CheckedListBox_Apps_LM.Items.Clear()
            ProgressBar1.Visible = True
            btnGetApps_LM.Enabled = False
            btnRemoveApp_LM.Enabled = False
            btnCheckAll_LM.Enabled = False
            btnUncheckAll_LM.Enabled = False
            CheckedListBox_Apps_LM.Enabled = False
            BackgroundWorkerGetApps_LM.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' Follows the same confirm-then-start flow as the current user removal, for provisioned
    ''' packages.
    ''' </summary>
    Private Sub btnRemoveApp_LM_Click(sender As Object, e As EventArgs) Handles btnRemoveApp_LM.Click
        Dim i As Integer = 0
        Dim count As Integer = 0
        If BackgroundWorkerRemoveApp_LM.IsBusy <> True Then
            While i < CheckedListBox_Apps_LM.Items.Count
                If CheckedListBox_Apps_LM.GetItemChecked(i) = True Then
                    count += 1
                End If
                i += 1
            End While

            ' A zero count only logs, which keeps the empty-result case away from the Substring
            ' trim in the completion handler.
            If count <> 0 Then
                Dim dialogResult As DialogResult = MessageBox.Show("Are you sure you wish to remove selected app(s) for local machine?",
                                                               "Are you sure?",
                                                               MessageBoxButtons.YesNo,
                                                               MessageBoxIcon.Exclamation)
                If dialogResult = DialogResult.Yes Then
                    ProgressBar1.Visible = True
                    CheckedListBox_Apps_LM.Enabled = False
                    btnRemoveApp_LM.Enabled = False
                    ' A fetch would clear the lists that the worker reads. RunWorkerCompleted
                    ' enables Get Apps again and refreshes.
                    btnGetApps_LM.Enabled = False
                    BackgroundWorkerRemoveApp_LM.RunWorkerAsync()
                Else
                    CheckedListBox_Apps_LM.Enabled = True
                    btnRemoveApp_LM.Enabled = True
                    rtbLog.Text &= DateTime.Now.ToString("HH:mm:ss tt") + " - App(s) have not been removed for local machine" & vbLf
                End If
            Else
                rtbLog.Text &= DateTime.Now.ToString("HH:mm:ss tt") + " - No app(s) were selected to remove for local machine" & vbLf
            End If
        End If
    End Sub

    Private Sub btnCheckAll_LM_Click(sender As Object, e As EventArgs) Handles btnCheckAll_LM.Click
        Dim i As Integer = 0
        While i < CheckedListBox_Apps_LM.Items.Count
            CheckedListBox_Apps_LM.SetItemChecked(i, True)
            i += 1
        End While
    End Sub

    Private Sub btnUncheckAll_LM_Click(sender As Object, e As EventArgs) Handles btnUncheckAll_LM.Click
        Dim i As Integer = 0
        While i < CheckedListBox_Apps_LM.Items.Count
            CheckedListBox_Apps_LM.SetItemChecked(i, False)
            i += 1
        End While
    End Sub

    ''' <summary>
    ''' Lists the provisioned packages of the running image. Unlike the current user fetch,
    ''' filtering and display use DisplayName, and the identifier kept for removal is PackageName.
    ''' </summary>
    Private Sub BackgroundWorkerGetApps_LM_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerGetApps_LM.DoWork
        ' Has its own counter, so a current user fetch running at the same time does not change
        ' the local machine total.
        ItemsNotToShowCount_LM = 0
        Using _powerShell As PowerShell = PowerShell.Create()
            '--- Get AppX package name and display name of installed app(s) ---
            _powerShell.AddCommand("Get-AppxProvisionedPackage")
            _powerShell.AddParameter("online")
            Dim collection As Collection(Of PSObject) = _powerShell.Invoke()
            Dim count As Integer = 0
            For Each app In collection
                If Not app Is Nothing Then
                    ' Hidden names are compared against DisplayName here, so a hide entry has to
                    ' match that property rather than Name.
                    If Not SystemItemsNotToShow.Contains(app.Properties.Item("DisplayName").Value) And
                       Not DefaultItemsNotToShow.Contains(app.Properties.Item("DisplayName").Value) Then
                        ' Key is DisplayName for the listbox. Value is PackageName for
                        ' Remove-AppxProvisionedPackage.
                        AppList_LM.Add(New KeyValuePair(Of String, String)(app.Properties.Item("DisplayName").Value, app.Properties.Item("PackageName").Value))
                        AppCount_LM += 1
                        count += 1
                    Else
                        count += 1
                        ItemsNotToShowCount_LM += 1
                    End If
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Performs the same completion steps as the current user fetch, here sorting by PackageName.
    ''' </summary>
    Private Sub BackgroundWorkerGetApps_LM_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerGetApps_LM.RunWorkerCompleted
        '--- Sort list alphabetically ---
        AppList_LM.Sort(Function(x, y) x.Value.CompareTo(y.Value))
        '--- Display app name only in listbox ---
        For Each App As KeyValuePair(Of String, String) In AppList_LM
            ' Rows follow the sorted list, so row i and AppList_LM item i name the same package.
            CheckedListBox_Apps_LM.Items.Add(App.Key)
        Next
        '--- Restore UI elements ---
        ProgressBar1.Visible = False
        ProgressBar1.Style = ProgressBarStyle.Blocks
        ProgressBar1.Value = 0
        ProgressBar1.Style = ProgressBarStyle.Marquee
        btnGetApps_LM.Enabled = True
        btnGetApps_LM.Text = "Refresh"
        btnRemoveApp_LM.Enabled = True
        btnCheckAll_LM.Enabled = True
        btnUncheckAll_LM.Enabled = True
        CheckedListBox_Apps_LM.Enabled = True

        ' Checked before the success lines, so a failed fetch logs the error and no count.
        If e.Error IsNot Nothing Then
            rtbLog.Text &= DateTime.Now.ToString("HH:mm:ss tt") + " - Error: " & e.Error.Message & vbLf
            Return
        End If
        rtbLog.Text &= DateTime.Now.ToString("HH:mm:ss tt") + " - List of apps for local machine has been updated" & vbLf
        ' Example: 40 provisioned packages with 30 hidden log "Found total of 40 items - Showing
        ' 10 items".
        rtbLog.Text &= DateTime.Now.ToString("HH:mm:ss tt") + " - Found total of " & AppCount_LM + ItemsNotToShowCount_LM & " items - Showing " & AppCount_LM & " items" & vbLf
    End Sub

    ''' <summary>
    ''' Removes each checked provisioned package from the running image. The result format and
    ''' per-package error handling match the current user removal.
    ''' </summary>
    Private Sub BackgroundWorkerRemoveApp_LM_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerRemoveApp_LM.DoWork
        Dim a As Integer = 0
        Dim removedApps As String = ""

        ' AppCount_LM bounds the loop, matching the rows added by the last fetch.
        While a < AppCount_LM
            If CheckedListBox_Apps_LM.GetItemChecked(a) = True Then
                Using _powerShell As PowerShell = PowerShell.Create()
                    '--- Remove AppX packages based on package name for local machine ----
                    _powerShell.AddCommand("Remove-AppxProvisionedPackage")
                    _powerShell.AddParameter("online")
                    ' Passes the PackageName that the fetch gathered for the same row index.
                    _powerShell.AddParameter("Package", AppList_LM.Item(a).Value)
                    Try
                        _powerShell.Invoke()
                        If _powerShell.HadErrors Then Throw New Exception("Removal failed")
                        removedApps &= AppList_LM.Item(a).Key & ", "
                    Catch ex As Exception
                        removedApps &= "Error: " & AppList_LM.Item(a).Key & ", "
                        ' Unlike the current user message, this one suggests no other tab to try.
                        MessageBox.Show("Error: One or more Apps could not be removed." & vbLf & "You probably tried to remove a system App," & vbLf & "which is blocked by Microsoft.")
                    End Try
                End Using
            End If
            a += 1
        End While
        e.Result = removedApps
    End Sub

    Private Sub BackgroundWorkerRemoveApp_LM_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerRemoveApp_LM.RunWorkerCompleted
        Dim removedApps As String = e.Result
        ' Trims the trailing ", " that the worker leaves after each checked row.
        removedApps = removedApps.Substring(0, removedApps.Length - 2)

        btnGetApps_LM.Enabled = True
        ' Enabled first for the same reason as on the current user tab: PerformClick does nothing
        ' on a disabled button.
        btnGetApps_LM.PerformClick()
        rtbLog.Text &= DateTime.Now.ToString("HH:mm:ss tt") + " - The following app(s) have been removed for local machine: " & removedApps & vbLf
    End Sub

    '----------------------------------Misc----------------------------------
    Private Sub btnClearLog_Click(sender As Object, e As EventArgs) Handles btnClearLog.Click
        ' Asks before clearing because the log is where removals are recorded.
        Dim dialogResult As DialogResult = MessageBox.Show("Do you really want to clear the log?",
                                                "Clear Log?",
                                                MessageBoxButtons.YesNo,
                                                MessageBoxIcon.Exclamation)
        If dialogResult = DialogResult.Yes Then
            rtbLog.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Swaps the active system filter and refetches only the selected tab, and only if that tab has
    ''' been loaded once (its Get button reads "Refresh"). The other tab keeps its old filtering
    ''' until its own Get or Refresh is clicked.
    ''' </summary>
    Private Sub chkboxHideSystemApps_CheckedChanged(sender As Object, e As EventArgs) Handles chkboxHideSystemApps.CheckedChanged
        If chkboxHideSystemApps.Checked = True Then
            SystemItemsNotToShow = SystemAppsNotToShow
            If TabControl1.SelectedTab Is TabPage_CurrentUser And btnGetApps_CU.Text = "Refresh" Then
                btnGetApps_CU.PerformClick()
            End If
            If TabControl1.SelectedTab Is TabPage_LocalMachine And btnGetApps_LM.Text = "Refresh" Then
                btnGetApps_LM.PerformClick()
            End If
        Else
            ' An empty array makes every Contains test fail, so no package is hidden as a system
            ' app.
            SystemItemsNotToShow = {}
            If TabControl1.SelectedTab Is TabPage_CurrentUser And btnGetApps_CU.Text = "Refresh" Then
                btnGetApps_CU.PerformClick()
            End If
            If TabControl1.SelectedTab Is TabPage_LocalMachine And btnGetApps_LM.Text = "Refresh" Then
                btnGetApps_LM.PerformClick()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the same pattern as the system apps box, for the default apps list.
    ''' </summary>
    Private Sub chkboxHideDefaultApps_CheckedChanged(sender As Object, e As EventArgs) Handles chkboxHideDefaultApps.CheckedChanged
        If chkboxHideDefaultApps.Checked = True Then
            DefaultItemsNotToShow = DefaultApps
            If TabControl1.SelectedTab Is TabPage_CurrentUser And btnGetApps_CU.Text = "Refresh" Then
                btnGetApps_CU.PerformClick()
            End If
            If TabControl1.SelectedTab Is TabPage_LocalMachine And btnGetApps_LM.Text = "Refresh" Then
                btnGetApps_LM.PerformClick()
            End If
        Else
            DefaultItemsNotToShow = {}
            If TabControl1.SelectedTab Is TabPage_CurrentUser And btnGetApps_CU.Text = "Refresh" Then
                btnGetApps_CU.PerformClick()
            End If
            If TabControl1.SelectedTab Is TabPage_LocalMachine And btnGetApps_LM.Text = "Refresh" Then
                btnGetApps_LM.PerformClick()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only renames the tab. The fetch and removal workers read the box themselves when they next
    ''' run.
    ''' </summary>
    Private Sub chkboxAllUsers_CheckedChanged(sender As Object, e As EventArgs) Handles chkboxAllUsers.CheckedChanged
        If chkboxAllUsers.Checked = True Then
            TabPage_CurrentUser.Text = "All Users"
        Else
            TabPage_CurrentUser.Text = "Current User"
        End If
    End Sub

End Class

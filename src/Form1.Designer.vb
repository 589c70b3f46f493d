<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.BackgroundWorkerGetApps_CU = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorkerRemoveApp_CU = New System.ComponentModel.BackgroundWorker()
        Me.chkboxHideSystemApps = New System.Windows.Forms.CheckBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage_CurrentUser = New System.Windows.Forms.TabPage()
        Me.chkboxAllUsers = New System.Windows.Forms.CheckBox()
        Me.CheckedListBox_Apps_CU = New System.Windows.Forms.CheckedListBox()
        Me.btnCheckAll_CU = New System.Windows.Forms.Button()
        Me.btnGetApps_CU = New System.Windows.Forms.Button()
        Me.btnUncheckAll_CU = New System.Windows.Forms.Button()
        Me.btnRemoveApp_CU = New System.Windows.Forms.Button()
        Me.TabPage_LocalMachine = New System.Windows.Forms.TabPage()
        Me.btnCheckAll_LM = New System.Windows.Forms.Button()
        Me.btnGetApps_LM = New System.Windows.Forms.Button()
        Me.btnUncheckAll_LM = New System.Windows.Forms.Button()
        Me.btnRemoveApp_LM = New System.Windows.Forms.Button()
        Me.CheckedListBox_Apps_LM = New System.Windows.Forms.CheckedListBox()
        Me.rtbLog = New System.Windows.Forms.RichTextBox()
        Me.BackgroundWorkerGetApps_LM = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorkerRemoveApp_LM = New System.ComponentModel.BackgroundWorker()
        Me.chkboxHideDefaultApps = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnClearLog = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage_CurrentUser.SuspendLayout()
        Me.TabPage_LocalMachine.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BackgroundWorkerGetApps_CU
        '
        '
        'BackgroundWorkerRemoveApp_CU
        '
        '
        'chkboxHideSystemApps
        '
        Me.chkboxHideSystemApps.AutoSize = True
        Me.chkboxHideSystemApps.Location = New System.Drawing.Point(26, 438)
        Me.chkboxHideSystemApps.Name = "chkboxHideSystemApps"
        Me.chkboxHideSystemApps.Size = New System.Drawing.Size(324, 17)
        Me.chkboxHideSystemApps.TabIndex = 37
        Me.chkboxHideSystemApps.Text = "Hide System Apps (apps that cannot or should not be removed)"
        Me.chkboxHideSystemApps.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(406, 454)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(539, 23)
        Me.ProgressBar1.TabIndex = 36
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage_CurrentUser)
        Me.TabControl1.Controls.Add(Me.TabPage_LocalMachine)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(388, 423)
        Me.TabControl1.TabIndex = 38
        '
        'TabPage_CurrentUser
        '
        Me.TabPage_CurrentUser.Controls.Add(Me.chkboxAllUsers)
        Me.TabPage_CurrentUser.Controls.Add(Me.CheckedListBox_Apps_CU)
        Me.TabPage_CurrentUser.Controls.Add(Me.btnCheckAll_CU)
        Me.TabPage_CurrentUser.Controls.Add(Me.btnGetApps_CU)
        Me.TabPage_CurrentUser.Controls.Add(Me.btnUncheckAll_CU)
        Me.TabPage_CurrentUser.Controls.Add(Me.btnRemoveApp_CU)
        Me.TabPage_CurrentUser.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_CurrentUser.Name = "TabPage_CurrentUser"
        Me.TabPage_CurrentUser.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_CurrentUser.Size = New System.Drawing.Size(380, 397)
        Me.TabPage_CurrentUser.TabIndex = 0
        Me.TabPage_CurrentUser.Text = "Current User"
        Me.TabPage_CurrentUser.UseVisualStyleBackColor = True
        '
        'chkboxAllUsers
        '
        Me.chkboxAllUsers.AutoSize = True
        Me.chkboxAllUsers.Location = New System.Drawing.Point(10, 48)
        Me.chkboxAllUsers.Name = "chkboxAllUsers"
        Me.chkboxAllUsers.Size = New System.Drawing.Size(67, 17)
        Me.chkboxAllUsers.TabIndex = 37
        Me.chkboxAllUsers.Text = "All Users"
        Me.chkboxAllUsers.UseVisualStyleBackColor = True
        '
        'CheckedListBox_Apps_CU
        '
        Me.CheckedListBox_Apps_CU.FormattingEnabled = True
        Me.CheckedListBox_Apps_CU.Location = New System.Drawing.Point(98, 6)
        Me.CheckedListBox_Apps_CU.Name = "CheckedListBox_Apps_CU"
        Me.CheckedListBox_Apps_CU.Size = New System.Drawing.Size(276, 379)
        Me.CheckedListBox_Apps_CU.TabIndex = 2
        '
        'btnCheckAll_CU
        '
        Me.btnCheckAll_CU.Location = New System.Drawing.Point(6, 156)
        Me.btnCheckAll_CU.Name = "btnCheckAll_CU"
        Me.btnCheckAll_CU.Size = New System.Drawing.Size(86, 23)
        Me.btnCheckAll_CU.TabIndex = 31
        Me.btnCheckAll_CU.Text = "Check All"
        Me.btnCheckAll_CU.UseVisualStyleBackColor = True
        '
        'btnGetApps_CU
        '
        Me.btnGetApps_CU.Location = New System.Drawing.Point(6, 6)
        Me.btnGetApps_CU.Name = "btnGetApps_CU"
        Me.btnGetApps_CU.Size = New System.Drawing.Size(86, 23)
        Me.btnGetApps_CU.TabIndex = 0
        Me.btnGetApps_CU.Text = "Get Apps"
        Me.btnGetApps_CU.UseVisualStyleBackColor = True
        '
        'btnUncheckAll_CU
        '
        Me.btnUncheckAll_CU.Location = New System.Drawing.Point(6, 185)
        Me.btnUncheckAll_CU.Name = "btnUncheckAll_CU"
        Me.btnUncheckAll_CU.Size = New System.Drawing.Size(86, 23)
        Me.btnUncheckAll_CU.TabIndex = 30
        Me.btnUncheckAll_CU.Text = "Uncheck All"
        Me.btnUncheckAll_CU.UseVisualStyleBackColor = True
        '
        'btnRemoveApp_CU
        '
        Me.btnRemoveApp_CU.Location = New System.Drawing.Point(6, 362)
        Me.btnRemoveApp_CU.Name = "btnRemoveApp_CU"
        Me.btnRemoveApp_CU.Size = New System.Drawing.Size(86, 23)
        Me.btnRemoveApp_CU.TabIndex = 4
        Me.btnRemoveApp_CU.Text = "Remove App"
        Me.btnRemoveApp_CU.UseVisualStyleBackColor = True
        '
        'TabPage_LocalMachine
        '
        Me.TabPage_LocalMachine.Controls.Add(Me.btnCheckAll_LM)
        Me.TabPage_LocalMachine.Controls.Add(Me.btnGetApps_LM)
        Me.TabPage_LocalMachine.Controls.Add(Me.btnUncheckAll_LM)
        Me.TabPage_LocalMachine.Controls.Add(Me.btnRemoveApp_LM)
        Me.TabPage_LocalMachine.Controls.Add(Me.CheckedListBox_Apps_LM)
        Me.TabPage_LocalMachine.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_LocalMachine.Name = "TabPage_LocalMachine"
        Me.TabPage_LocalMachine.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_LocalMachine.Size = New System.Drawing.Size(380, 397)
        Me.TabPage_LocalMachine.TabIndex = 1
        Me.TabPage_LocalMachine.Text = "Local Machine"
        Me.TabPage_LocalMachine.UseVisualStyleBackColor = True
        '
        'btnCheckAll_LM
        '
        Me.btnCheckAll_LM.Location = New System.Drawing.Point(6, 156)
        Me.btnCheckAll_LM.Name = "btnCheckAll_LM"
        Me.btnCheckAll_LM.Size = New System.Drawing.Size(86, 23)
        Me.btnCheckAll_LM.TabIndex = 35
        Me.btnCheckAll_LM.Text = "Check All"
        Me.btnCheckAll_LM.UseVisualStyleBackColor = True
        '
        'btnGetApps_LM
        '
        Me.btnGetApps_LM.Location = New System.Drawing.Point(6, 6)
        Me.btnGetApps_LM.Name = "btnGetApps_LM"
        Me.btnGetApps_LM.Size = New System.Drawing.Size(86, 23)
        Me.btnGetApps_LM.TabIndex = 32
        Me.btnGetApps_LM.Text = "Get Apps"
        Me.btnGetApps_LM.UseVisualStyleBackColor = True
        '
        'btnUncheckAll_LM
        '
        Me.btnUncheckAll_LM.Location = New System.Drawing.Point(6, 185)
        Me.btnUncheckAll_LM.Name = "btnUncheckAll_LM"
        Me.btnUncheckAll_LM.Size = New System.Drawing.Size(86, 23)
        Me.btnUncheckAll_LM.TabIndex = 34
        Me.btnUncheckAll_LM.Text = "Uncheck All"
        Me.btnUncheckAll_LM.UseVisualStyleBackColor = True
        '
        'btnRemoveApp_LM
        '
        Me.btnRemoveApp_LM.Location = New System.Drawing.Point(6, 362)
        Me.btnRemoveApp_LM.Name = "btnRemoveApp_LM"
        Me.btnRemoveApp_LM.Size = New System.Drawing.Size(86, 23)
        Me.btnRemoveApp_LM.TabIndex = 33
        Me.btnRemoveApp_LM.Text = "Remove App"
        Me.btnRemoveApp_LM.UseVisualStyleBackColor = True
        '
        'CheckedListBox_Apps_LM
        '
        Me.CheckedListBox_Apps_LM.FormattingEnabled = True
        Me.CheckedListBox_Apps_LM.Location = New System.Drawing.Point(98, 6)
        Me.CheckedListBox_Apps_LM.Name = "CheckedListBox_Apps_LM"
        Me.CheckedListBox_Apps_LM.Size = New System.Drawing.Size(276, 379)
        Me.CheckedListBox_Apps_LM.TabIndex = 3
        '
        'rtbLog
        '
        Me.rtbLog.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.rtbLog.Location = New System.Drawing.Point(6, 28)
        Me.rtbLog.Name = "rtbLog"
        Me.rtbLog.ReadOnly = True
        Me.rtbLog.Size = New System.Drawing.Size(646, 379)
        Me.rtbLog.TabIndex = 39
        Me.rtbLog.Text = ""
        '
        'BackgroundWorkerGetApps_LM
        '
        '
        'BackgroundWorkerRemoveApp_LM
        '
        '
        'chkboxHideDefaultApps
        '
        Me.chkboxHideDefaultApps.AutoSize = True
        Me.chkboxHideDefaultApps.Location = New System.Drawing.Point(26, 461)
        Me.chkboxHideDefaultApps.Name = "chkboxHideDefaultApps"
        Me.chkboxHideDefaultApps.Size = New System.Drawing.Size(325, 17)
        Me.chkboxHideDefaultApps.TabIndex = 41
        Me.chkboxHideDefaultApps.Text = "Hide Default Apps (apps that are installed with Windows 10/11)"
        Me.chkboxHideDefaultApps.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rtbLog)
        Me.GroupBox1.Location = New System.Drawing.Point(406, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(631, 423)
        Me.GroupBox1.TabIndex = 42
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Log"
        '
        'btnClearLog
        '
        Me.btnClearLog.Location = New System.Drawing.Point(951, 454)
        Me.btnClearLog.Name = "btnClearLog"
        Me.btnClearLog.Size = New System.Drawing.Size(86, 23)
        Me.btnClearLog.TabIndex = 43
        Me.btnClearLog.Text = "Clear Log"
        Me.btnClearLog.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1049, 489)
        Me.Controls.Add(Me.btnClearLog)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkboxHideDefaultApps)
        Me.Controls.Add(Me.chkboxHideSystemApps)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "Windows 10 / 11 App Remover (19/08/24)"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage_CurrentUser.ResumeLayout(False)
        Me.TabPage_CurrentUser.PerformLayout()
        Me.TabPage_LocalMachine.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BackgroundWorkerGetApps_CU As System.ComponentModel.BackgroundWorker
    Friend WithEvents BackgroundWorkerRemoveApp_CU As System.ComponentModel.BackgroundWorker
    Friend WithEvents chkboxHideSystemApps As CheckBox
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage_CurrentUser As TabPage
    Friend WithEvents CheckedListBox_Apps_CU As CheckedListBox
    Friend WithEvents btnCheckAll_CU As Button
    Friend WithEvents btnGetApps_CU As Button
    Friend WithEvents btnUncheckAll_CU As Button
    Friend WithEvents btnRemoveApp_CU As Button
    Friend WithEvents TabPage_LocalMachine As TabPage
    Friend WithEvents btnCheckAll_LM As Button
    Friend WithEvents btnGetApps_LM As Button
    Friend WithEvents btnUncheckAll_LM As Button
    Friend WithEvents btnRemoveApp_LM As Button
    Friend WithEvents CheckedListBox_Apps_LM As CheckedListBox
    Private WithEvents rtbLog As RichTextBox
    Friend WithEvents BackgroundWorkerGetApps_LM As System.ComponentModel.BackgroundWorker
    Friend WithEvents BackgroundWorkerRemoveApp_LM As System.ComponentModel.BackgroundWorker
    Friend WithEvents chkboxHideDefaultApps As CheckBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents chkboxAllUsers As CheckBox
    Friend WithEvents btnClearLog As Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.MenuStripMain = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LanguageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DanishToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnglishToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SystemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComPortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComPortToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.AutomaticComPortDetectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpdaterComportListeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConnectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SendDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBoxSetup = New System.Windows.Forms.GroupBox()
        Me.txtSpeedLimitTwo = New System.Windows.Forms.TextBox()
        Me.chkActivateTwo = New System.Windows.Forms.CheckBox()
        Me.lblMinSpeedLimit = New System.Windows.Forms.Label()
        Me.lblMinSpeedLimitTxt = New System.Windows.Forms.Label()
        Me.lblSpeedLimitTwo = New System.Windows.Forms.Label()
        Me.txtSpeedLimitOne = New System.Windows.Forms.TextBox()
        Me.lblSpeedLimitOne = New System.Windows.Forms.Label()
        Me.chkActivateOne = New System.Windows.Forms.CheckBox()
        Me.StatusStripMain = New System.Windows.Forms.StatusStrip()
        Me.VersionToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SpaceToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblPartnumberTxt = New System.Windows.Forms.Label()
        Me.GroupBoxInfo = New System.Windows.Forms.GroupBox()
        Me.lblUnits = New System.Windows.Forms.Label()
        Me.chkUnits = New System.Windows.Forms.CheckBox()
        Me.chkPCBVersion = New System.Windows.Forms.CheckBox()
        Me.lblPCBVersion = New System.Windows.Forms.Label()
        Me.lblSoftwareVersionResult = New System.Windows.Forms.Label()
        Me.lblUnitIDResult = New System.Windows.Forms.Label()
        Me.lblPartnumberResult = New System.Windows.Forms.Label()
        Me.lblSoftwareVersionTxt = New System.Windows.Forms.Label()
        Me.lblUnitIDTxt = New System.Windows.Forms.Label()
        Me.SerialPort = New System.IO.Ports.SerialPort(Me.components)
        Me.TimerRX = New System.Windows.Forms.Timer(Me.components)
        Me.TimerRXTX = New System.Windows.Forms.Timer(Me.components)
        Me.TimerClose = New System.Windows.Forms.Timer(Me.components)
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.chkActivateForm = New System.Windows.Forms.CheckBox()
        Me.MenuStripMain.SuspendLayout()
        Me.GroupBoxSetup.SuspendLayout()
        Me.StatusStripMain.SuspendLayout()
        Me.GroupBoxInfo.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStripMain
        '
        Me.MenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ConnectToolStripMenuItem, Me.SendDataToolStripMenuItem})
        Me.MenuStripMain.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        resources.ApplyResources(Me.MenuStripMain, "MenuStripMain")
        Me.MenuStripMain.Name = "MenuStripMain"
        Me.MenuStripMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LanguageToolStripMenuItem, Me.ComPortToolStripMenuItem, Me.ToolStripSeparator1, Me.ExitToolStripMenuItem})
        resources.ApplyResources(Me.FileToolStripMenuItem, "FileToolStripMenuItem")
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        '
        'LanguageToolStripMenuItem
        '
        Me.LanguageToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DanishToolStripMenuItem, Me.EnglishToolStripMenuItem, Me.SystemToolStripMenuItem})
        Me.LanguageToolStripMenuItem.Name = "LanguageToolStripMenuItem"
        resources.ApplyResources(Me.LanguageToolStripMenuItem, "LanguageToolStripMenuItem")
        '
        'DanishToolStripMenuItem
        '
        Me.DanishToolStripMenuItem.Name = "DanishToolStripMenuItem"
        resources.ApplyResources(Me.DanishToolStripMenuItem, "DanishToolStripMenuItem")
        '
        'EnglishToolStripMenuItem
        '
        Me.EnglishToolStripMenuItem.Checked = True
        Me.EnglishToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.EnglishToolStripMenuItem.Name = "EnglishToolStripMenuItem"
        resources.ApplyResources(Me.EnglishToolStripMenuItem, "EnglishToolStripMenuItem")
        '
        'SystemToolStripMenuItem
        '
        Me.SystemToolStripMenuItem.Name = "SystemToolStripMenuItem"
        resources.ApplyResources(Me.SystemToolStripMenuItem, "SystemToolStripMenuItem")
        '
        'ComPortToolStripMenuItem
        '
        Me.ComPortToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ComPortToolStripComboBox, Me.AutomaticComPortDetectionToolStripMenuItem, Me.OpdaterComportListeToolStripMenuItem})
        Me.ComPortToolStripMenuItem.Name = "ComPortToolStripMenuItem"
        resources.ApplyResources(Me.ComPortToolStripMenuItem, "ComPortToolStripMenuItem")
        '
        'ComPortToolStripComboBox
        '
        Me.ComPortToolStripComboBox.Name = "ComPortToolStripComboBox"
        resources.ApplyResources(Me.ComPortToolStripComboBox, "ComPortToolStripComboBox")
        Me.ComPortToolStripComboBox.Sorted = True
        '
        'AutomaticComPortDetectionToolStripMenuItem
        '
        Me.AutomaticComPortDetectionToolStripMenuItem.Checked = True
        Me.AutomaticComPortDetectionToolStripMenuItem.CheckOnClick = True
        Me.AutomaticComPortDetectionToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AutomaticComPortDetectionToolStripMenuItem.Name = "AutomaticComPortDetectionToolStripMenuItem"
        resources.ApplyResources(Me.AutomaticComPortDetectionToolStripMenuItem, "AutomaticComPortDetectionToolStripMenuItem")
        '
        'OpdaterComportListeToolStripMenuItem
        '
        Me.OpdaterComportListeToolStripMenuItem.Name = "OpdaterComportListeToolStripMenuItem"
        resources.ApplyResources(Me.OpdaterComportListeToolStripMenuItem, "OpdaterComportListeToolStripMenuItem")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Padding = New System.Windows.Forms.Padding(0, 1, 0, 0)
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        resources.ApplyResources(Me.ExitToolStripMenuItem, "ExitToolStripMenuItem")
        '
        'ConnectToolStripMenuItem
        '
        resources.ApplyResources(Me.ConnectToolStripMenuItem, "ConnectToolStripMenuItem")
        Me.ConnectToolStripMenuItem.Name = "ConnectToolStripMenuItem"
        '
        'SendDataToolStripMenuItem
        '
        resources.ApplyResources(Me.SendDataToolStripMenuItem, "SendDataToolStripMenuItem")
        Me.SendDataToolStripMenuItem.Name = "SendDataToolStripMenuItem"
        '
        'GroupBoxSetup
        '
        Me.GroupBoxSetup.Controls.Add(Me.txtSpeedLimitTwo)
        Me.GroupBoxSetup.Controls.Add(Me.chkActivateTwo)
        Me.GroupBoxSetup.Controls.Add(Me.lblMinSpeedLimit)
        Me.GroupBoxSetup.Controls.Add(Me.lblMinSpeedLimitTxt)
        Me.GroupBoxSetup.Controls.Add(Me.lblSpeedLimitTwo)
        Me.GroupBoxSetup.Controls.Add(Me.txtSpeedLimitOne)
        Me.GroupBoxSetup.Controls.Add(Me.lblSpeedLimitOne)
        Me.GroupBoxSetup.Controls.Add(Me.chkActivateOne)
        resources.ApplyResources(Me.GroupBoxSetup, "GroupBoxSetup")
        Me.GroupBoxSetup.Name = "GroupBoxSetup"
        Me.GroupBoxSetup.TabStop = False
        '
        'txtSpeedLimitTwo
        '
        resources.ApplyResources(Me.txtSpeedLimitTwo, "txtSpeedLimitTwo")
        Me.txtSpeedLimitTwo.Name = "txtSpeedLimitTwo"
        '
        'chkActivateTwo
        '
        resources.ApplyResources(Me.chkActivateTwo, "chkActivateTwo")
        Me.chkActivateTwo.Name = "chkActivateTwo"
        Me.chkActivateTwo.UseVisualStyleBackColor = True
        '
        'lblMinSpeedLimit
        '
        resources.ApplyResources(Me.lblMinSpeedLimit, "lblMinSpeedLimit")
        Me.lblMinSpeedLimit.Name = "lblMinSpeedLimit"
        '
        'lblMinSpeedLimitTxt
        '
        resources.ApplyResources(Me.lblMinSpeedLimitTxt, "lblMinSpeedLimitTxt")
        Me.lblMinSpeedLimitTxt.Name = "lblMinSpeedLimitTxt"
        '
        'lblSpeedLimitTwo
        '
        resources.ApplyResources(Me.lblSpeedLimitTwo, "lblSpeedLimitTwo")
        Me.lblSpeedLimitTwo.Name = "lblSpeedLimitTwo"
        '
        'txtSpeedLimitOne
        '
        resources.ApplyResources(Me.txtSpeedLimitOne, "txtSpeedLimitOne")
        Me.txtSpeedLimitOne.Name = "txtSpeedLimitOne"
        '
        'lblSpeedLimitOne
        '
        resources.ApplyResources(Me.lblSpeedLimitOne, "lblSpeedLimitOne")
        Me.lblSpeedLimitOne.Name = "lblSpeedLimitOne"
        '
        'chkActivateOne
        '
        resources.ApplyResources(Me.chkActivateOne, "chkActivateOne")
        Me.chkActivateOne.Name = "chkActivateOne"
        Me.chkActivateOne.UseVisualStyleBackColor = True
        '
        'StatusStripMain
        '
        resources.ApplyResources(Me.StatusStripMain, "StatusStripMain")
        Me.StatusStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VersionToolStripStatusLabel, Me.SpaceToolStripStatusLabel, Me.ToolStripProgressBar})
        Me.StatusStripMain.Name = "StatusStripMain"
        Me.StatusStripMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        '
        'VersionToolStripStatusLabel
        '
        Me.VersionToolStripStatusLabel.Name = "VersionToolStripStatusLabel"
        Me.VersionToolStripStatusLabel.Padding = New System.Windows.Forms.Padding(30, 0, 0, 0)
        resources.ApplyResources(Me.VersionToolStripStatusLabel, "VersionToolStripStatusLabel")
        '
        'SpaceToolStripStatusLabel
        '
        Me.SpaceToolStripStatusLabel.Name = "SpaceToolStripStatusLabel"
        resources.ApplyResources(Me.SpaceToolStripStatusLabel, "SpaceToolStripStatusLabel")
        '
        'ToolStripProgressBar
        '
        resources.ApplyResources(Me.ToolStripProgressBar, "ToolStripProgressBar")
        Me.ToolStripProgressBar.Name = "ToolStripProgressBar"
        Me.ToolStripProgressBar.Value = 50
        '
        'lblPartnumberTxt
        '
        resources.ApplyResources(Me.lblPartnumberTxt, "lblPartnumberTxt")
        Me.lblPartnumberTxt.Name = "lblPartnumberTxt"
        '
        'GroupBoxInfo
        '
        Me.GroupBoxInfo.Controls.Add(Me.lblUnits)
        Me.GroupBoxInfo.Controls.Add(Me.chkUnits)
        Me.GroupBoxInfo.Controls.Add(Me.chkPCBVersion)
        Me.GroupBoxInfo.Controls.Add(Me.lblPCBVersion)
        Me.GroupBoxInfo.Controls.Add(Me.lblSoftwareVersionResult)
        Me.GroupBoxInfo.Controls.Add(Me.lblUnitIDResult)
        Me.GroupBoxInfo.Controls.Add(Me.lblPartnumberResult)
        Me.GroupBoxInfo.Controls.Add(Me.lblSoftwareVersionTxt)
        Me.GroupBoxInfo.Controls.Add(Me.lblUnitIDTxt)
        Me.GroupBoxInfo.Controls.Add(Me.lblPartnumberTxt)
        resources.ApplyResources(Me.GroupBoxInfo, "GroupBoxInfo")
        Me.GroupBoxInfo.Name = "GroupBoxInfo"
        Me.GroupBoxInfo.TabStop = False
        '
        'lblUnits
        '
        resources.ApplyResources(Me.lblUnits, "lblUnits")
        Me.lblUnits.Name = "lblUnits"
        '
        'chkUnits
        '
        resources.ApplyResources(Me.chkUnits, "chkUnits")
        Me.chkUnits.Name = "chkUnits"
        Me.chkUnits.UseVisualStyleBackColor = True
        '
        'chkPCBVersion
        '
        resources.ApplyResources(Me.chkPCBVersion, "chkPCBVersion")
        Me.chkPCBVersion.Name = "chkPCBVersion"
        Me.chkPCBVersion.UseVisualStyleBackColor = True
        '
        'lblPCBVersion
        '
        resources.ApplyResources(Me.lblPCBVersion, "lblPCBVersion")
        Me.lblPCBVersion.Name = "lblPCBVersion"
        '
        'lblSoftwareVersionResult
        '
        resources.ApplyResources(Me.lblSoftwareVersionResult, "lblSoftwareVersionResult")
        Me.lblSoftwareVersionResult.Name = "lblSoftwareVersionResult"
        '
        'lblUnitIDResult
        '
        resources.ApplyResources(Me.lblUnitIDResult, "lblUnitIDResult")
        Me.lblUnitIDResult.Name = "lblUnitIDResult"
        '
        'lblPartnumberResult
        '
        resources.ApplyResources(Me.lblPartnumberResult, "lblPartnumberResult")
        Me.lblPartnumberResult.Name = "lblPartnumberResult"
        '
        'lblSoftwareVersionTxt
        '
        resources.ApplyResources(Me.lblSoftwareVersionTxt, "lblSoftwareVersionTxt")
        Me.lblSoftwareVersionTxt.Name = "lblSoftwareVersionTxt"
        '
        'lblUnitIDTxt
        '
        resources.ApplyResources(Me.lblUnitIDTxt, "lblUnitIDTxt")
        Me.lblUnitIDTxt.Name = "lblUnitIDTxt"
        '
        'SerialPort
        '
        Me.SerialPort.ReadBufferSize = 1024
        '
        'TimerRX
        '
        Me.TimerRX.Interval = 1000
        '
        'TimerRXTX
        '
        Me.TimerRXTX.Interval = 1000
        '
        'TimerClose
        '
        Me.TimerClose.Interval = 1000
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'chkActivateForm
        '
        resources.ApplyResources(Me.chkActivateForm, "chkActivateForm")
        Me.ErrorProvider1.SetIconAlignment(Me.chkActivateForm, CType(resources.GetObject("chkActivateForm.IconAlignment"), System.Windows.Forms.ErrorIconAlignment))
        Me.chkActivateForm.Name = "chkActivateForm"
        Me.chkActivateForm.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkActivateForm)
        Me.Controls.Add(Me.GroupBoxInfo)
        Me.Controls.Add(Me.StatusStripMain)
        Me.Controls.Add(Me.GroupBoxSetup)
        Me.Controls.Add(Me.MenuStripMain)
        Me.MainMenuStrip = Me.MenuStripMain
        Me.Name = "frmMain"
        Me.MenuStripMain.ResumeLayout(False)
        Me.MenuStripMain.PerformLayout()
        Me.GroupBoxSetup.ResumeLayout(False)
        Me.GroupBoxSetup.PerformLayout()
        Me.StatusStripMain.ResumeLayout(False)
        Me.StatusStripMain.PerformLayout()
        Me.GroupBoxInfo.ResumeLayout(False)
        Me.GroupBoxInfo.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStripMain As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBoxSetup As System.Windows.Forms.GroupBox
    Friend WithEvents StatusStripMain As System.Windows.Forms.StatusStrip
    Friend WithEvents chkActivateOne As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lblSpeedLimitOne As System.Windows.Forms.Label
    Friend WithEvents lblPartnumberTxt As System.Windows.Forms.Label
    Friend WithEvents txtSpeedLimitOne As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxInfo As System.Windows.Forms.GroupBox
    Friend WithEvents lblPartnumberResult As System.Windows.Forms.Label
    Friend WithEvents lblSoftwareVersionTxt As System.Windows.Forms.Label
    Friend WithEvents lblUnitIDTxt As System.Windows.Forms.Label
    Friend WithEvents lblSoftwareVersionResult As System.Windows.Forms.Label
    Friend WithEvents lblUnitIDResult As System.Windows.Forms.Label
    Friend WithEvents VersionToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ConnectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComPortToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComPortToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SerialPort As System.IO.Ports.SerialPort
    Friend WithEvents TimerRX As System.Windows.Forms.Timer
    Friend WithEvents TimerRXTX As System.Windows.Forms.Timer
    Friend WithEvents AutomaticComPortDetectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LanguageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DanishToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EnglishToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimerClose As System.Windows.Forms.Timer
    Friend WithEvents SpaceToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents OpdaterComportListeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SystemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtSpeedLimitTwo As System.Windows.Forms.TextBox
    Friend WithEvents chkActivateTwo As System.Windows.Forms.CheckBox
    Friend WithEvents lblMinSpeedLimit As System.Windows.Forms.Label
    Friend WithEvents lblMinSpeedLimitTxt As System.Windows.Forms.Label
    Friend WithEvents lblSpeedLimitTwo As System.Windows.Forms.Label
    Friend WithEvents chkPCBVersion As System.Windows.Forms.CheckBox
    Friend WithEvents lblPCBVersion As System.Windows.Forms.Label
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents chkUnits As System.Windows.Forms.CheckBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents chkActivateForm As System.Windows.Forms.CheckBox

End Class

' Windows Forms tool that reads a data block from a unit over a serial port, shows and edits the
' speed limits, unit ID, software version and part number held in it, and writes the edited block
' back. Connect runs openComPort, then TimerRX waits for the unit's reply, then TimerRXTX calls
' rxSub, which stores the bytes in DataReceivedLPS and passes them to rxData for display.
' Speed-limit edits are turned back into divisor bytes in that same array by the Validating
' handler, and txSub sends the whole array after checkForm finds no errors. Port, baud rate,
' language and units are kept under the current user's ECSLII registry key, and changing language
' rebuilds every control.
Imports System
Imports System.Threading
Imports System.Management
Imports System.Globalization
Imports Microsoft
Imports Microsoft.Win32
Imports System.IO.Ports
Imports System.Text.RegularExpressions

Public Class frmMain
    ''' <summary>
    ''' Holds the last block received from the unit (indexes 0 to 150). rxSub fills it, the
    ''' Validating handler and txSub change bytes in it, and txSub writes it back, so it is the one
    ''' record the whole form shares.
    ''' </summary>
    Dim DataReceivedLPS(150) As Byte
    ''' <summary>
    ''' Counts TimerRX ticks without a reply. It resets to 0 on success, on timeout and in
    ''' initScreen.
    ''' </summary>
    Dim ReplyPollCount As Byte
    ''' <summary>
    ''' Lowest accepted speed limit, from minimumSpeedLimit when a block is received.
    ''' </summary>
    Dim MinLimit As Integer
    ''' <summary>
    ''' Culture name set at load, which the System menu item restores.
    ''' </summary>
    Dim sysLanguage
    ''' <summary>
    ''' Error messages gathered by checkForm, separated by line breaks. An empty string means the
    ''' form may be sent.
    ''' </summary>
    Dim strErrorList As String

    Private Sub ExitToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        End
    End Sub

    ''' <summary>
    ''' initReg must run first: it creates the registry key that the later calls open, and it may
    ''' call ChangeLanguage, which applies the stored settings before getComPorts reads the
    ''' detection mode.
    ''' </summary>
    Private Sub frmMain_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        sysLanguage = Thread.CurrentThread.CurrentUICulture.Name
        initReg()
        setLanguageCheck()
        getComPorts()
        initScreen()
    End Sub

    ''' <summary>
    ''' Clears the result labels and the poll counter. ChangeLanguage also calls it, because the
    ''' rebuilt controls come back with their designer text.
    ''' </summary>
    Sub initScreen()
        VersionToolStripStatusLabel.Text = "Version 2.71 - Build 22092014"
        lblPartnumberResult.Text = ""
        lblUnitIDResult.Text = ""
        lblSoftwareVersionResult.Text = ""
        lblMinSpeedLimit.Text = ""
        ToolStripProgressBar.Value = 0
        ReplyPollCount = 0
    End Sub

    ''' <summary>
    ''' Takes whatever the port holds in a single Read and accepts it only when exactly 125 bytes
    ''' arrived. Any other count is discarded with an error. The port is closed on both paths.
    ''' </summary>
    Sub rxSub()
        Dim ReceiveBuffer(150) As Byte
        Dim BytesAvailable As Integer
        Dim BytesRead, i As Integer
        Dim strCulture As String

        If SerialPort.BytesToRead > 0 Then
            BytesAvailable = SerialPort.BytesToRead
        Else
            Exit Sub
        End If

        BytesRead = SerialPort.Read(ReceiveBuffer, 0, BytesAvailable)

        ' The copy goes into the shared buffer before the port closes and rxData decodes it.
        If BytesRead = 125 Then
            For i = 0 To BytesRead
                DataReceivedLPS(i) = ReceiveBuffer(i)
            Next
            SerialPort.Close()
            rxData()
        Else
            SerialPort.DiscardInBuffer()
            SerialPort.Close()
            strCulture = Thread.CurrentThread.CurrentUICulture.Name
            If strCulture = "da" Then
                MsgBox("Fejl i modtaget data. Modtagne data har ikke korrekt længde", MsgBoxStyle.Critical, "Fejl")
            ElseIf strCulture = "da-DK" Then
                MsgBox("Fejl i modtaget data. Modtagne data har ikke korrekt længde", MsgBoxStyle.Critical, "Fejl")
            Else
                MsgBox("Data receive error. Data set is not correct length", MsgBoxStyle.Critical, "Error")
            End If

            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Brings the activation bits of the stored block in line with the check boxes, then opens the
    ''' port and sends the block. TimerClose closes the port once the output has drained.
    ''' </summary>
    Sub txSub()
        Dim strValue, ActivationBit As String

        'Activation SpeedLimitOne, bit 4 i Byte 34
        strValue = DataReceivedLPS(34)
        ' Extracts bit 4 of byte 34 as 0 or 1. For example, byte &H15 gives 1.
        ActivationBit = (DataReceivedLPS(34) And &H10) >> 4

        ' The bit is flipped only when it differs from the check box. For example, byte &H05 with
        ' the box checked becomes &H05 Xor &H10 = &H15, and other bits are left alone.
        If (ActivationBit = 0 And chkActivateOne.Checked) Or (ActivationBit = 1 And chkActivateOne.Checked = False) Then
            'Bit 4 i byte 34
            DataReceivedLPS(34) = (strValue Xor &H10)
        End If

        ' The second limit, bit 6 of byte 88, exists only when the PCB version box is checked.
        If chkPCBVersion.Checked Then
            'Activation SpeedLimitTwo, bit 6 i Byte 88
            strValue = DataReceivedLPS(88)
            ActivationBit = (DataReceivedLPS(88) And &H40) >> 6

            If (ActivationBit = 0 And chkActivateTwo.Checked) Or (ActivationBit = 1 And chkActivateTwo.Checked = False) Then
                'Bit 6 i byte 88
                DataReceivedLPS(88) = (strValue Xor &H40)
            End If
        End If

        Try
            SerialPort.Open()
        Catch ex As Exception
            Dim strCulture As String = Thread.CurrentThread.CurrentUICulture.Name
            If strCulture = "da-DK" Or strCulture = "da" Then
                MsgBox("Kan ikke åbne comport", MsgBoxStyle.Critical, "Fejl")
            Else
                MsgBox("Cannot open comport", MsgBoxStyle.Critical, "Error")
            End If
            Exit Sub
        End Try
        ' Sends all DataReceivedLPS.Length elements of the array, including the divisor bytes set
        ' by the Validating handler.
        SerialPort.Write(DataReceivedLPS, 0, DataReceivedLPS.Length)
        TimerClose.Enabled = True
    End Sub

    ''' <summary>
    ''' Decodes the received block into the form: activation check boxes, the two speed limits, unit
    ''' ID, software version, part number and minimum limit. It then enables the second-limit
    ''' controls and Send as the values allow.
    ''' </summary>
    Sub rxData()
        Dim CANWordHigh, CANUnitPartNumberFour, CANDivisorTwoLow As String
        Dim CANWordLow, CANDivisorTwoHigh, CANUnitIDSWVer As String
        Dim CANUnitPartNumberOne, CANUnitPartNumberTwo, CANUnitPartNumberThree As String
        Dim CANspeedlimitActivationOne, CANspeedlimitActivationTwo As String
        Dim CANDivisorOneLow, CANDivisorOneHigh As String
        Dim CANOEMCode As String

        CANWordLow = DataReceivedLPS(0).ToString("x2")
        CANWordHigh = DataReceivedLPS(1).ToString("x2")
        CANUnitIDSWVer = DataReceivedLPS(19)
        CANUnitPartNumberOne = DataReceivedLPS(29).ToString("x1")
        CANUnitPartNumberTwo = DataReceivedLPS(30).ToString("x1")
        CANUnitPartNumberThree = DataReceivedLPS(31).ToString("x1")
        CANUnitPartNumberFour = DataReceivedLPS(63).ToString("x1")
        CANOEMCode = DataReceivedLPS(95)
        CANDivisorOneLow = DataReceivedLPS(32).ToString("x2")
        CANDivisorOneHigh = DataReceivedLPS(33).ToString("x2")
        CANspeedlimitActivationOne = DataReceivedLPS(34)
        CANspeedlimitActivationTwo = DataReceivedLPS(88)
        CANDivisorTwoLow = DataReceivedLPS(110).ToString("x2")
        CANDivisorTwoHigh = DataReceivedLPS(111).ToString("x2")

        'Calculate and represent speedlimit
        'Activation SpeedLimitOne, bit 4 i Byte 34
        If (CANspeedlimitActivationOne And &H10) >> 4 = "1" Then
            chkActivateOne.Checked = True
        Else
            chkActivateOne.Checked = False
        End If

        If chkPCBVersion.Checked Then
            'Activation SpeedLimitTwo, bit 6 i Byte 88
            If (CANspeedlimitActivationTwo And &H40) >> 6 = "1" Then
                chkActivateTwo.Checked = True
            Else
                chkActivateTwo.Checked = False
            End If
        End If

        'Speedlimit Calculation
        Dim WordHex, DivisorOneHex, DivisorTwoHex As String
        ' The word is byte 1 followed by byte 0, each as two hex digits. Bytes &H10 and &H27 give
        ' "2710", which is 10000.
        WordHex = CANWordHigh & CANWordLow
        DivisorOneHex = CANDivisorOneHigh & CANDivisorOneLow
        DivisorTwoHex = CANDivisorTwoHigh & CANDivisorTwoLow

        ' A zero divisor shows 0 instead of dividing by zero.
        If DivisorOneHex = "0000" Then
            txtSpeedLimitOne.Text = "0"
        Else
            ' Limit = Int(word / divisor * 50). Word 10000 with divisor &H03E8 (1000) gives 500.
            txtSpeedLimitOne.Text = Int(CInt("&H" & WordHex) / CInt("&H" & DivisorOneHex) * 50)
        End If

        If chkPCBVersion.Checked Then
            If DivisorTwoHex = "0000" Then
                txtSpeedLimitTwo.Text = "0"
            Else
                txtSpeedLimitTwo.Text = Int(CInt("&H" & WordHex) / CInt("&H" & DivisorTwoHex) * 50)
            End If
        End If

        'Change units, default mode is Metrics
        If chkUnits.Checked Then
            ' Converts the km/h values to mph. For example, 80 becomes Math.Round(49.712) = 50.
            txtSpeedLimitOne.Text = Math.Round(txtSpeedLimitOne.Text * 0.6214)
            txtSpeedLimitTwo.Text = Math.Round(txtSpeedLimitTwo.Text * 0.6214)
        End If

        ' Byte 19 holds the unit ID in its high nibble and the software version in its low nibble.
        ' For example, &H35 gives unit 3, version 5.
        lblUnitIDResult.Text = (CANUnitIDSWVer And &HF0) >> 4
        lblSoftwareVersionResult.Text = CANUnitIDSWVer And &HF

        'Combine byte 29-31 and 63 into the part number
        Dim TempPartnumber As String
        ' Each byte is written with at least one hex digit, and the digits are joined and read as
        ' one hex number. Bytes 0, 0, 1, 2 give "&H0012" = 18.
        TempPartnumber = CInt("&H" & CANUnitPartNumberOne & CANUnitPartNumberTwo & CANUnitPartNumberThree & CANUnitPartNumberFour)


        ' Pads to four digits, so 18 becomes "0018". Longer results are left as they are.
        If TempPartnumber.Length = 1 Then
            TempPartnumber = "000" & TempPartnumber
        End If
        If TempPartnumber.Length = 2 Then
            TempPartnumber = "00" & TempPartnumber
        End If
        If TempPartnumber.Length = 3 Then
            TempPartnumber = "0" & TempPartnumber
        End If

        ' The decimal value of byte 95 is placed in front of the padded number.
        lblPartnumberResult.Text = CANOEMCode & TempPartnumber

        ' The second limit becomes editable only when the board has it and limit one is active.
        If chkPCBVersion.Checked = True And chkActivateOne.Checked = True Then
            lblSpeedLimitTwo.Enabled = True
            chkActivateTwo.Enabled = True

            If chkActivateTwo.Checked = True Then
                txtSpeedLimitTwo.Enabled = True
            End If
        End If

        MinLimit = minimumSpeedLimit()
        ' The text is compared as a number. Send stays disabled until limit one reaches the
        ' minimum.
        If txtSpeedLimitOne.Text >= MinLimit Then
            SendDataToolStripMenuItem.Enabled = True
        End If

        lblMinSpeedLimit.Text = MinLimit
    End Sub

    ''' <summary>
    ''' Clears the check boxes, limits and error marks before a new read, so no values from an
    ''' earlier unit remain.
    ''' </summary>
    Private Sub ConnectToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ConnectToolStripMenuItem.Click
        chkActivateOne.Checked = False
        chkActivateTwo.CheckState = CheckState.Unchecked
        txtSpeedLimitOne.Text = "0"
        txtSpeedLimitTwo.Text = "0"
        ErrorProvider1.SetError(txtSpeedLimitOne, "")
        ErrorProvider1.SetError(txtSpeedLimitTwo, "")
        openComPort()
    End Sub

    ''' <summary>
    ''' Chooses the port name, opens the port at the stored baud rate and sends "UNGO". TimerRX then
    ''' waits for the reply.
    ''' </summary>
    Private Sub openComPort()
        Dim ComDetect, ComPort, Settings As String
        Dim RegKey As Microsoft.Win32.RegistryKey

        ComDetect = ComPortToolStripComboBox.SelectedItem

        ' This key is opened read-only and assumed to exist, which initReg ensures at load.
        RegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\LP\ECSLII", False)

        Settings = RegKey.GetValue("Settings")

        ComPort = ""
        If AutomaticComPortDetectionToolStripMenuItem.CheckState = CheckState.Checked Then
            Dim match As Match
            ' Takes the text inside parentheses from the selected device name. For example, "USB
            ' Serial Port (COM3)" gives "COM3". If there are several matches, the last one wins.
            For Each match In Regex.Matches(If(ComDetect, ""), "\((.*?)\)")
                ' Retreive only inside of brackets by Groups(1).
                ComPort = match.Groups(1).Value
            Next
            If ComPort = "" Then
                Dim strCulture As String

                strCulture = Thread.CurrentThread.CurrentUICulture.Name
                If strCulture = "da" Then
                    MsgBox("Kan ikke finde Comport", MsgBoxStyle.Critical, "Advarsel")
                ElseIf strCulture = "da-DK" Then
                    MsgBox("Kan ikke finde Comport", MsgBoxStyle.Critical, "Advarsel")
                Else
                    MsgBox("Comport detection error", MsgBoxStyle.Critical, "WARNING")
                End If

                ' Falls back to COM1 after warning that no port name could be found.
                ComPort = "COM1"
            End If
        Else
            ComPort = ComPortToolStripComboBox.SelectedItem
        End If

        Try
            ' The stored "Settings" value is used as the baud rate. TimerRX writes it back once
            ' the unit replies.
            SerialPort.BaudRate = Settings
            SerialPort.PortName = ComPort
            SerialPort.Open()
            SerialPort.WriteLine("UNGO")
        Catch ex As Exception
            Dim strCulture As String
            strCulture = Thread.CurrentThread.CurrentUICulture.Name
            If strCulture = "da" Then
                MsgBox("Kan ikke åbne comport", MsgBoxStyle.Critical, "Fejl")
            ElseIf strCulture = "da-DK" Then
                MsgBox("Kan ikke åbne comport", MsgBoxStyle.Critical, "Fejl")
            Else
                MsgBox("Cannot open comport", MsgBoxStyle.Critical, "Error")
            End If

            SerialPort.Close()
            Exit Sub
        End Try

        ' The progress bar is at 33 while waiting for the unit. TimerRX moves it to 66 and
        ' TimerRXTX to 100.
        ToolStripProgressBar.Visible = True
        ToolStripProgressBar.Value = 33
        TimerRX.Enabled = True

    End Sub

    ''' <summary>
    ''' Polls for the unit's "lppp" reply. On the fifth tick without it, the handler gives up, warns
    ''' and closes the port. On the reply, it stores the baud rate, sends "RX" and starts TimerRXTX
    ''' to collect the block.
    ''' </summary>
    Private Sub TimerRX_Tick(sender As System.Object, e As System.EventArgs) Handles TimerRX.Tick
        Dim RegKey As Microsoft.Win32.RegistryKey
        Dim strBaudRate, strCulture As String
        Dim ReadData As String


        RegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\LP\ECSLII", True)

        ReplyPollCount += 1
        ' Ticks 1 to 4 poll. The fifth ends the attempt.
        If ReplyPollCount = 5 Then
            TimerRX.Enabled = False
            strCulture = Thread.CurrentThread.CurrentUICulture.Name
            If strCulture = "da" Then
                MsgBox("Kan ikke etablere forbindelse til enheden. Kontroller venligst forbindelsen til enheden og Software version 7.6 eller højere.", MsgBoxStyle.Exclamation, "Advarsel")
            ElseIf strCulture = "da-DK" Then
                MsgBox("Kan ikke etablere forbindelse til enheden. Kontroller venligst forbindelsen til enheden og Software version 7.6 eller højere.", MsgBoxStyle.Exclamation, "Advarsel")
            Else
                MsgBox("Can not establish connection to the unit. Please check the connection to the unit and Software version 7.6 or higher.", MsgBoxStyle.Exclamation, "Warning")
            End If
            ReplyPollCount = 0
            ToolStripProgressBar.Value = 0
            ToolStripProgressBar.Visible = False
            SerialPort.Close()
        Else
            ' Mono's ReadExisting waits for data when none is buffered, so it is only called when
            ' some is.
            If SerialPort.BytesToRead > 0 Then ReadData = SerialPort.ReadExisting

            ' Needs the whole buffered text to equal "lppp". If it arrives in pieces or with extra
            ' bytes, it does not match, and the next tick reads new data.
            If ReadData = "lppp" Then
                strBaudRate = SerialPort.BaudRate
                ' Saves the rate that just worked. getDefaultSettings reads it back to set the PCB
                ' version box.
                RegKey.SetValue("Settings", strBaudRate)
                TimerRX.Enabled = False
                ReplyPollCount = 0
                SerialPort.WriteLine("RX")
                ToolStripProgressBar.Value = 66
                ' TimerRXTX fires once and calls rxSub, which gives the unit time to send the
                ' block.
                TimerRXTX.Enabled = True
            End If
        End If
        RegKey.Close()
    End Sub

    Private Sub TimerRXTX_Tick(sender As System.Object, e As System.EventArgs) Handles TimerRXTX.Tick
        TimerRXTX.Enabled = False
        rxSub()
        ToolStripProgressBar.Value = 100
        ToolStripProgressBar.Visible = False
    End Sub

    ''' <summary>
    ''' Automatic mode lists WMI devices whose name contains "COM" and selects the last one
    ''' containing "USB"; only that match enables Connect. Manual mode lists GetPortNames and
    ''' preselects the stored "Com" value.
    ''' </summary>
    Sub getComPorts()
        Dim x As Integer
        Dim RegKey As Microsoft.Win32.RegistryKey

        ComPortToolStripComboBox.Items.Clear()

        If AutomaticComPortDetectionToolStripMenuItem.CheckState = CheckState.Checked Then
            x = 0
            Try
                Dim searcher As New ManagementObjectSearcher("SELECT * FROM Win32_PnPEntity")

                For Each queryObj As ManagementObject In searcher.Get()
                    ' The inner Try skips devices whose Name cannot be tested, without stopping
                    ' the loop.
                    Try
                        If queryObj("Name").Contains("COM") Then
                            ComPortToolStripComboBox.Items.Add(queryObj("Name"))
                            x += 1
                        End If
                    Catch e As Exception
                    End Try
                Next

                ' With no COM devices, the method returns before selecting anything, so Connect
                ' stays disabled.
                If x = 0 Then
                    Dim strCulture As String

                    strCulture = Thread.CurrentThread.CurrentUICulture.Name
                    If strCulture = "da" Then
                        MsgBox("Der er ikke fundet nogle COM porte.", MsgBoxStyle.Exclamation, "Advarsel")
                        Exit Sub
                    ElseIf strCulture = "da-DK" Then
                        MsgBox("Der er ikke fundet nogle COM porte.", MsgBoxStyle.Exclamation, "Advarsel")
                        Exit Sub
                    Else
                        MsgBox("No COM port found.", MsgBoxStyle.Exclamation, "Warning")
                        Exit Sub
                    End If
                End If
            Catch e As ManagementException
                MsgBox("An error occurred while querying for WMI data: " & e.Message, MsgBoxStyle.Critical, "Error")
            End Try

            ' Every USB entry overwrites the selection, so the last one in the list is chosen.
            For x = 0 To ComPortToolStripComboBox.Items.Count - 1
                If ComPortToolStripComboBox.Items(x).contains("USB") Then
                    ComPortToolStripComboBox.SelectedItem = ComPortToolStripComboBox.Items(x)
                    ConnectToolStripMenuItem.Enabled = True
                End If
            Next

            ' An empty selection counts as no USB match. The first entry is then selected, but
            ' Connect is not enabled.
            If ComPortToolStripComboBox.SelectedItem = ("") Then
                Dim strCulture As String

                strCulture = Thread.CurrentThread.CurrentUICulture.Name
                If strCulture = "da" Then
                    MsgBox("Der er ikke fundet nogle USB COM porte.", MsgBoxStyle.Exclamation, "Advarsel")
                ElseIf strCulture = "da-DK" Then
                    MsgBox("Der er ikke fundet nogle USB COM porte.", MsgBoxStyle.Exclamation, "Advarsel")
                Else
                    MsgBox("No USB COM port found.", MsgBoxStyle.Exclamation, "Warning")
                End If

                ComPortToolStripComboBox.SelectedIndex = 0
            End If
        Else
            RegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\LP\ECSLII", False)

            For Each sp As String In System.IO.Ports.SerialPort.GetPortNames()
                ComPortToolStripComboBox.Items.Add(sp)
            Next
            ' Preselects the port saved by the LostFocus handler. If that port is no longer
            ' listed, nothing is selected and the next line picks the first entry.
            ComPortToolStripComboBox.SelectedItem = RegKey.GetValue("Com")
            If ComPortToolStripComboBox.Items.Count > 0 AndAlso ComPortToolStripComboBox.SelectedItem = ("") Then
                ComPortToolStripComboBox.SelectedIndex = 0
            End If
            ' In manual mode Connect is always enabled, even with an empty list.
            ConnectToolStripMenuItem.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Ensures the LP and ECSLII registry keys exist and seeds defaults on first run. It then
    ''' applies the stored language, or the system settings, and fills in "Units" when it is
    ''' missing.
    ''' </summary>
    Sub initReg()
        Dim ProbeValue As String
        Dim RegKey As Microsoft.Win32.RegistryKey

        RegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\LP", False)

        ' OpenSubKey returns Nothing for a missing key, so GetValue throws, and the Catch creates
        ' the key.
        Try
            ProbeValue = RegKey.GetValue("Dummy", Nothing)

        Catch e As Exception
            RegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software", True)
            RegKey.CreateSubKey("LP")
        End Try

        Dim Language

        RegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\LP\ECSLII", True)
        Try
            ' Same probe for ECSLII. Reaching the Catch means a first run, so every default value
            ' is written there.
            ProbeValue = RegKey.GetValue("Company", "Nordvik / Halberg A/S")

        Catch e As Exception
            RegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\LP", True)
            RegKey.CreateSubKey("ECSLII")
            RegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\LP\ECSLII", True)
            RegKey.SetValue("Company", "Nordvik · Halberg A/S")
            RegKey.SetValue("Com", "COM1")
            RegKey.SetValue("AutComDect", "1")
            RegKey.SetValue("Settings", "9600")
            RegKey.SetValue("Language", "English")
            RegKey.SetValue("Units", "Metric")
        End Try

        ' Language values other than these three apply nothing here, and the thread keeps its
        ' culture.
        Language = RegKey.GetValue("Language")
        If Language = "Danish" Then
            ChangeLanguage("da-DK")
        ElseIf Language = "English" Then
            ChangeLanguage("en-US")
        ElseIf Language = "System" Then
            getDefaultSettings()
            SystemToolStripMenuItem.Checked = True
        End If

        RegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\LP\ECSLII", True)
        ' A missing value compares equal to "" in Visual Basic, so an absent entry is filled with
        ' "Metric".
        If RegKey.GetValue("Units") = "" Then
            RegKey.SetValue("Units", "Metric")
        End If

        RegKey.Close()
    End Sub

    ''' <summary>
    ''' Saves the detection mode as "0" or "1" and rebuilds the port list. Connect is disabled
    ''' first, and getComPorts enables it again only when it finds a usable port.
    ''' </summary>
    Private Sub AutomaticComPortDetectionToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AutomaticComPortDetectionToolStripMenuItem.Click
        Dim RegKey As Microsoft.Win32.RegistryKey

        RegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\LP\ECSLII", True)

        If AutomaticComPortDetectionToolStripMenuItem.CheckState = CheckState.Unchecked Then
            RegKey.SetValue("AutComDect", "0")
        End If

        If AutomaticComPortDetectionToolStripMenuItem.CheckState = CheckState.Checked Then
            RegKey.SetValue("AutComDect", "1")
        End If

        ConnectToolStripMenuItem.Enabled = False

        getComPorts()
    End Sub

    ''' <summary>
    ''' Only manual mode saves the chosen port. In automatic mode the list is rebuilt from detection
    ''' each time.
    ''' </summary>
    Private Sub ComPortToolStripComboBox_LostFocus(sender As System.Object, e As System.EventArgs) Handles ComPortToolStripComboBox.LostFocus
        Dim RegKey As Microsoft.Win32.RegistryKey
        Dim strComPort As String

        If AutomaticComPortDetectionToolStripMenuItem.CheckState = CheckState.Checked Then
            Exit Sub
        End If

        strComPort = ComPortToolStripComboBox.SelectedItem
        RegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\LP\ECSLII", True)

        If strComPort IsNot Nothing Then RegKey.SetValue("Com", strComPort)
    End Sub

    ''' <summary>
    ''' Sends only when checkForm collects no error messages. Otherwise it lists them in one message
    ''' box.
    ''' </summary>
    Private Sub SendDataToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SendDataToolStripMenuItem.Click
        Dim strTitel As String = ""
        Dim strCulture As String = Thread.CurrentThread.CurrentUICulture.Name
        If strCulture = "da-DK" Then
            strTitel = "Ret venligst følgende fejl"
        Else
            strTitel = "Please correct input error(s)"
        End If

        Call checkForm()

        If strErrorList = "" Then
            txSub()
        Else
            System.Windows.Forms.MessageBox.Show(strErrorList, strTitel, _
            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Polls until the output buffer is empty, then closes the port and disables Send until the
    ''' next read. It also locks the second-limit controls on boards that have them.
    ''' </summary>
    Private Sub TimerClose_Tick(sender As System.Object, e As System.EventArgs) Handles TimerClose.Tick
        If SerialPort.BytesToWrite = 0 Then
            TimerClose.Enabled = False
            SerialPort.Close()
            SendDataToolStripMenuItem.Enabled = False

            If chkPCBVersion.Checked Then
                lblSpeedLimitTwo.Enabled = False
                chkActivateTwo.Enabled = False
                txtSpeedLimitTwo.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' ChangeLanguage rebuilds the controls, so the port list must be filled again.
    ''' </summary>
    Private Sub DanishToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DanishToolStripMenuItem.Click
        ChangeLanguage("da-DK")
        getComPorts()
    End Sub

    Private Sub EnglishToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EnglishToolStripMenuItem.Click
        ChangeLanguage("en-US")
        getComPorts()
    End Sub

    ''' <summary>
    ''' ChangeLanguage's own setLanguageCheck runs while the rebuilt System item is unchecked and
    ''' stores English or Danish. Checking System afterwards and calling setLanguageCheck again
    ''' stores "System".
    ''' </summary>
    Private Sub SystemToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SystemToolStripMenuItem.Click
        ChangeLanguage(sysLanguage)
        getComPorts()
        SystemToolStripMenuItem.Checked = True
        setLanguageCheck()
    End Sub

    ''' <summary>
    ''' Sets both cultures, then disposes and recreates every control so InitializeComponent loads
    ''' the resources for the new culture. The form-level fields, including the received block,
    ''' survive the rebuild.
    ''' </summary>
    Private Sub ChangeLanguage(ByVal lang As String)
        With Thread.CurrentThread
            .CurrentUICulture = New CultureInfo(lang)
            .CurrentCulture = New CultureInfo(lang)
        End With
        ' The collection is copied first because disposing a control removes it from Me.Controls
        ' during the loop.
        For Each c As Control In New ArrayList(Me.Controls)
            c.Dispose()
        Next
        components.Dispose()
        Me.Controls.Clear()
        InitializeComponent()
        setLanguageCheck()
        initScreen()
        ' The rebuilt check boxes start at their designer state, so the stored settings are
        ' applied again.
        getDefaultSettings()
    End Sub

    ''' <summary>
    ''' Copies the registry settings onto the menu and check boxes, with defaults for missing
    ''' values.
    ''' </summary>
    Sub getDefaultSettings()
        Dim RegKey As Microsoft.Win32.RegistryKey
        Dim RegAutComPort, RegKeyBaudrate

        RegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\LP\ECSLII", False)

        'Read the registry settings, using defaults where they are missing
        RegAutComPort = RegKey.GetValue("AutComDect", "1")

        If RegAutComPort = "0" Then
            AutomaticComPortDetectionToolStripMenuItem.CheckState = CheckState.Unchecked
        Else
            AutomaticComPortDetectionToolStripMenuItem.CheckState = CheckState.Checked
        End If

        RegKeyBaudrate = RegKey.GetValue("Settings", "9600")

        ' The stored baud rate doubles as the board type: 9600 checks the PCB version box and any
        ' other rate clears it.
        If RegKeyBaudrate = "9600" Then
            chkPCBVersion.Checked = True
        Else
            chkPCBVersion.Checked = False
        End If

        ' Only "Imperial" selects mph. Any other value, including "Metrics", means metric.
        chkUnits.Checked = (RegKey.GetValue("Units", "Metric") = "Imperial")

        RegKey.Close()
    End Sub

    ''' <summary>
    ''' Ticks the language menu item that matches the current state and stores that choice under
    ''' "Language".
    ''' </summary>
    Private Sub setLanguageCheck()
        Dim RegKey As Microsoft.Win32.RegistryKey
        Dim strCulture As String

        RegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\LP\ECSLII", True)

        ' A checked System item takes priority, and the current culture is not examined.
        If SystemToolStripMenuItem.Checked = True Then
            EnglishToolStripMenuItem.Checked = False
            DanishToolStripMenuItem.Checked = False
            SystemToolStripMenuItem.Checked = True
            RegKey.SetValue("Language", "System")
            Exit Sub
        End If

        strCulture = Thread.CurrentThread.CurrentUICulture.Name

        If strCulture = "en-US" Then
            EnglishToolStripMenuItem.Checked = True
            DanishToolStripMenuItem.Checked = False
            SystemToolStripMenuItem.Checked = False
            RegKey.SetValue("Language", "English")
        End If

        ' Cultures other than en-US, da and da-DK change neither the menu nor the registry.
        If strCulture = "da-DK" Or strCulture = "da" Then
            EnglishToolStripMenuItem.Checked = False
            DanishToolStripMenuItem.Checked = True
            SystemToolStripMenuItem.Checked = False
            RegKey.SetValue("Language", "Danish")
        End If
    End Sub

    Private Sub OpdaterComportListeToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OpdaterComportListeToolStripMenuItem.Click
        getComPorts()
    End Sub

    ''' <summary>
    ''' Serves both limit boxes, so the whole value is selected when either one gets focus.
    ''' </summary>
    Private Sub txtSpeedLimitOne_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSpeedLimitOne.GotFocus, txtSpeedLimitTwo.GotFocus
        sender.SelectAll()
    End Sub

    Private Sub txtSpeedLimitOne_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSpeedLimitOne.KeyPress, txtSpeedLimitTwo.KeyPress
        ' Only digits and control characters such as Backspace reach the box.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Serves both limit boxes. It turns the entered limit into the two divisor bytes of the
    ''' matching slot in DataReceivedLPS, then refreshes the error marks.
    ''' </summary>
    Private Sub txtSpeedLimitOne_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSpeedLimitOne.Validating, txtSpeedLimitTwo.Validating
        Dim CANWordHigh, CANWordLow As String
        Dim SpeedLimit As Integer
        Dim Divisor As Long
        Dim DivisorHex As String

        ' An inactive limit is forced to 0 before the checks below.
        If chkActivateOne.Checked = False Then
            txtSpeedLimitOne.Text = "0"
        End If

        If chkActivateTwo.Checked = False Then
            txtSpeedLimitTwo.Text = "0"
        End If

        ' With no first limit, the second cannot stay active, and divisor one is cleared to 0.
        If (txtSpeedLimitOne.Text = "") Or (txtSpeedLimitOne.Text = "0") Then
            chkActivateTwo.Checked = False
            DataReceivedLPS(32) = "0"
            DataReceivedLPS(33) = "0"
            Exit Sub
        Else
            ' A zero second limit clears bytes 110 and 111. Only a validation of box two stops
            ' here, and box one still computes its own divisor.
            If (txtSpeedLimitTwo.Text = "") Or (txtSpeedLimitTwo.Text = "0") Then
                DataReceivedLPS(110) = "0"
                DataReceivedLPS(111) = "0"
                If (sender Is txtSpeedLimitTwo) Then
                    Exit Sub
                End If
            End If
        End If

        ' The word is byte 1 then byte 0, the same one rxData divides.
        CANWordHigh = DataReceivedLPS(1).ToString("x2")
        CANWordLow = DataReceivedLPS(0).ToString("x2")

        If chkUnits.Checked = True Then
            ' An mph entry is converted to km/h, since the divisor is stored for km/h. For
            ' example, 50 gives 80.45, which the Integer assignment rounds to 80.
            SpeedLimit = Val(sender.Text) * 1.609
        Else
            SpeedLimit = Val(sender.Text)
        End If

        'Divisor for the entered limit
        Divisor = Int(CInt("&H" & (CANWordHigh & CANWordLow)) / (SpeedLimit / 50))
        ' Reverses rxData's formula: divisor = Int(word / (limit / 50)). Word 10000 with limit 500
        ' gives 1000, which is "03e8" here.
        DivisorHex = Divisor.ToString("x4")
        If sender Is txtSpeedLimitOne Then
            ' The high two hex digits go to the higher byte. "03e8" stores 3 in byte 33 and &HE8
            ' in byte 32.
            DataReceivedLPS(33) = CInt("&H" & DivisorHex.Substring(0, 2))
            DataReceivedLPS(32) = CInt("&H" & DivisorHex.Substring(2, 2))
        End If

        If sender Is txtSpeedLimitTwo Then
            DataReceivedLPS(111) = CInt("&H" & DivisorHex.Substring(0, 2))
            DataReceivedLPS(110) = CInt("&H" & DivisorHex.Substring(2, 2))
        End If

        CheckLimitOnExit(sender)

    End Sub

    ''' <summary>
    ''' Sets or clears the ErrorProvider messages for both boxes, and checkForm later reads them
    ''' back. Limit one must be at least MinimumLimit and not below limit two. Limit two may be 0,
    ''' which is never flagged.
    ''' </summary>
    Sub CheckLimitOnExit(sender)
        Dim MinimumLimit As Integer
        Dim strTooLow, strTooHigh, strCulture As String

        strTooLow = ""
        strTooHigh = ""

        ' Nothing is checked while the form itself holds focus.
        If Me.Focused Then
            Exit Sub
        End If

        MinimumLimit = minimumSpeedLimit()


        strCulture = Thread.CurrentThread.CurrentUICulture.Name
        If strCulture = "da-DK" Then
            strTooLow = "Den indtastede værdi er for lille"
        Else
            strTooLow = "The entered value er is too low"
        End If

        If strCulture = "da-DK" Then
            strTooHigh = "Den indtastede værdi er for stor"
        Else
            strTooHigh = "The entered value er is too high"
        End If

        ' Limit one is too low if it is under the minimum or under limit two. With a minimum of
        ' 10, the value 8 is marked, and so is 60 when limit two is 80.
        If (Val(txtSpeedLimitOne.Text) < MinimumLimit) Or (Val(txtSpeedLimitOne.Text) < Val(txtSpeedLimitTwo.Text)) Then
            ErrorProvider1.SetError(txtSpeedLimitOne, strTooLow)
        Else
            ErrorProvider1.SetError(txtSpeedLimitOne, "")
        End If

        ' Limit two is marked when it is under the minimum, above limit one or empty, except for
        ' an exact "0". "Too high" is chosen when it exceeds limit one.
        If ((Val(txtSpeedLimitTwo.Text) < MinimumLimit) Or (Val(txtSpeedLimitTwo.Text) > (Val(txtSpeedLimitOne.Text))) Or (txtSpeedLimitTwo.Text = "")) And (Not txtSpeedLimitTwo.Text = "0") Then
            If Val(txtSpeedLimitTwo.Text) > Val(txtSpeedLimitOne.Text) Then
                ErrorProvider1.SetError(txtSpeedLimitTwo, strTooHigh)
            Else
                ErrorProvider1.SetError(txtSpeedLimitTwo, strTooLow)
            End If
        Else
            ErrorProvider1.SetError(txtSpeedLimitTwo, "")
        End If
    End Sub


    ''' <summary>
    ''' The lowest limit the unit takes, from the word in bytes 1 and 0.
    ''' </summary>
    Function minimumSpeedLimit() As Integer
        Dim WordHex As String = ""
        Dim RangeRatio As Integer

        WordHex = DataReceivedLPS(1).ToString("x2") & DataReceivedLPS(0).ToString("x2")
        ' A zero word, as before any read, gives 0 instead of dividing by zero.
        If WordHex = "0000" Then Exit Function
        ' With word 10000, 65535 / 10000 = 6.55, which the Integer assignment rounds to 7.
        ' The minimum is Int(50 / 7) + 3 = 10.
        RangeRatio = 65535 / CInt("&H" & WordHex)
        ' Word &HFFFF gives a ratio of 1, so the minimum is Int(50 / 1) + 3 = 53.
        minimumSpeedLimit = Int(50 / RangeRatio) + 3
    End Function

    ''' <summary>
    ''' Rebuilds strErrorList from the ErrorProvider messages on the controls inside every group box
    ''' on the form. Each distinct message appears only once.
    ''' </summary>
    Private Sub checkForm()

        Dim c As Control
        Dim uc As Control

        strErrorList = ""

        'Validate all controls in usercontrol groupbox.
        For Each c In Me.Controls
            If TypeOf c Is GroupBox Then
                ' A copy: Mono's ErrorProvider adds a control to the group on a control's first
                ' GetError, which would otherwise extend this loop without end.
                For Each uc In New ArrayList(c.Controls)
                    If ErrorProvider1.GetError(uc).Length > 0 Then
                        If Not strErrorList.Contains(ErrorProvider1.GetError(uc)) Then strErrorList &= ErrorProvider1.GetError(uc) & vbLf & vbCr
                    End If
                Next
            End If
        Next

        If strErrorList = "" Then
        Else
            ' Any error forces the edit box on, which disables Send through its CheckedChanged
            ' handler.
            chkActivateForm.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Switching limit one off cascades to limit two, because limit two needs limit one. Switching
    ''' it on re-enables limit two's box only on boards that have a second limit.
    ''' </summary>
    Private Sub chkActivateOne_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkActivateOne.CheckedChanged
        If chkActivateOne.Checked = False Then
            txtSpeedLimitOne.Enabled = False
            txtSpeedLimitTwo.Enabled = False
            chkActivateTwo.Checked = False
            chkActivateTwo.Enabled = False
        Else
            txtSpeedLimitOne.Enabled = True
            If chkPCBVersion.Checked = True Then
                chkActivateTwo.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The second limit's text box is enabled only on boards with the second limit.
    ''' </summary>
    Private Sub chkActivateTwo_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkActivateTwo.CheckedChanged
        If chkActivateTwo.Checked = False Then
            txtSpeedLimitTwo.Enabled = False
        Else
            If chkPCBVersion.Checked Then
                txtSpeedLimitTwo.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores 9600 or 2400 as the baud rate for the next Connect and disables Send, so a block read
    ''' at the old rate is not sent.
    ''' </summary>
    Private Sub chkPCBVersion_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkPCBVersion.CheckedChanged
        Dim RegKey As Microsoft.Win32.RegistryKey

        RegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\LP\ECSLII", True)

        If chkPCBVersion.Checked Then
            RegKey.SetValue("Settings", "9600")
        Else
            RegKey.SetValue("Settings", "2400")
        End If

        SendDataToolStripMenuItem.Enabled = False

        If chkPCBVersion.Checked Then
            lblSpeedLimitTwo.Enabled = False
            chkActivateTwo.Enabled = False
            txtSpeedLimitTwo.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Converts the shown limits to the new unit and stores "Imperial" or "Metrics".
    ''' </summary>
    Private Sub chkUnits_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkUnits.CheckedChanged

        Dim RegKey As Microsoft.Win32.RegistryKey

        RegKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\LP\ECSLII", True)

        If chkUnits.Checked Then
            RegKey.SetValue("Units", "Imperial")
            txtSpeedLimitOne.Text = Math.Round(Val(txtSpeedLimitOne.Text) * 0.6214)
            txtSpeedLimitTwo.Text = Math.Round(Val(txtSpeedLimitTwo.Text) * 0.6214)
        Else
            RegKey.SetValue("Units", "Metrics")
            txtSpeedLimitOne.Text = Math.Round(Val(txtSpeedLimitOne.Text) * 1.609)
            txtSpeedLimitTwo.Text = Math.Round(Val(txtSpeedLimitTwo.Text) * 1.609)
        End If
    End Sub

    ''' <summary>
    ''' Rejects a block whose first five bytes are all &amp;HFF or all 0. A buffer that has never
    ''' been filled is all 0, so this returns False.
    ''' </summary>
    Function allowProgramming() As Boolean
        If (DataReceivedLPS(0) = 255 And DataReceivedLPS(1) = 255 And DataReceivedLPS(2) = 255 And DataReceivedLPS(3) = 255 And DataReceivedLPS(4) = 255) Or _
           (DataReceivedLPS(0) = 0 And DataReceivedLPS(1) = 0 And DataReceivedLPS(2) = 0 And DataReceivedLPS(3) = 0 And DataReceivedLPS(4) = 0) Then

            allowProgramming = False
        Else
            allowProgramming = True
        End If

    End Function

    ''' <summary>
    ''' Checked means edit mode: the setup group is enabled and Send is off. Unchecking locks the
    ''' group and enables Send only for a usable block.
    ''' </summary>
    Private Sub chkActivateForm_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkActivateForm.CheckedChanged
        If chkActivateForm.Checked = True Then
            GroupBoxSetup.Enabled = True
            SendDataToolStripMenuItem.Enabled = False
        Else
            GroupBoxSetup.Enabled = False
            If allowProgramming() Then
                SendDataToolStripMenuItem.Enabled = True
            End If
        End If

        ' If errors remain, checkForm checks this box again, so the form cannot leave edit mode
        ' with invalid values.
        checkForm()
    End Sub

    Private Sub txtSpeedLimitOne_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtSpeedLimitOne.TextChanged
    End Sub

End Class

Public Class PortTests

    <Fact>
    Sub AutomaticDetectionPicksTheUsbPortAndManualModeListsThePorts()
        FreshRegistry()
        Using line As New SerialLine(Block(&H2710, 100, 80))
            Dim form = OpenForm()
            Assert.Equal("USB Serial Port COM (/dev/ttyUSB0)", form.ComPortToolStripComboBox.SelectedItem)
            Assert.True(form.ConnectToolStripMenuItem.Enabled)

            ' Com is written first so the manual list has a stored port to select.
            Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\LP\ECSLII", True).SetValue("Com", "/dev/ttyUSB0")
            form.AutomaticComPortDetectionToolStripMenuItem.PerformClick()
            Assert.Equal("0", Setting("AutComDect"))
            Assert.Equal(IO.Ports.SerialPort.GetPortNames().Length, form.ComPortToolStripComboBox.Items.Count)
            Assert.Equal("/dev/ttyUSB0", form.ComPortToolStripComboBox.SelectedItem)

            ' Opening the menus, focusing the box, picking a port and then moving focus away
            ' copies what a user does. The Com setting is polled for up to a second rather than
            ' read at once.
            form.FileToolStripMenuItem.ShowDropDown()
            form.ComPortToolStripMenuItem.ShowDropDown()
            form.ComPortToolStripComboBox.Focus()
            form.ComPortToolStripComboBox.SelectedItem = "/dev/ttyS0"
            form.FileToolStripMenuItem.HideDropDown()
            form.chkActivateForm.Focus()
            WaitFor(Function() "/dev/ttyS0".Equals(Setting("Com")), 1)
            Assert.Equal("/dev/ttyS0", Setting("Com"))

            line.Dispose()
            ' Refreshing after the line is gone drops its port from the list.
            form.OpdaterComportListeToolStripMenuItem.PerformClick()
            Assert.DoesNotContain("/dev/ttyUSB0", form.ComPortToolStripComboBox.Items.Cast(Of String)())
            form.Close()
        End Using
    End Sub

End Class

Public Class ReadTests

    <Fact>
    Sub ConnectShowsTheUnitsValues()
        FreshRegistry()
        ' Limits 8 and 8 give 10000 / 0.16 = 62500 as the divisor, which reads back as 8 against a
        ' minimum of 10, and the send item stays off.
        Using line As New SerialLine(Block(&H2710, 8, 8))
            Dim form = OpenForm()
            Assert.True(Connect(form))
            Assert.Equal("10", form.lblMinSpeedLimit.Text)
            Assert.Equal("8", form.txtSpeedLimitOne.Text)
            Assert.False(form.SendDataToolStripMenuItem.Enabled)

            WriteHex(line.DataFile, New Byte(124) {})
            Assert.True(Connect(form))
            Assert.Equal("0", form.lblMinSpeedLimit.Text)

            WriteHex(line.DataFile, Block(&H2710, 100, 80))
            Assert.True(Connect(form))
            ' These values come from the fixed bytes Block puts in every block.
            Assert.Equal("74660", form.lblPartnumberResult.Text)
            Assert.Equal("5", form.lblUnitIDResult.Text)
            Assert.Equal("2", form.lblSoftwareVersionResult.Text)
            Assert.Equal("100", form.txtSpeedLimitOne.Text)
            Assert.Equal("80", form.txtSpeedLimitTwo.Text)
            Assert.True(form.chkActivateOne.Checked)
            Assert.True(form.chkActivateTwo.Checked)
            Assert.True(form.SendDataToolStripMenuItem.Enabled)
            Assert.Equal("9600", Setting("Settings"))
            form.chkActivateForm.Checked = True
            Assert.True(form.txtSpeedLimitTwo.Enabled)
            ' Three more reads in a row must raise no message box.
            For connection = 3 To 5
                Assert.True(Connect(form))
            Next
            Assert.Empty(Messages)

            ' Imperial units show 100 km/h as 62 mph and save the choice.
            form.chkUnits.Checked = True
            Assert.Equal("62", form.txtSpeedLimitOne.Text)
            Assert.Equal("Imperial", Setting("Units"))
            form.Close()
        End Using
    End Sub

    <Fact>
    Sub AnOldBoardIsReadAt2400BaudWithoutLimitTwo()
        FreshRegistry()
        Using line As New SerialLine(Block(&H2710, 100, 80))
            Dim form = OpenForm()
            ' Unchecking the board version saves 2400 baud, which the port then uses, and limit
            ' two reads as 0 with its box locked.
            form.chkPCBVersion.Checked = False
            Assert.Equal("2400", Setting("Settings"))
            Assert.True(Connect(form))
            Assert.Equal("100", form.txtSpeedLimitOne.Text)
            Assert.Equal("0", form.txtSpeedLimitTwo.Text)
            form.chkActivateForm.Checked = True
            Assert.True(form.txtSpeedLimitOne.Enabled)
            Assert.False(form.chkActivateTwo.Enabled)
            Assert.Equal(2400, form.SerialPort.BaudRate)
            form.Close()
        End Using
    End Sub

    <Fact>
    Sub ReadErrorsAreReported()
        FreshRegistry()
        Dim form As frmMain
        Using line As New SerialLine(Block(&H2710, 100, 80).Take(100).ToArray())
            form = OpenForm()
            Assert.True(Connect(form))
            WaitFor(Function() Messages.Count > 0, 1)
            Assert.Contains("Data set is not correct length", Messages.Single())
            Assert.Equal("", form.lblPartnumberResult.Text)
        End Using

        Messages.Clear()
        form.ConnectToolStripMenuItem.PerformClick()
        WaitFor(Function() Messages.Count > 0, 1)
        Assert.Contains("Cannot open comport", Messages.Single())

        Messages.Clear()
        Using line As New SerialLine()
            form.ConnectToolStripMenuItem.PerformClick()
            ' A silent line raises no message within 3.5 s but one within the next 5 s, and the
            ' port is closed afterwards.
            Assert.False(WaitFor(Function() Messages.Count > 0, 3.5))
            Assert.True(WaitFor(Function() Messages.Count > 0, 5))
            Assert.Contains("Can not establish connection to the unit", Messages.Single())
            Assert.False(form.SerialPort.IsOpen)
        End Using
        form.Close()
    End Sub

End Class

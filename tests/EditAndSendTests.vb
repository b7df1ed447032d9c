Public Class EditAndSendTests

    ''' <summary>
    ''' ValidateChildren runs each box's validation at once, as leaving the boxes would, so the
    ''' error texts are set before the asserts read them.
    ''' </summary>
    Private Shared Sub Enter(form As frmMain, limitOne As String, limitTwo As String)
        form.txtSpeedLimitOne.Text = limitOne
        form.txtSpeedLimitTwo.Text = limitTwo
        form.ValidateChildren()
    End Sub

    <Fact>
    Sub LimitsOutsideTheRulesAreFlaggedAndNotSent()
        FreshRegistry()
        Using line As New SerialLine(Block(&H2710, 100, 80))
            Dim form = OpenForm()
            Assert.True(Connect(form))
            Dim unitData = ReadHex(line.DataFile)
            form.chkActivateForm.Checked = True
            Assert.True(form.GroupBoxSetup.Enabled)
            Assert.False(form.SendDataToolStripMenuItem.Enabled)

            Enter(form, "100", "5")
            Assert.Equal("", form.ErrorProvider1.GetError(form.txtSpeedLimitOne))
            Assert.Equal("The entered value er is too low", form.ErrorProvider1.GetError(form.txtSpeedLimitTwo))

            ' Limit one at 9 is below the minimum of 10 that Connect shows for the word 10000. The
            ' 80 in limit two is flagged too high only after limit one drops under it.
            Enter(form, "9", "80")
            Assert.Equal("The entered value er is too low", form.ErrorProvider1.GetError(form.txtSpeedLimitOne))
            Assert.Equal("The entered value er is too high", form.ErrorProvider1.GetError(form.txtSpeedLimitTwo))

            ' Leaving edit mode is refused while an error stands, so the box stays checked.
            form.chkActivateForm.Checked = False
            Assert.True(form.chkActivateForm.Checked)
            Assert.False(form.SendDataToolStripMenuItem.Enabled)

            ' Enabling the item by hand forces a send. One message box names both errors, and
            ' after 1.5 s of pumped messages the file still holds the bytes read at Connect.
            form.SendDataToolStripMenuItem.Enabled = True
            form.SendDataToolStripMenuItem.PerformClick()
            Assert.True(WaitFor(Function() Messages.Count > 0, 1))
            Assert.Contains("too low", Messages.Single())
            Assert.Contains("too high", Messages.Single())
            WaitFor(Function() False, 1.5)
            Assert.Equal(unitData, ReadHex(line.DataFile))
            form.Close()
        End Using
    End Sub

    <Fact>
    Sub ASentLimitReachesTheUnitAndIsReadBack()
        FreshRegistry()
        Using line As New SerialLine(Block(&H2710, 100, 80))
            Dim form = OpenForm()
            Assert.True(Connect(form))
            form.chkActivateForm.Checked = True
            form.chkActivateTwo.Checked = False
            Enter(form, "90", "0")
            Assert.Equal("", form.ErrorProvider1.GetError(form.txtSpeedLimitOne))
            form.chkActivateForm.Checked = False
            Assert.True(form.SendDataToolStripMenuItem.Enabled)

            form.SendDataToolStripMenuItem.PerformClick()
            Assert.True(WaitFor(Function() Not form.SendDataToolStripMenuItem.Enabled))
            ' 90 is stored as 10000 / (90 / 50) = 5555.5 with the fraction dropped, giving 5555 =
            ' &H15B3, low byte at 32 and high byte at 33. With limit two off, bytes 88, 110 and
            ' 111 read back as 0.
            Assert.True(WaitFor(Function() ReadHex(line.DataFile)(32) = &HB3))
            Dim unitData = ReadHex(line.DataFile)
            Assert.Equal(125, unitData.Length)
            Assert.Equal(&H15, unitData(33))
            Assert.Equal(&H10, unitData(34))
            Assert.Equal(0, unitData(88))
            Assert.Equal(0, unitData(110) + unitData(111))

            Assert.True(Connect(form))
            Assert.Equal("90", form.txtSpeedLimitOne.Text)
            Assert.False(form.chkActivateTwo.Checked)
            Assert.Empty(Messages)

            ' With the line gone, a send can no longer open the port and says so.
            line.Dispose()
            form.SendDataToolStripMenuItem.PerformClick()
            Assert.True(WaitFor(Function() Messages.Count > 0, 1))
            Assert.Contains("Cannot open comport", Messages.Single())
            form.Close()
        End Using
    End Sub

End Class

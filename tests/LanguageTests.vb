''' <summary>
''' Choosing Danish relabels the open form at once and saves "Danish" as the Language setting, so
''' the next form starts in Danish. English and System are saved the same way, and System then shows
''' as checked.
''' </summary>
Public Class LanguageTests

    <Fact>
    Sub DanishRebuildsTheFormAndIsKeptAcrossARestart()
        FreshRegistry()
        Dim form = OpenForm()
        form.DanishToolStripMenuItem.PerformClick()
        Assert.Equal("Forbind", form.ConnectToolStripMenuItem.Text)
        Assert.Equal("Hastighedsgrænser", form.GroupBoxSetup.Text)
        Assert.True(form.DanishToolStripMenuItem.Checked)
        Assert.Equal("Danish", Setting("Language"))
        form.Close()

        ' The new form takes the saved language while it is built, before any menu click.
        form = OpenForm()
        Assert.Equal("Rediger hastighedsgrænser", form.chkActivateForm.Text)
        form.EnglishToolStripMenuItem.PerformClick()
        Assert.Equal("Connect", form.ConnectToolStripMenuItem.Text)
        Assert.Equal("English", Setting("Language"))
        form.SystemToolStripMenuItem.PerformClick()
        Assert.True(form.SystemToolStripMenuItem.Checked)
        Assert.Equal("System", Setting("Language"))
        form.Close()
    End Sub

End Class

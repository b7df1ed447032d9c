''' <summary>
''' Runs the program through its own entry point on an empty registry. A timer closes message boxes,
''' and once the main form is visible it records the version text and closes the form, which lets
''' the entry point return. The defaults written on that first start are then checked.
''' </summary>
Public Class StartTests

    <Fact>
    Sub FirstStartOpensTheWindowAndWritesTheDefaults()
        FreshRegistry()
        Dim version As String = Nothing
        Dim watcher As New Timer With {.Interval = 200}
        AddHandler watcher.Tick,
            Sub()
                CloseMessageBoxes()
                Dim main = Application.OpenForms.OfType(Of frmMain)().FirstOrDefault()
                If main IsNot Nothing AndAlso main.Visible Then
                    version = main.VersionToolStripStatusLabel.Text
                    main.Close()
                End If
            End Sub
        watcher.Start()

        GetType(frmMain).Assembly.EntryPoint.Invoke(Nothing, {New String() {}})
        watcher.Dispose()

        Assert.Equal("Version 2.71 - Build 22092014", version)
        Assert.Equal("9600", Setting("Settings"))
        Assert.Equal("1", Setting("AutComDect"))
        Assert.Equal("English", Setting("Language"))
        Assert.Equal("Metric", Setting("Units"))
    End Sub

End Class

Imports System.Reflection
Imports Microsoft.Win32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's form as a user would: a message loop runs its timers, message boxes are
''' read and closed, and the stand-in unit (stubs/unit.sh) answers on /dev/ttyUSB0.
''' </summary>
Module Harness
    Public ReadOnly Root As String = FindRoot()
    Public ReadOnly Messages As New List(Of String)

    Private Function FindRoot() As String
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until IO.Directory.Exists(IO.Path.Combine(folder, "stubs"))
            folder = IO.Path.GetDirectoryName(folder.TrimEnd("/"c))
        Loop
        Return folder
    End Function

    ''' <summary>A first run: the program's registry key does not exist yet.</summary>
    Sub FreshRegistry()
        Registry.CurrentUser.DeleteSubKeyTree("Software\LP", False)
        Messages.Clear()
    End Sub

    Function Setting(name As String) As Object
        Return Registry.CurrentUser.OpenSubKey("Software\LP\ECSLII").GetValue(name)
    End Function

    ''' <summary>Runs the message loop until the condition holds; message boxes are closed.</summary>
    Function WaitFor(condition As Func(Of Boolean), Optional seconds As Double = 5) As Boolean
        Dim deadline As Date = Date.Now.AddSeconds(seconds)
        Do Until condition()
            If Date.Now > deadline Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    ''' <summary>Reads and closes every open message box; called from a timer during its modal loop.</summary>
    Sub CloseMessageBoxes()
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) Not TypeOf f Is frmMain).ToList()
            Dim texts = box.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
                Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(box)))
            Messages.Add(box.Text & ": " & String.Join(" ", texts))
            box.Close()
        Next
    End Sub

    Function OpenForm() As frmMain
        Dim form As New frmMain()
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub() CloseMessageBoxes()
        closer.Start()
        AddHandler form.FormClosed, Sub() closer.Dispose()
        form.Show()
        Return form
    End Function

    ''' <summary>Clicks Connect and waits until the read has ended.</summary>
    Function Connect(form As frmMain) As Boolean
        form.ConnectToolStripMenuItem.PerformClick()
        Return WaitFor(Function() Not form.ToolStripProgressBar.Visible, 8)
    End Function

    Function Block(word As Integer, limitOne As Integer, limitTwo As Integer) As Byte()
        Dim data(124) As Byte
        data(0) = word And &HFF : data(1) = word >> 8
        data(19) = &H52
        data(29) = 1 : data(30) = 2 : data(31) = 3 : data(63) = 4 : data(95) = 7
        Dim divisor As Integer = word / (limitOne / 50)
        data(32) = divisor And &HFF : data(33) = divisor >> 8 : data(34) = &H10
        divisor = word / (limitTwo / 50)
        data(110) = divisor And &HFF : data(111) = divisor >> 8 : data(88) = &H40
        Return data
    End Function

    Sub WriteHex(file As String, data As Byte())
        IO.File.WriteAllText(file, String.Join(" ", data.Select(Function(b) b.ToString("X2"))))
    End Sub

    Function ReadHex(file As String) As Byte()
        Return IO.File.ReadAllText(file).Split({" "c, vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(pair) Convert.ToByte(pair, 16)).ToArray()
    End Function
End Module

''' <summary>
''' A serial line at /dev/ttyUSB0: the stand-in unit answering from a data file, or, made without
''' data, a line that nothing answers.
''' </summary>
Class SerialLine
    Implements IDisposable

    Public ReadOnly DataFile As String = IO.Path.GetTempFileName()
    Private ReadOnly socat As Process

    Sub New(data As Byte())
        WriteHex(DataFile, data)
        socat = Process.Start("bash", IO.Path.Combine(Root, "stubs/unit.sh") & " " & DataFile)
        WaitFor(Function() IO.File.Exists("/dev/ttyUSB0"), 60)
    End Sub

    Sub New()
        socat = Process.Start("socat", "pty,raw,echo=0,link=/dev/ttyUSB0 pty,raw,echo=0")
        WaitFor(Function() IO.File.Exists("/dev/ttyUSB0"), 10)
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", socat.Id.ToString()).WaitForExit()
        socat.WaitForExit()
        IO.File.Delete(DataFile)
    End Sub
End Class

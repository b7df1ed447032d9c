' Stand-in for System.Management (WMI), which Mono leaves unimplemented. Built into the program on
' non-Windows only. It answers "SELECT * FROM Win32_PnPEntity" with one entity for each serial port
' on this machine, named the way Windows names a COM port, with the port name in parentheses:
' "USB Serial Port COM (/dev/ttyUSB0)" for ttyUSB*/ttyACM*, "Serial Port COM (/dev/ttyS0)" otherwise.
Namespace Global.System.Management

    Public Class ManagementException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class ManagementObject
        Private ReadOnly properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(propertyName As String) As Object
            Get
                Return properties(propertyName)
            End Get
        End Property

        Friend Sub New(name As String)
            properties("Name") = name
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Private ReadOnly queryString As String

        Public Sub New(queryString As String)
            Me.queryString = queryString
        End Sub

        Public Function [Get]() As List(Of ManagementObject)
            If Not queryString.Contains("Win32_PnPEntity") Then
                Throw New ManagementException("Invalid class: " & queryString)
            End If
            Dim entities As New List(Of ManagementObject)
            For Each portName As String In IO.Ports.SerialPort.GetPortNames()
                If portName.Contains("ttyUSB") Or portName.Contains("ttyACM") Then
                    entities.Add(New ManagementObject("USB Serial Port COM (" & portName & ")"))
                Else
                    entities.Add(New ManagementObject("Serial Port COM (" & portName & ")"))
                End If
            Next
            Return entities
        End Function
    End Class

End Namespace

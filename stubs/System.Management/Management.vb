' Stand-in for WMI's Win32_NetworkAdapter, which can't be had here: it switches nothing. Adapter N is
' the Nth (from 0) of this machine's adapters as NetworkInterface.GetAllNetworkInterfaces lists them.
' InvokeMethod("enable"/"disable") appends "DeviceID=N METHOD" as a line to the record file: the file
' that the environment variable MANAGEMENT_RECORD names, else adapters.txt beside the program. A
' missing adapter or another method throws ManagementException ("Not found" / "Invalid method"), as WMI;
' a recorded switch answers ReturnValue 0.

''' <summary>The object that the path names (Win32_NetworkAdapter.DeviceID='N').</summary>
Public Class ManagementObject
    Private ReadOnly _path As String

    Public Sub New(scopeString As String, pathString As String, options As Object)
        _path = pathString
    End Sub

    ''' <summary>Records the switch of the adapter; switches nothing.</summary>
    Public Function InvokeMethod(methodName As String, inParameters As ManagementBaseObject, options As Object) As ManagementBaseObject
        Dim id = Regex.Match(_path, "^Win32_NetworkAdapter\.DeviceID='(\d+)'$", RegexOptions.IgnoreCase)
        If Not id.Success OrElse CInt(id.Groups(1).Value) >= NetworkInterface.GetAllNetworkInterfaces().Length Then Throw New ManagementException("Not found")
        If Not {"enable", "disable"}.Contains(methodName.ToLowerInvariant()) Then Throw New ManagementException("Invalid method")
        Dim record = Environment.GetEnvironmentVariable("MANAGEMENT_RECORD")
        If String.IsNullOrEmpty(record) Then record = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "adapters.txt")
        File.AppendAllText(record, "DeviceID=" & id.Groups(1).Value & " " & methodName & vbLf)
        Return New ManagementBaseObject
    End Function
End Class

''' <summary>A method's answer: its ReturnValue is 0 (done), as WMI's for a switch that went through.</summary>
Public Class ManagementBaseObject
    Default Public ReadOnly Property Item(propertyName As String) As Object
        Get
            Return If(propertyName = "ReturnValue", CObj(0UI), Nothing)
        End Get
    End Property
End Class

''' <summary>WMI's failure.</summary>
Public Class ManagementException
    Inherits SystemException

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
End Class

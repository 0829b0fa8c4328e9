' Stand-in for SDMan.dll, the Windows device-manager enumeration library, which no registry
' serves. It lists this machine's serial ports the way the device manager names them,
' "Communications Port (COMn)": every entry named COMn in the current folder (Mono opens
' PortName "COMn" as that relative path, so a link COMn -> /dev/ttyX or a pty is a port).
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace DevInfo
    Public Class DeviceInfo
        ''' <summary>
        ''' Writes the name of port number index of the class into name: 0 = an entry, -2 = no
        ''' more entries, -1 = error (unknown class).
        ''' </summary>
        Public Shared Function EnumerateDevices(ByVal index As UInt32, ByVal className As String, ByVal name As StringBuilder) As Integer
            If className <> "Ports" Then Return -1
            Dim ports = SerialPortNumbers()
            If index >= ports.Count Then Return -2
            name.Clear().Append("Communications Port (COM" & ports(CInt(index)) & ")")
            Return 0
        End Function

        Friend Shared Function SerialPortNumbers() As List(Of Integer)
            Dim numbers As New List(Of Integer)
            For Each entry In Directory.GetFileSystemEntries(Directory.GetCurrentDirectory(), "COM*")
                Dim m = Regex.Match(Path.GetFileName(entry), "^COM([0-9]+)$")
                If m.Success Then numbers.Add(CInt(m.Groups(1).Value))
            Next
            numbers.Sort()
            Return numbers
        End Function
    End Class
End Namespace

Namespace DevClasses
    Public Class ClassInfo
        ''' <summary>
        ''' Writes the description of device class index; only the ports class (23) is known here.
        ''' Returns 0 for it and -2 for any other index.
        ''' </summary>
        Public Shared Function EnumerateClasses(ByVal index As UInt32, ByVal classGuid As StringBuilder, ByVal classDesc As StringBuilder, ByVal present As Boolean) As Integer
            If index <> 23UI Then Return -2
            classDesc.Clear().Append("Ports (COM & LPT)")
            Return 0
        End Function
    End Class
End Namespace

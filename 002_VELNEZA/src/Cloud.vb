''' <summary>
''' The cloud variant, "BASIC-DISPLAY" &amp; sUse_CLOUD. Like the program's other modes it is set by a
''' file in the program's folder: with UseCloud.txt there, sUse_CLOUD is "-CLOUD" and the cloud
''' start dialog opens when the port is opened; without it, sUse_CLOUD is empty.
''' </summary>
Module Cloud
    Public Const csUseCloud_txt As String = "UseCloud.txt"
    Public sUse_CLOUD As String = If(System.IO.File.Exists(csUseCloud_txt), "-CLOUD", "")
End Module

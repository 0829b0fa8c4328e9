''' <summary>
''' The Show Total Weight option, and with it the total variant, "-TOTAL". Like the cloud variant it
''' is set by a file in the program's folder: with UseTotal.txt there it is True from the start;
''' without it, False until the user asks for the total weight.
''' </summary>
Module BD_Total
    Public Const csUseTotal_txt As String = "UseTotal.txt"
    Public Flag_Show_Total_Option As Boolean = System.IO.File.Exists(csUseTotal_txt)
End Module

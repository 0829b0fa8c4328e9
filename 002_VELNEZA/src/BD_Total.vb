''' <summary>
''' The Show Total Weight option: False at start, set when the user asks for the total weight.
''' </summary>
Module BD_Total
    Public Flag_Show_Total_Option As Boolean = False
End Module

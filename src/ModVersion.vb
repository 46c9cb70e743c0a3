''' <summary>
''' Holds the program's version number as one public string constant.
''' </summary>
Module ModVersion
    Public Const GC_VerNo As String = "1.0.0"
End Module

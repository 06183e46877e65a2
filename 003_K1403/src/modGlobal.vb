''' <summary>
''' Smart tag type names shared by the name lookup and the commits.
''' </summary>
Module modGlobal
    Public Const gcstrSmarttagName1 As String = "xlRezepteNET#Körper"
    Public Const gcstrSmarttagName2 As String = "xlRezepteNET#Flächen"
End Module

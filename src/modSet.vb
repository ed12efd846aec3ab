Module modSet
    Public UpDirectory As String = "rallelix"
    Public RunfileName As String = "rallelix.exe"
    Public URL As String = "u.updates.example"
    Public PORT As String = "443"
End Module

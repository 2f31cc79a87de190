Public Class PopAreas
    Public ParentIDs As String = ""
    Public TypeID As Integer
    Public Domain As String = ""
End Class

''' <summary>
''' A host field as ActFields lists it: RealName is "TABLE.COLUMN", DisplayName what the user sees.
''' </summary>
Public Class ActField
    Public RealName As String
    Public DisplayName As String
End Class

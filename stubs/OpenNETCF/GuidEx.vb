' Stand-in for OpenNETCF.GuidEx: the framework makes the Guid.
Public Class GuidEx
    Public Shared Function NewGuid() As Guid
        Return Guid.NewGuid()
    End Function
End Class

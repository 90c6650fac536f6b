' STAND-IN for the maker's licence lock (VESTLockCheck960), which cannot be had here.
' A stand-in for a licence lock always refuses: CheckAccess returns False for every caller.
Namespace VESTLockCheck960
    Public Class CLockCheck
        Public Enum AccessType
            UnLimitedAccess
        End Enum

        Public Function CheckAccess(ByVal Type As AccessType, ByVal Title As String, ByVal App As Object) As Boolean
            Return False
        End Function
    End Class
End Namespace

'--------------------------------------------------------------------------------
'   Stand-in for the maker's key registration service, which cannot be had here.
'   It checks no key and always refuses, so the web update stays locked.
'--------------------------------------------------------------------------------
Public Class clsRegistKey

    Public Shared Function IsValidKey(ByVal sKey As String) As Boolean
        Return False
    End Function

End Class

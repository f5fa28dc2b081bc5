' Stand-in for the licence-key algorithm (KeyCodes), which this project does not hold.
' The licence check stays in force: every key code is refused and no key is made.
Public Class KeyCodes

    Public Shared Function ValidateKeyCode(KeyCode As String, UserName As String, ProdName As String) As Boolean
        Return False
    End Function

    Public Shared Function ExtractKeyFBits(KeyCode As String, UserName As String, ProdName As String) As Long
        Return 0
    End Function

    Public Shared Function GenKeyString(UserName As String, ProdName As String, F_Code As Long) As String
        Return Nothing
    End Function

End Class

Imports MelroRia

Public Class MelroRiaTests
    <Fact>
    Public Sub ReturnDigitsKeepsOnlyDigits()
        Assert.Equal("123", ReturnDigits("a1b2c3"))
    End Sub
End Class

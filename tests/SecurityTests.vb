''' <summary>
''' Checks the Security class by encrypting a connection-style string and decrypting it back, with
''' empty text staying empty both ways. It also checks that the constructor throws a fixed message
''' for a wrong caller key, and that EncryptOneWay gives a fixed Base64 result for "abc". Each test
''' builds its own Security from KEY.
''' </summary>
Public Class SecurityTests
    Private Const KEY As String = "PLACEHOLDER-ACCESS-KEY"

    <Fact>
    Public Sub EncryptThenDecryptGivesTheText()
        Dim loSecurity As New PRIRAREN.Security(KEY)
        Dim lsSecret As String = loSecurity.Encrypt("Data Source=server;Password=p@ss")
        Assert.NotEqual("Data Source=server;Password=p@ss", lsSecret)
        Assert.Equal("Data Source=server;Password=p@ss", loSecurity.Decrypt(lsSecret))
        Assert.Equal("", loSecurity.Encrypt(""))
        Assert.Equal("", loSecurity.Decrypt(""))
    End Sub

    <Fact>
    Public Sub WrongCallerKeyIsRefused()
        Dim loEx As Exception = Assert.Throws(Of Exception)(Function() New PRIRAREN.Security("WRONG"))
        Assert.Equal("Security Error - Invalid Call to Class", loEx.Message)
    End Sub

    <Fact>
    Public Sub EncryptOneWayIsBase64Sha1()
        Assert.Equal("qZk+NkcGgWq6PiVxeFDCbJzQ2J0=", New PRIRAREN.Security(KEY).EncryptOneWay("abc"))
    End Sub
End Class

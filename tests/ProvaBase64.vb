Imports SYVERIO.Encoding

Public Class ProvaBase64

    <Fact>
    Public Sub UnTestoTornaUgualeDopoCodificaEDecodifica()
        Dim Codificato As String = Base64.StringToBase64("Monitor CPU-RAM")
        ' Checks the exact encoded text as well as the round trip; the accented line then checks
        ' that non-ASCII letters come back unchanged.
        Assert.Equal("TW9uaXRvciBDUFUtUkFN", Codificato)
        Assert.Equal("Monitor CPU-RAM", Base64.Base64ToString(Codificato))
        Assert.Equal("perché più", Base64.Base64ToString(Base64.StringToBase64("perché più")))
    End Sub

    <Fact>
    Public Sub UnTestoNonBase64SollevaFormatException()
        ' The accented letter and the exclamation mark lie outside Base64's alphabet, so decoding
        ' must fail.
        Assert.Throws(Of FormatException)(Function() Base64.Base64ToString("non è base64!"))
    End Sub

End Class

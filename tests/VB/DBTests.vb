Imports Dalvidor.DB

Public Class DBTests
    <Fact>
    Public Sub TypeCheckConversioniConRipiego()
        ' The expected values here fix each fallback: a leading number is kept from mixed text, a
        ' double gives 0, DBNull gives 0 or 1 January 1970, and unusable input gives an empty
        ' string, False or Guid.Empty.
        Assert.Equal(12, TypeCheck.CStrI("12abc"))
        Assert.Equal(0, TypeCheck.CStrI(1.5R))
        Assert.Equal(7, TypeCheck.CNullI(7L))
        Assert.Equal(0, TypeCheck.CNullI(DBNull.Value))
        Assert.Equal(String.Empty, TypeCheck.CNullS(5))
        Assert.Equal(New Date(1970, 1, 1), TypeCheck.CNullD(DBNull.Value))
        Assert.False(TypeCheck.CNullB(1))
        Assert.Equal(Guid.Empty, TypeCheck.CNullG("x"))
    End Sub

    <Fact>
    Public Sub CryptoAndataERitorno()
        ' The encoded form must differ from the input and decode must give the input back;
        ' decodeNE is expected to return text it cannot decode unchanged.
        Dim c = Utility.Crypto.encode("123456")
        Assert.NotEqual("123456", c)
        Assert.Equal("123456", Utility.Crypto.decode(c))
        Assert.Equal("non cifrato", Utility.Crypto.decodeNE("non cifrato"))
    End Sub
End Class

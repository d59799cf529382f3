Imports LORVAVEX.EVRERA.BusinessLayer

Public Class BancoTests
    <Fact>
    Public Sub ClabeCheckDigitFollowsTheBankRule()
        Dim banco As New CLS_Banco()
        Assert.True(banco.EsDigitoVerificadorClabeCorrecto("032180000118359719".ToCharArray()))
        Assert.True(banco.EsDigitoVerificadorClabeCorrecto("002010077777777771".ToCharArray()))
        ' Same digits as the first CLABE except the last one, 8 instead of 9, so only the check
        ' digit makes this one fail.
        Assert.False(banco.EsDigitoVerificadorClabeCorrecto("032180000118359718".ToCharArray()))
    End Sub
End Class

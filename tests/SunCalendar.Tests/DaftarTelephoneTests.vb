Imports Xunit

Public Class DaftarTelephoneTests
    ' Every branch of MobileMotabar: only an 11-digit "09" number or a 10-digit "9" number is kept.
    <Theory>
    <InlineData("09121234567", "09121234567")>
    <InlineData("9121234567", "09121234567")>
    <InlineData("8121234567", "")>
    <InlineData("0912123456", "")>
    <InlineData("091212345678", "")>
    <InlineData("02112345678", "")>
    Public Sub MobileMotabarKeepsOnlyValidMobiles(ByVal mob As String, ByVal expected As String)
        Assert.Equal(expected, SubVaFuncEshteraky.MobileMotabar(mob))
    End Sub

    ' A mobile typed with Persian digits becomes valid once AdadFaToLatin maps them; other
    ' characters pass through unchanged.
    <Fact>
    Public Sub AdadFaToLatinMapsPersianDigitsOnly()
        Assert.Equal("09121234567", SubVaFuncEshteraky.MobileMotabar(SubVaFuncEshteraky.AdadFaToLatin("۰۹۱۲۱۲۳۴۵۶۷")))
        Assert.Equal("1403/07-ab", SubVaFuncEshteraky.AdadFaToLatin("۱۴۰۳/۰۷-ab"))
    End Sub
End Class

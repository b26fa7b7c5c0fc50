''' <summary>
''' Checks that AmountInWords spells amounts in Indian crore, lakh and thousand groups, adds paise
''' from the decimals and drops a zero rupee part, with every result starting with a space. With
''' both flags True the words gain a leading Rupees and a trailing Only, and with both False neither
''' appears.
''' </summary>
Public Class AmountInWordsTests
    <Fact>
    Public Sub AmountWithPaiseInWords()
        Assert.Equal(" Rupees Twenty Three Lakh Fifty Six Thousand Seven Hundred Eighty Nine And Seventy Five Paise Only",
                     DBHandel.AmountInWords(2356789.75, DBHandel.Country.Indian, True, True))
    End Sub

    <Theory>
    <InlineData(123456789, " Twelve Crore Thirty Four Lakh Fifty Six Thousand Seven Hundred Eighty Nine")>
    <InlineData(1234567890, " One Hundred Twenty Three Crore Forty Five Lakh Sixty Seven Thousand Eight Hundred Ninety")>
    <InlineData(100050, " One Lakh Fifty")>
    <InlineData(12.5, " Twelve And Fifty Paise")>
    <InlineData(12.755, " Twelve And Seventy Five Paise")>
    <InlineData(40, " Forty")>
    <InlineData(89, " Eighty Nine")>
    <InlineData(0.4, " And Forty Paise")>
    Public Sub GroupsTeensTensAndPaise(ByVal Amount As Double, ByVal Words As String)
        Assert.Equal(Words, DBHandel.AmountInWords(Amount, DBHandel.Country.Indian, False, False))
    End Sub
End Class

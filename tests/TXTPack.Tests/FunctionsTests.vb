Imports TXTPack
Imports Xunit

Public Class FunctionsTests
    <Fact>
    Public Sub GetCodeGivesTheCheckDigitOfOrderItemAndNumber()
        ' Digits 123457 weighted from the right 2 to 7 sum to 79, which leaves 2 modulo 11, so 11
        ' - 2 gives 9.
        Assert.Equal("9", Functions.GetCode(1234, 5, 7))
    End Sub

    ' 1, 0, 9 leaves 0 modulo 11 and 1, 0, 4 leaves 1: 11 - 0 and 11 - 1 both give "0".
    <Theory>
    <InlineData(1, 0, 9)>
    <InlineData(1, 0, 4)>
    Public Sub GetCodeGivesZeroWhereElevenMinusTheRestIsTenOrEleven(order As Long, orderItem As Long, number As Integer)
        Assert.Equal("0", Functions.GetCode(order, orderItem, number))
    End Sub

    <Fact>
    Public Sub GetCodeStartsTheWeightsAgainAtTwoAfterNine()
        ' "1234567891": the leading 1 and 2 weigh 3 and 2, not 11 and 10 (which would give "7").
        Assert.Equal("9", Functions.GetCode(12345678, 9, 1))
    End Sub

    <Fact>
    Public Sub GetCodeChangesWhenOneDigitChanges()
        ' Changing the last digit to 8 raises the sum to 81 and the digit to 7.
        Assert.NotEqual(Functions.GetCode(1234, 5, 7), Functions.GetCode(1234, 5, 8))
        ' Order item 6 makes the sum 82 and the digit 6.
        Assert.NotEqual(Functions.GetCode(1234, 5, 7), Functions.GetCode(1234, 6, 7))
    End Sub
End Class

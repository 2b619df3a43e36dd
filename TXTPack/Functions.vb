Public Module Functions
    ''' <summary>
    ''' The ticket's check digit, modulo 11, over the digits of order, order item and number
    ''' written one after another, weighted 2 to 9 from the rightmost digit and again from 2.
    ''' </summary>
    Public Function GetCode(ByVal order As Long, ByVal orderItem As Long, ByVal number As Integer) As String
        Dim digits As String = CStr(order) & CStr(orderItem) & CStr(number)
        Dim sum As Integer = 0
        For i As Integer = 0 To digits.Length - 1
            sum += CInt(CStr(digits(digits.Length - 1 - i))) * (2 + i Mod 8)
        Next
        Dim digit As Integer = 11 - sum Mod 11
        If digit >= 10 Then digit = 0
        Return CStr(digit)
    End Function
End Module

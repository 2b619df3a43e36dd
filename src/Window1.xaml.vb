Imports System.Windows
Imports System.Windows.Controls

Public Class Window1
    Private Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button1.Click
        ' Empty, non-numeric or out-of-range text makes the conversions throw before GetCode runs.
        txtDigit.Text = TXTPack.Functions.GetCode(CLng(txtOrder.Text), CLng(txtOrderItem.Text), CInt(txtNumber.Text))
    End Sub
End Class

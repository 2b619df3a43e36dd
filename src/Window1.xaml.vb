Imports System.Windows
Imports System.Windows.Controls

Public Class Window1
    Private Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button1.Click
        ' Empty, non-numeric or out-of-range text makes the conversions throw: show it and clear the code.
        Try
            txtDigit.Text = TXTPack.Functions.GetCode(CLng(txtOrder.Text), CLng(txtOrderItem.Text), CInt(txtNumber.Text))
        Catch ex As Exception
            txtDigit.Text = ""
            MessageBox.Show("Valores inválidos" + vbNewLine + ex.Message, "Código", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    Private Sub Button2_Click(sender As Object, e As RoutedEventArgs) Handles Button2.Click
        ' True: the shipped connection string names a SQL Server Compact file. On failure
        ' LoadReport has shown its own message.
        Dim report As New ReportWindow
        If report.LoadReport(True) Then report.Show()
    End Sub
End Class

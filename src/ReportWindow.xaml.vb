' Builds a per-ticket-type usage report and shows it in the window's report viewer. One connection
' serves both queries: SQL Server Compact or SQL Server, chosen by isCe, with the configured
' connection string. It runs a grouped count of all tickets, then one count of used tickets per
' type. The filled table is bound to the embedded report, and any failure shows a message and
' returns False.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports System.Windows
Imports System.Windows.Controls
Public Class ReportWindow
    Public Function LoadReport(ByVal isCe As Boolean) As Boolean
        Dim cn As DbConnection = Nothing
        LoadReport = True
        Try
            If isCe Then
                cn = New SqlCeConnection(My.Settings.ConnectionString)
            Else
                cn = New SqlConnection(My.Settings.ConnectionString)
            End If
            cn.Open()

            ' UsedQty starts as a 0 placeholder column for the loop below; a type with 5 rows, 2
            ' of them Used = 1, goes from (5, 0) to (5, 2).
            Dim cmd As String = "SELECT TicketType, COUNT(*) AS TotalQty, 0 AS UsedQty FROM Tickets" _
                & " GROUP BY TicketType ORDER BY TicketType "
            Dim da As DbDataAdapter
            If isCe Then
                da = New SqlCeDataAdapter(cmd, CType(cn, SqlCeConnection))
            Else
                da = New SqlDataAdapter(cmd, CType(cn, SqlConnection))
            End If
            Dim dt As New DataTable
            da.Fill(dt)
            da.SelectCommand.Dispose()
            da.Dispose()
            Dim cmd2 As DbCommand

            For Each r In dt.Rows
                cmd = "SELECT COUNT(*) AS TotalQty FROM Tickets WHERE TicketType = @TicketType" _
                    & " AND Used = 1"
                If isCe Then
                    cmd2 = New SqlCeCommand(cmd, CType(cn, SqlCeConnection))
                Else
                    cmd2 = New SqlCommand(cmd, CType(cn, SqlConnection))
                End If
                ' CreateParameter yields the provider's own parameter type, so one code path
                ' serves both providers.
                Dim prm As DbParameter = cmd2.CreateParameter()
                prm.ParameterName = "@TicketType"
                prm.Value = r("TicketType")
                cmd2.Parameters.Add(prm)
                r("UsedQty") = cmd2.ExecuteScalar
                cmd2.Dispose()
            Next

            ' The name must match the data set the embedded report expects, or the report cannot
            ' find its data.
            Dim rpt As New Microsoft.Reporting.WinForms.ReportDataSource("dsUsedTickets", dt)

            Me.rptViewer.LocalReport.ReportEmbeddedResource = "TXTAccess.Report.rdlc"

            Me.rptViewer.LocalReport.DataSources.Clear()

            Me.rptViewer.LocalReport.DataSources.Add(rpt)
            Me.rptViewer.LocalReport.Refresh()
            Me.rptViewer.RefreshReport()
            Me.rptViewer.SetDisplayMode(Microsoft.Reporting.WinForms.DisplayMode.PrintLayout)
            Me.rptViewer.ZoomMode = Microsoft.Reporting.WinForms.ZoomMode.PageWidth
        Catch ex As Exception

            MessageBox.Show("Erro ao carregar relatório" + vbNewLine + ex.Message, "Relatório", MessageBoxButton.OK, MessageBoxImage.Error)
            LoadReport = False
        Finally
            ' Runs on success and failure alike; the state check skips a connection that was never
            ' opened, for instance when Open threw.
            If Not cn Is Nothing Then
                If cn.State = ConnectionState.Open Then
                    cn.Close()
                End If
            End If
        End Try


    End Function
End Class

' Plain stand-in for the ReportViewer control (Microsoft.Reporting.WinForms), a report renderer
' that no registry serves. It lays out nothing: for each DataSet of the embedded report
' definition it shows the rows of the data source of that name in a grid, with only the
' members that TXTAccess calls.
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.Linq

Public Enum DisplayMode
    PrintLayout
End Enum

Public Enum ZoomMode
    PageWidth
End Enum

Public Class ReportDataSource
    Public Sub New(ByVal name As String, ByVal value As Object)
        Me.Name = name
        Me.Value = value
    End Sub

    Public Property Name As String
    Public Property Value As Object
End Class

Public Class LocalReport
    ''' <summary>The manifest name of the report definition in the program's assembly.</summary>
    Public Property ReportEmbeddedResource As String
    Public ReadOnly Property DataSources As New List(Of ReportDataSource)

    ' The viewer reads the definition and the data sources anew on each RefreshReport.
    Public Sub Refresh()
    End Sub
End Class

Public Class ReportViewer
    Inherits Control

    Public ReadOnly Property LocalReport As New LocalReport
    <System.ComponentModel.DefaultValue(ZoomMode.PageWidth)>
    Public Property ZoomMode As ZoomMode

    ' The grids have one layout only, whatever the mode.
    Public Sub SetDisplayMode(ByVal mode As DisplayMode)
    End Sub

    Public Sub RefreshReport()
        Controls.Clear()
        Dim name As String = LocalReport.ReportEmbeddedResource
        Dim definition = If(name Is Nothing, Nothing, Assembly.GetEntryAssembly().GetManifestResourceStream(name))
        If definition Is Nothing Then
            AddItem(New Label With {.Text = "Report definition not found: " & name, .AutoSize = True})
            Return
        End If
        Using definition
            For Each dataSet In XDocument.Load(definition).Descendants().Where(Function(e) e.Name.LocalName = "DataSet")
                Dim dataSetName As String = CStr(dataSet.Attribute("Name"))
                Dim source = LocalReport.DataSources.Find(Function(s) s.Name = dataSetName)
                If source Is Nothing Then
                    AddItem(New Label With {.Text = "No data source named " & dataSetName, .AutoSize = True})
                Else
                    AddItem(New DataGridView With {.DataSource = source.Value, .ReadOnly = True, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells})
                End If
            Next
        End Using
    End Sub

    Private Sub AddItem(ByVal item As Control)
        item.Dock = DockStyle.Top
        Controls.Add(item)
        item.BringToFront()
    End Sub
End Class

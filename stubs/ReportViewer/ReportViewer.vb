' Stand-in for Microsoft.Reporting.WinForms (ReportViewer), which is not served here and is a
' renderer. Only what LogReport and its designer call. RefreshReport reads the embedded .rdlc
' for its table's columns (header text and =Fields!Name.Value) and shows the report parameters'
' values as the title above the rows of the data source that the report's data set names.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Drawing
Imports System.Xml.Linq

Namespace Microsoft.Reporting.WinForms
    Public Enum DisplayMode
        Normal = 0
        PrintLayout = 1
    End Enum

    Public Class ReportDataSource
        Public Property Name As String
        Public Property Value As Object
    End Class

    Public Class ReportParameter
        Public Property Name As String
        Public ReadOnly Property Values As New StringCollection()
    End Class

    Public Class ReportDataSourceCollection
        Inherits Collection(Of ReportDataSource)
    End Class

    Public Class LocalReport
        Public ReadOnly Property DataSources As New ReportDataSourceCollection()
        Public Property ReportEmbeddedResource As String
        Friend ReadOnly Parameters As New List(Of ReportParameter)

        Public Sub SetParameters(parameters As IEnumerable(Of ReportParameter))
            For Each parameter In parameters
                Me.Parameters.RemoveAll(Function(p) p.Name = parameter.Name)
                Me.Parameters.Add(parameter)
            Next
        End Sub

        ''' <summary>
        ''' The report definition, from the loaded assembly that embeds ReportEmbeddedResource.
        ''' </summary>
        Friend Function Definition() As XDocument
            For Each assembly In AppDomain.CurrentDomain.GetAssemblies()
                If assembly.IsDynamic Then Continue For
                Dim stream = assembly.GetManifestResourceStream(ReportEmbeddedResource)
                If stream IsNot Nothing Then
                    Using stream
                        Return XDocument.Load(stream)
                    End Using
                End If
            Next
            Throw New InvalidOperationException("The report definition '" & ReportEmbeddedResource & "' has not been specified")
        End Function
    End Class

    Public Class ReportViewer
        Inherits UserControl

        Public ReadOnly Property LocalReport As New LocalReport()
        Public ReadOnly Property DisplayMode As DisplayMode = DisplayMode.Normal
        Friend ReadOnly Title As New Label() With {.Dock = DockStyle.Top, .Height = 30, .Font = New Font(FontFamily.GenericSansSerif, 12)}
        Friend ReadOnly Table As New DataGridView() With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AutoGenerateColumns = False, .RowHeadersVisible = False}

        Public Sub New()
            Controls.Add(Table)
            Controls.Add(Title)
        End Sub

        ''' <summary>
        ''' SetDisplayMode only stores the mode here; the real ReportViewer switches to a
        ''' print-layout view.
        ''' </summary>
        Public Sub SetDisplayMode(mode As DisplayMode)
            _DisplayMode = mode
        End Sub

        ''' <summary>
        ''' ReportViewer processes the report in the background; here the columns and rows are set
        ''' before the call returns.
        ''' </summary>
        Public Sub RefreshReport()
            Dim report = LocalReport.Definition()
            Dim ns = report.Root.Name.Namespace
            Title.Text = String.Join(" ", LocalReport.Parameters.SelectMany(Function(p) p.Values.Cast(Of String)()))
            Dim tablix = report.Descendants(ns + "Tablix").First()
            Dim rows = tablix.Descendants(ns + "TablixRow").ToList()
            Dim headers = rows.First().Descendants(ns + "Value").Select(Function(v) v.Value).ToList()
            ' Only the first Tablix is shown here, with headers from its first row and fields from
            ' its last row, so =Fields!Name.Value binds the column Name.
            Dim fields = rows.Last().Descendants(ns + "Value").Select(Function(v) v.Value.Replace("=Fields!", "").Replace(".Value", "")).ToList()
            Table.Columns.Clear()
            For i As Integer = 0 To fields.Count - 1
                Table.Columns.Add(New DataGridViewTextBoxColumn() With {.HeaderText = headers(i), .DataPropertyName = fields(i)})
            Next
            Dim dataSetName = tablix.Element(ns + "DataSetName").Value
            Table.DataSource = LocalReport.DataSources.First(Function(d) d.Name = dataSetName).Value
        End Sub
    End Class
End Namespace

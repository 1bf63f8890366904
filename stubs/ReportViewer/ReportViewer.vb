' Stand-in for Microsoft.Reporting.WinForms (Microsoft.ReportViewer.WinForms.dll), the report
' renderer, which is not served here. Only the members the program calls. The .rdlc layouts are not
' drawn: ReportPath is only recorded, and RefreshReport shows the report's name, its parameters and
' each data source's rows in grids.

Namespace Microsoft.Reporting.WinForms

    Public Class ReportViewer
        Inherits UserControl

        Private ReadOnly mLocalReport As New LocalReport
        Private ReadOnly mServerReport As New ServerReport
        Private ReadOnly lblTitle As New Label
        Private ReadOnly tabData As New TabControl

        Public Property DocumentMapWidth As Integer

        Public Sub New()
            lblTitle.Dock = DockStyle.Top
            lblTitle.Height = 20
            tabData.Dock = DockStyle.Fill
            Controls.Add(tabData)
            Controls.Add(lblTitle)
        End Sub

        Public ReadOnly Property LocalReport As LocalReport
            Get
                Return mLocalReport
            End Get
        End Property

        Public ReadOnly Property ServerReport As ServerReport
            Get
                Return mServerReport
            End Get
        End Property

        ' Shows the report name, the parameters and one grid per data source.
        Public Sub RefreshReport()
            Clear()
            lblTitle.Text = mLocalReport.DisplayName
            If lblTitle.Text = "" AndAlso mLocalReport.ReportPath <> "" Then
                lblTitle.Text = IO.Path.GetFileName(mLocalReport.ReportPath.Replace("\", "/"))
            End If
            Dim tblParams As New DataTable("Parameters")
            tblParams.Columns.Add("Name")
            tblParams.Columns.Add("Value")
            For Each p As ReportParameter In mLocalReport.Parameters
                tblParams.Rows.Add(p.Name, p.Value)
            Next
            AddGrid("Parameters", tblParams)
            For Each rds As ReportDataSource In mLocalReport.DataSources
                If TypeOf rds.Value Is DataTable OrElse TypeOf rds.Value Is IList OrElse rds.Value Is Nothing Then
                    AddGrid(rds.Name, rds.Value)
                ElseIf TypeOf rds.Value Is IEnumerable Then
                    AddGrid(rds.Name, New ArrayList(CType(rds.Value, IEnumerable).Cast(Of Object)().ToArray()))
                End If
            Next
        End Sub

        Private Sub AddGrid(ByVal title As String, ByVal rows As Object)
            Dim page As New TabPage(title)
            Dim grid As New DataGridView
            grid.Name = title
            grid.Dock = DockStyle.Fill
            grid.ReadOnly = True
            grid.AllowUserToAddRows = False
            page.Controls.Add(grid)
            tabData.TabPages.Add(page)
            grid.DataSource = rows
        End Sub

        ' Empties what is shown; the report's settings stay.
        Public Sub Clear()
            lblTitle.Text = ""
            tabData.TabPages.Clear()
        End Sub
    End Class

    Public Class LocalReport
        Private ReadOnly mDataSources As New ReportDataSourceCollection
        Private ReadOnly mParameters As New ParameterCollection

        ' Only recorded: the layouts are not drawn.
        Public Property ReportPath As String = ""
        Public Property DisplayName As String = ""

        Public ReadOnly Property DataSources As ReportDataSourceCollection
            Get
                Return mDataSources
            End Get
        End Property

        ' The parameters set so far (shown by RefreshReport).
        Public ReadOnly Property Parameters As ParameterCollection
            Get
                Return mParameters
            End Get
        End Property

        ' A parameter set again under the same name replaces the earlier value.
        Public Sub SetParameters(ByVal parameters As IEnumerable(Of ReportParameter))
            For Each p As ReportParameter In parameters
                If p Is Nothing Then Continue For
                For i As Integer = mParameters.Count - 1 To 0 Step -1
                    If String.Equals(mParameters(i).Name, p.Name, StringComparison.OrdinalIgnoreCase) Then mParameters.RemoveAt(i)
                Next
                mParameters.Add(p)
            Next
        End Sub
    End Class

    Public Class ServerReport
        Public Property BearerToken As String
    End Class

    Public Class ReportDataSource
        Public Property Name As String = ""
        ' A DataTable, or any list of rows.
        Public Property Value As Object
    End Class

    Public Class ReportDataSourceCollection
        Inherits Collection(Of ReportDataSource)
    End Class

    Public Class ReportParameter
        Private ReadOnly mName As String
        Private ReadOnly mValue As String

        Public Sub New(ByVal name As String, ByVal value As String)
            mName = name
            mValue = value
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property

        Public ReadOnly Property Value As String
            Get
                Return mValue
            End Get
        End Property
    End Class

    Public Class ParameterCollection
        Inherits Collection(Of ReportParameter)
    End Class

End Namespace

' Stand-in for Excel's ChartObjects, ChartObject, Chart, SeriesCollection, Series and Axis (Excel,
' a host program, can't be had here). Charts are recorded with their source and settings;
' nothing is drawn.

Namespace Microsoft.Office.Interop.Excel

    Public Class ChartObjects
        Implements IEnumerable
        Friend ReadOnly List As New List(Of ChartObject)

        Public Function Add(ByVal Left As Double, ByVal Top As Double, ByVal Width As Double, ByVal Height As Double) As ChartObject
            Dim co As New ChartObject With {.Left = Left, .Top = Top, .Width = Width, .Height = Height, .Name = "Chart " & (List.Count + 1)}
            List.Add(co)
            Return co
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Object) As ChartObject
            Get
                If TypeOf Index Is String Then Return List.First(Function(c) c.Name = CStr(Index))
                Return List(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToList().GetEnumerator()
        End Function
    End Class

    Public Class ChartObject
        Public Property Name As String
        Public Property Left As Double
        Public Property Top As Double
        Public Property Width As Double
        Public Property Height As Double
        Public ReadOnly Property Chart As New Chart

        ''' <summary>
        ''' Returns True but leaves the chart in ChartObjects, where Excel removes it.
        ''' </summary>
        Public Function Delete() As Object
            Return True
        End Function
    End Class

    ''' <summary>Excel's _Chart interface; Chart adds nothing to it here.</summary>
    Public Class _Chart
        Private ReadOnly _series As New List(Of Series)
        Private ReadOnly _axes As New Dictionary(Of Integer, Axis)
        Public Property ChartType As Object = XlChartType.xlColumnClustered
        Public Property HasTitle As Boolean
        Public Property HasLegend As Boolean = True
        Public Property ChartStyle As Object
        Public Property Source As Range
        Public ReadOnly Property ChartTitle As New ChartTitle
        Public ReadOnly Property Legend As New Legend

        ''' <summary>One series for each column of the source after the first (the categories).</summary>
        Public Sub SetSourceData(ByVal Source As Range, Optional ByVal PlotBy As Object = Nothing)
            Me.Source = Source
            _series.Clear()
            ' PlotBy is ignored: series are always taken by column and named from the source's
            ' first row.
            For c As Integer = Source.C1 + 1 To Source.C2
                _series.Add(New Series With {.Name = Convert.ToString(New Range(Source.Worksheet, Source.R1, c, Source.R1, c).Value)})
            Next
        End Sub

        Public Function SeriesCollection(Optional ByVal Index As Object = Nothing) As Object
            If Not WorkbookFile.Given(Index) Then Return _series
            Do While _series.Count < CInt(Index)
                _series.Add(New Series)
            Loop
            Return _series(CInt(Index) - 1)
        End Function

        Public Function Axes(Optional ByVal Type As Object = Nothing, Optional ByVal AxisGroup As XlAxisGroup = XlAxisGroup.xlPrimary) As Object
            Dim t As Integer = If(WorkbookFile.Given(Type), CInt(Type), CInt(XlAxisType.xlValue))
            If Not _axes.ContainsKey(t) Then _axes(t) = New Axis
            Return _axes(t)
        End Function

        ''' <summary>
        ''' The body is empty, so no labels are recorded.
        ''' </summary>
        Public Sub ApplyDataLabels(Optional ByVal Type As Object = Nothing)
        End Sub

        Public Function Export(ByVal Filename As String, Optional ByVal FilterName As Object = Nothing, Optional ByVal Interactive As Object = Nothing) As Boolean
            ' Writes no file and returns False, where Excel saves the chart as an image.
            Return False
        End Function
    End Class

    Public Class Chart
        Inherits _Chart
    End Class

    Public Class ChartTitle
        Public Property Text As String
    End Class

    Public Class Legend
        Public Property Width As Double
        Public Property Height As Double
        Public Property Left As Double
        Public Property Top As Double
        Public Property Position As Object
    End Class

    Public Class Series
        Private ReadOnly _fmt As New Dictionary(Of String, Object)
        Public Property Name As String
        Public Property Values As Object
        Public Property XValues As Object

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Nothing, _fmt)
            End Get
        End Property
    End Class

    Public Class Axis
        Public Property MinimumScale As Double
        Public Property MaximumScale As Double
        Public Property MajorUnit As Double
        Public Property MinorUnit As Double
        Public Property HasTitle As Boolean
        Public Property MinimumScaleIsAuto As Boolean = True
        Public Property MaximumScaleIsAuto As Boolean = True
    End Class
End Namespace

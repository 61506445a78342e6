' Stand-in for the chart control of System.Windows.Forms.DataVisualization, whose copy in Mono
' leaves ChartArea.AxisX empty. It keeps the members the dashboard calls and draws each series'
' points plainly, as one labelled bar per point, whatever the chart type.
Imports System.Collections.ObjectModel

Namespace Global.System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Column
        Pie
    End Enum

    Public Class Chart
        Inherits Control

        Public ReadOnly Property ChartAreas As New List(Of ChartArea)
        Public ReadOnly Property Legends As New List(Of Legend)
        Public ReadOnly Property Series As SeriesCollection

        Public Sub New()
            Series = New SeriesCollection(Me)
            DoubleBuffered = True
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim points = Series.SelectMany(Function(s) s.Points.Select(Function(p) (s, p))).ToList()
            If points.Count = 0 Then Return
            Dim max = Math.Max(points.Max(Function(sp) sp.p.Value), 1)
            Dim rowH = Math.Max(Math.Min(28, (Height - 10) \ points.Count), 12)
            For i = 0 To points.Count - 1
                Dim s = points(i).s, p = points(i).p
                Dim y = 5 + i * rowH
                Using brush As New SolidBrush(If(s.Color.IsEmpty, Color.SteelBlue, s.Color))
                    e.Graphics.FillRectangle(brush, 120, y, CSng((Width - 240) * p.Value / max), rowH - 4)
                End Using
                e.Graphics.DrawString(p.Label, Font, Brushes.Black, 5, y)
                ' Every point's value is drawn here whatever IsValueShownAsLabel says, whereas the
                ' real chart shows values as labels only when it is True.
                e.Graphics.DrawString(String.Format(If(s.LabelFormat, "{0}"), p.Value), Font, Brushes.Black, Width - 115, y)
            Next
        End Sub
    End Class

    Public Class SeriesCollection
        Inherits Collection(Of Series)
        Private ReadOnly _chart As Chart

        Public Sub New(chart As Chart)
            _chart = chart
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Series)
            item.Points.Chart = _chart
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Public Class Series
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public Property Name As String
        Public Property ChartType As SeriesChartType
        Public Property IsValueShownAsLabel As Boolean
        Public Property LabelFormat As String
        Public Property Color As Color
        Public Property Legend As String
        Public ReadOnly Property Points As New DataPointCollection()
    End Class

    Public Class DataPoint
        Public Property Label As String
        Public Property Value As Double
    End Class

    Public Class DataPointCollection
        Inherits List(Of DataPoint)
        Friend Property Chart As Chart

        ''' <summary>
        ''' AddXY returns nothing here, whereas the real method returns the index of the added
        ''' point.
        ''' </summary>
        Public Sub AddXY(x As Object, y As Double)
            Add(New DataPoint With {.Label = Convert.ToString(x), .Value = y})
            Chart?.Invalidate()
        End Sub

        Public Shadows Sub Clear()
            MyBase.Clear()
            Chart?.Invalidate()
        End Sub
    End Class

    Public Class ChartArea
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public Property Name As String
        Public Property BackColor As Color
        Public ReadOnly Property AxisX As New Axis()
        Public ReadOnly Property AxisY As New Axis()
    End Class

    Public Class Axis
        Public ReadOnly Property MajorGrid As New Grid()
        Public ReadOnly Property LabelStyle As New LabelStyle()
    End Class

    Public Class Grid
        Public Property Enabled As Boolean = True
        Public Property LineColor As Color
    End Class

    Public Class LabelStyle
        Public Property Font As Font
    End Class

    Public Class Legend
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public Property Name As String
        Public Property Font As Font
    End Class
End Namespace

' Stand-in for the Office Web Components chart control: the chart objects chartCLs fills, drawn
' with System.Drawing as columns, lines or a pie into the picture file ExportPicture is asked for.
Imports System.Drawing
Imports System.Drawing.Imaging

Public Enum ChartDimensionsEnum
    chDimCategories = 1
    chDimValues = 2
End Enum

Public Enum ChartAxisTypeEnum
    chCategoryAxis = 0
    chValueAxis = 1
End Enum

Public Class OWCFont
    Public Property Name As String = "Arial"
    Public Property Size As Single = 9
    Public Property Bold As Boolean
    Public Property Italic As Boolean
    Public Property Underline As Boolean
    Public Property Color As String = "#000000"

    Friend Function Make() As Font
        Return New Font(Name, Size, CType(If(Bold, FontStyle.Bold, 0) Or If(Italic, FontStyle.Italic, 0) Or If(Underline, FontStyle.Underline, 0), FontStyle))
    End Function

    Friend Function Brush() As Brush
        Return New SolidBrush(ColorTranslator.FromHtml(Color))
    End Function
End Class

Public Class WCTitle
    Public Property Caption As String = ""
    Public ReadOnly Property Font As New OWCFont
End Class

Public Class WCLegend
    Public Property Position As Integer
    Public ReadOnly Property Font As New OWCFont
End Class

Public Class WCDataLabels
    Public Property HasValue As Boolean
    Public Property HasPercentage As Boolean
    Public Property HasCategoryName As Boolean
    Public Property HasSeriesName As Boolean
    Public Property Position As Integer
End Class

Public Class WCDataLabelsCollection
    Inherits List(Of WCDataLabels)

    Public Overloads Function Add() As WCDataLabels
        Dim d As New WCDataLabels
        MyBase.Add(d)
        Return d
    End Function
End Class

Public Class WCSeries
    Public Property Caption As String = ""
    Friend Categories As Object() = {}
    Friend Values As Object() = {}
    Public ReadOnly Property DataLabelsCollection As New WCDataLabelsCollection

    Public Sub SetData(ByVal Dimension As ChartDimensionsEnum, ByVal DataSourceIndex As Integer, ByVal Data As Object())
        If Dimension = ChartDimensionsEnum.chDimCategories Then Categories = Data Else Values = Data
    End Sub

    Friend Function Value(ByVal i As Integer) As Double
        Return If(i < Values.Length AndAlso IsNumeric(Values(i)), CDbl(Values(i)), 0)
    End Function

    Friend Function Label(ByVal i As Integer, ByVal percent As Double) As String
        Dim l = DataLabelsCollection.FirstOrDefault()
        If l Is Nothing Then Return ""
        Return String.Join(" ", {If(l.HasSeriesName, Caption, ""), If(l.HasCategoryName AndAlso i < Categories.Length, CStr(Categories(i)), ""),
                                  If(l.HasValue, CStr(Value(i)), ""), If(l.HasPercentage, Format(percent, "0%"), "")}.Where(Function(s) s <> ""))
    End Function
End Class

Public Class WCSeriesCollection
    Inherits List(Of WCSeries)

    Public Overloads Function Add() As WCSeries
        Dim s As New WCSeries
        MyBase.Add(s)
        Return s
    End Function
End Class

Public Class WCAxis
    Public Property Type As ChartAxisTypeEnum
    Public Property MajorUnit As Double
    Public Property HasTitle As Boolean
    Public ReadOnly Property Title As New WCTitle
    Public Property HasAutoMajorUnit As Boolean
    Public Property HasAutoMinorUnit As Boolean
    Public Property HasMajorGridlines As Boolean
    Public Property HasMinorGridlines As Boolean
End Class

' Chart types as numbered by the component: 6 to 17 lines, 18 to 20 and 32, 33 pies; others columns.
Public Class WCChart
    Public Property Type As Integer
    Public ReadOnly Property SeriesCollection As New WCSeriesCollection
    Public Property HasTitle As Boolean
    Public ReadOnly Property Title As New WCTitle
    Public Property HasLegend As Boolean
    Public ReadOnly Property Legend As New WCLegend
    Public ReadOnly Property Axes As New List(Of WCAxis) From {New WCAxis With {.Type = ChartAxisTypeEnum.chCategoryAxis}, New WCAxis With {.Type = ChartAxisTypeEnum.chValueAxis}}

    Private Shared ReadOnly Palette As Color() = {Color.SteelBlue, Color.IndianRed, Color.OliveDrab, Color.Goldenrod, Color.MediumPurple, Color.Teal, Color.Chocolate, Color.SlateGray}

    Friend Sub Draw(ByVal g As Graphics, ByVal area As Rectangle)
        Dim f As New Font("Arial", 8)
        If HasTitle Then
            Dim tf = Title.Font.Make()
            g.DrawString(Title.Caption, tf, Title.Font.Brush(), area.Left + (area.Width - g.MeasureString(Title.Caption, tf).Width) / 2, area.Top)
            area = Rectangle.FromLTRB(area.Left, area.Top + CInt(tf.GetHeight(g)) + 4, area.Right, area.Bottom)
        End If
        Dim pie = (Type >= 18 AndAlso Type <= 20) OrElse Type = 32 OrElse Type = 33
        Dim first = If(SeriesCollection.FirstOrDefault(), New WCSeries)
        Dim names = If(pie, first.Categories.Select(Function(c) CStr(c)), SeriesCollection.Select(Function(s) s.Caption)).ToArray()
        If HasLegend Then
            Dim lf = Legend.Font.Make(), h = CInt(lf.GetHeight(g)) + 2
            Dim w = CInt(names.Select(Function(t) g.MeasureString(t, lf).Width).DefaultIfEmpty(0).Max()) + h + 6
            For i = 0 To names.Length - 1
                g.FillRectangle(New SolidBrush(Palette(i Mod Palette.Length)), area.Right - w, area.Top + i * h + 2, h - 4, h - 4)
                g.DrawString(names(i), lf, Legend.Font.Brush(), area.Right - w + h, area.Top + i * h)
            Next
            area = Rectangle.FromLTRB(area.Left, area.Top, area.Right - w - 4, area.Bottom)
        End If
        If pie Then
            Dim total = Enumerable.Range(0, first.Values.Length).Sum(Function(i) Math.Abs(first.Value(i)))
            Dim d = Math.Min(area.Width, area.Height) - 20, a As Single = -90
            If d <= 0 OrElse total = 0 Then Exit Sub
            Dim box As New Rectangle(area.Left + (area.Width - d) \ 2, area.Top + (area.Height - d) \ 2, d, d)
            For i = 0 To first.Values.Length - 1
                Dim sweep = CSng(360 * Math.Abs(first.Value(i)) / total), mid = (a + sweep / 2) * Math.PI / 180
                g.FillPie(New SolidBrush(Palette(i Mod Palette.Length)), box, a, sweep)
                g.DrawString(first.Label(i, Math.Abs(first.Value(i)) / total), f, Brushes.Black, CSng(box.Left + d / 2 + Math.Cos(mid) * d / 3), CSng(box.Top + d / 2 + Math.Sin(mid) * d / 3))
                a += sweep
            Next
            Exit Sub
        End If
        ' Value scale from the data, with 0 always in range; gridlines every MajorUnit or a fifth.
        Dim n = SeriesCollection.Select(Function(s) s.Values.Length).DefaultIfEmpty(0).Max()
        Dim all = SeriesCollection.SelectMany(Function(s) Enumerable.Range(0, s.Values.Length).Select(Function(i) s.Value(i))).ToList()
        Dim hi = Math.Max(0, all.DefaultIfEmpty(0).Max()), lo = Math.Min(0, all.DefaultIfEmpty(0).Min())
        If hi = lo Then hi = lo + 1
        Dim plot = Rectangle.FromLTRB(area.Left + 40, area.Top + 4, area.Right - 4, area.Bottom - 18)
        If n = 0 OrElse plot.Width <= 0 OrElse plot.Height <= 0 Then Exit Sub
        Dim y = Function(v As Double) CSng(plot.Bottom - (v - lo) / (hi - lo) * plot.Height)
        Dim va = Axes(1), unit = If(va.MajorUnit > 0, va.MajorUnit, (hi - lo) / 5)
        For v = lo To hi + unit / 2 Step unit
            If va.HasMajorGridlines Then g.DrawLine(Pens.LightGray, plot.Left, y(v), plot.Right, y(v))
            g.DrawString(Format(v, "0.##"), f, Brushes.Black, area.Left, y(v) - 6)
        Next
        g.DrawLine(Pens.Black, plot.Left, y(0), plot.Right, y(0))
        g.DrawLine(Pens.Black, plot.Left, plot.Top, plot.Left, plot.Bottom)
        Dim slot = plot.Width / n, line = Type >= 6 AndAlso Type <= 17
        For i = 0 To n - 1
            If i < first.Categories.Length Then g.DrawString(CStr(first.Categories(i)), f, Brushes.Black, plot.Left + i * slot + 2, plot.Bottom + 2)
        Next
        For s = 0 To SeriesCollection.Count - 1
            Dim sr = SeriesCollection(s), c = Palette(s Mod Palette.Length), bw = slot * 0.8 / SeriesCollection.Count
            For i = 0 To sr.Values.Length - 1
                Dim x = CSng(plot.Left + i * slot + If(line, slot / 2, slot * 0.1 + s * bw)), v = sr.Value(i)
                If line Then
                    If i > 0 Then g.DrawLine(New Pen(c, 2), CSng(x - slot), y(sr.Value(i - 1)), x, y(v))
                Else
                    g.FillRectangle(New SolidBrush(c), x, Math.Min(y(v), y(0)), CSng(bw), Math.Abs(y(v) - y(0)))
                End If
                g.DrawString(sr.Label(i, 0), f, Brushes.Black, x, y(v) - 12)
            Next
        Next
    End Sub
End Class

Public Class WCCharts
    Inherits List(Of WCChart)

    Public Overloads Function Add() As WCChart
        Dim c As New WCChart
        MyBase.Add(c)
        Return c
    End Function
End Class

Public Class WCWebChart
    Public ReadOnly Property Charts As New WCCharts

    ' Writes the charts, stacked, as a picture of Width by Height pixels; FilterName names the
    ' format ("gif", "png", "jpg"). Drawn in memory, then written at once with the file shared, so
    ' another writer of the same name at the same moment does not fail.
    Public Function ExportPicture(ByVal FileName As String, Optional ByVal FilterName As String = "gif", Optional ByVal Width As Integer = 400, Optional ByVal Height As Integer = 300) As Boolean
        Using bmp As New Bitmap(Width, Height), g = Graphics.FromImage(bmp), ms As New IO.MemoryStream
            g.Clear(Color.White)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim h = Height \ Math.Max(1, Charts.Count)
            For i = 0 To Charts.Count - 1
                Charts(i).Draw(g, New Rectangle(4, i * h + 4, Width - 8, h - 8))
            Next
            bmp.Save(ms, If(LCase(FilterName) = "png", ImageFormat.Png, If(LCase(FilterName) Like "jp*g", ImageFormat.Jpeg, ImageFormat.Gif)))
            Using fs As New IO.FileStream(FileName, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.ReadWrite)
                ms.WriteTo(fs)
            End Using
        End Using
        Return True
    End Function
End Class

Public Class ChartSpace
    Inherits WCWebChart
End Class

Public Class ChartSpaceClass
    Inherits ChartSpace
End Class

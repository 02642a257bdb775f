' Stand-in for the blong.WebControls chart control, which no registry serves: the members that
' WebForm1 and its markup use. It draws the chart with System.Drawing into an <img> data: URI.
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls

<ParseChildren(True, "Items")>
Public Class WebChart
    Inherits WebControl

    Public Enum ChartType
        Bar
        Pie
    End Enum

    Public Enum ChartFormat
        Percent
        Discrete
    End Enum

    Public Enum LineStyle
        None
        Horizontal
        Numbered
        Both = Horizontal Or Numbered
    End Enum

    Public Enum PieDiameter
        Smallest
        Small
        MediumSmall
        Medium
        MediumLarge
        Large
        Largest
    End Enum

    Public Enum PieThickness
        None = 0
        Thick2 = 2
        Thick4 = 4
        Thick8 = 8
        Thick16 = 16
        Thick32 = 32
    End Enum

    Public Property Type As ChartType
    Public Property Format As ChartFormat
    Public Property GridLines As LineStyle
    Public Property Diameter As PieDiameter
    Public Property Thickness As PieThickness
    Public Property ColorPrimary As Color
    Public Property ColorAlternate As Color
    Public Property Title As String = ""
    Public Property OutlineBars As Boolean
    Public Property ShowLegend As Boolean
    Public Property ShowValues As Boolean

    ''' <summary>The items charted, each a label (Text) and a number (Value).</summary>
    <PersistenceMode(PersistenceMode.InnerDefaultProperty)>
    Public ReadOnly Property Items As New ListItemCollection

    Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
        Get
            Return HtmlTextWriterTag.Img
        End Get
    End Property

    Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
        MyBase.AddAttributesToRender(writer)
        writer.AddAttribute(HtmlTextWriterAttribute.Alt, Title)
        writer.AddAttribute(HtmlTextWriterAttribute.Src, "data:image/png;base64," & Convert.ToBase64String(Draw()))
    End Sub

    ''' <summary>Draws Items as the properties set, a bar or slice an item, into a PNG.</summary>
    Private Function Draw() As Byte()
        Dim n = Items.Count, total, max As Double
        For Each item As ListItem In Items
            total += Val(item.Value)
        Next
        Dim shown = Function(i As Integer) Val(Items(i).Value) * If(Format = ChartFormat.Percent, 100 / total, 1)
        Dim label = Function(v As Double) v.ToString("0.#") & If(Format = ChartFormat.Percent, "%", "")
        Dim brush = Function(i As Integer, dark As Boolean)
                        Dim c = If(i Mod 2 = 0, ColorPrimary, ColorAlternate)
                        Return New SolidBrush(If(dark, Color.FromArgb(c.R \ 2, c.G \ 2, c.B \ 2), c))
                    End Function
        Using bmp As New Bitmap(440, 320), g = Graphics.FromImage(bmp), font As New Font(FontFamily.GenericSansSerif, 9), ms As New IO.MemoryStream
            g.Clear(Color.White)
            g.DrawString(Title, New Font(font.FontFamily, 12, FontStyle.Bold), Brushes.Black, 10, 8)
            Dim top = If(Title = "", 10, 34), right = If(ShowLegend, 330, 430)
            For i = 0 To If(ShowLegend, n - 1, -1)
                g.FillRectangle(brush(i, False), 340, top + 20 * i, 12, 12)
                g.DrawString(Items(i).Text, font, Brushes.Black, 356, top + 20 * i - 1)
            Next
            If Type = ChartType.Bar Then
                For i = 0 To n - 1
                    max = Math.Max(max, shown(i))
                Next
                Dim left = 45, bottom = 300, height = bottom - top - 15, slot = (right - left) / n
                For k = 1 To 5
                    Dim y = CSng(bottom - height * k / 5)
                    If GridLines And LineStyle.Horizontal Then g.DrawLine(Pens.Gray, left, y, right, y)
                    If GridLines And LineStyle.Numbered Then g.DrawString(label(max * k / 5), font, Brushes.Black, New RectangleF(0, y - 7, left - 4, 14), New StringFormat With {.Alignment = StringAlignment.Far})
                Next
                For i = 0 To n - 1
                    Dim barHeight = CSng(height * shown(i) / max)
                    Dim r As New RectangleF(CSng(left + slot * (i + 0.2)), bottom - barHeight, CSng(slot * 0.6), barHeight)
                    g.FillRectangle(brush(i, False), r)
                    If OutlineBars Then g.DrawRectangle(Pens.Black, r.X, r.Y, r.Width, r.Height)
                    If ShowValues Then g.DrawString(label(shown(i)), font, Brushes.Black, r.X, r.Y - 15)
                Next
                g.DrawLines(Pens.Black, {New Point(left, top), New Point(left, bottom), New Point(right, bottom)})
            Else
                Dim d = 60 + 30 * Diameter, x = (10 + right - d) \ 2, y = (top + 310 - Thickness - d) \ 2
                For dy = Thickness To 0 Step -1
                    Dim start = -90.0F
                    For i = 0 To n - 1
                        Dim sweep = CSng(360 * Val(Items(i).Value) / total), a = (start + sweep / 2) * Math.PI / 180
                        g.FillPie(brush(i, dy > 0), x, y + dy, d, d, start, sweep)
                        If dy = 0 AndAlso OutlineBars Then g.DrawPie(Pens.Black, x, y, d, d, start, sweep)
                        If dy = 0 AndAlso ShowValues Then g.DrawString(label(shown(i)), font, Brushes.Black, CSng(x + d / 2 - 12 + d * Math.Cos(a) / 3), CSng(y + d / 2 - 7 + d * Math.Sin(a) / 3))
                        start += sweep
                    Next
                Next
            End If
            bmp.Save(ms, Imaging.ImageFormat.Png)
            Return ms.ToArray()
        End Using
    End Function

End Class

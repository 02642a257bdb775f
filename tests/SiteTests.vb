Imports System.Collections.Specialized
Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Starts the site with run.sh on a port of its own and stops it with TERM afterwards.</summary>
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' The port is fixed here and must match the PORT value handed to run.sh in the constructor,
    ''' because every request goes to this address.
    ''' </summary>
    Public Const Url As String = "http://127.0.0.1:8097/WebForm1.aspx"
    Private ReadOnly server As Process

    Public Sub New()
        ' The script is found by climbing four folders up from the test binary folder, so the
        ' tests depend on that output depth. Shell execute is off so that EnvironmentVariables can
        ' be set.
        Dim start As New ProcessStartInfo("bash", IO.Path.GetFullPath(AppDomain.CurrentDomain.BaseDirectory & "/../../../../run.sh")) With {.UseShellExecute = False}
        start.EnvironmentVariables("PORT") = "8097"
        server = Process.Start(start)
        Dim deadline = DateTime.Now.AddMinutes(3)
        Do
            Try
                Open()
                Exit Do
            Catch ex As WebException When DateTime.Now < deadline AndAlso Not server.HasExited
                Threading.Thread.Sleep(1000)
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Each call uses a new WebClient that keeps no cookies, so every Open is a plain first-visit
    ''' GET.
    ''' </summary>
    Public Function Open() As String
        Return New WebClient().DownloadString(Url)
    End Function

    ''' <summary>Posts the form of the page given with the choices given, as a browser does.</summary>
    Public Function Post(page As String, ParamArray choices() As String) As String
        Dim form As New NameValueCollection
        ' Copies the hidden fields whose names begin with two underscores, such as view state, so
        ' the server treats the post as a postback. Only tags whose attributes run name, id, value
        ' with id equal to name are matched.
        For Each m As Match In Regex.Matches(page, "name=""(__\w+)"" id=""\1"" value=""([^""]*)""")
            form(m.Groups(1).Value) = m.Groups(2).Value
        Next
        ' Choices come as name and value pairs, so an odd count throws on the last name. A later
        ' pair overwrites an earlier one of the same name, which lets Pixels override the defaults
        ' in Form.
        For i = 0 To choices.Length - 1 Step 2
            form(choices(i)) = choices(i + 1)
        Next
        form("submit") = "Draw"
        Return Text.Encoding.UTF8.GetString(New WebClient().UploadValues(Url, form))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stops the server with the kill command and then waits up to 30 seconds for it to exit.
        Process.Start("kill", "-TERM " & server.Id).WaitForExit()
        server.WaitForExit(30000)
    End Sub
End Class

''' <summary>
''' xUnit builds one Site for all tests in this class, so the server starts only once.
''' </summary>
Public Class SiteTests
    Implements IClassFixture(Of Site)

    Private ReadOnly site As Site
    Private Shared ReadOnly Form() As String = {"type", "Pie", "gridlines", "Both", "piesize", "5", "piethickness", "16",
        "pColor", "Red", "aColor", "Blue", "Title", "", "outlines", "False", "showlegend", "False", "barvalues", "False"}

    Public Sub New(site As Site)
        Me.site = site
    End Sub

    ''' <summary>The value chosen in the select list or radio list of that name.</summary>
    Private Shared Function Chosen(page As String, name As String) As String
        ' The match runs from the name to the first closing select or span tag, so a radio list is
        ' found only when a span closes it.
        Dim list = Regex.Match(page, "name=""" & name & """[\s\S]*?</(select|span)>").Value
        ' One alternative matches a selected option, the other a checked radio input. Only one
        ' group fills, so joining them gives the value, or an empty string when nothing is chosen.
        Dim m = Regex.Match(list, "selected=""selected"" value=""([^""]*)""|value=""([^""]*)"" checked")
        Return m.Groups(1).Value & m.Groups(2).Value
    End Function

    <Fact>
    Public Sub FirstVisitFillsBothColourListsAndPreselectsTheChartsColours()
        Dim page = site.Open()
        Dim names = [Enum].GetNames(GetType(Drawing.KnownColor))
        For Each list In {"pColor", "aColor"}
            Dim block = Regex.Match(page, "<select name=""" & list & """[\s\S]*?</select>").Value
            ' Both lists must hold every KnownColor name, once each and in enum order.
            Assert.Equal(names, Regex.Matches(block, "value=""([^""]*)""").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
        Next
        Assert.Equal("Navy", Chosen(page, "pColor"))
        Assert.Equal("Orange", Chosen(page, "aColor"))
    End Sub

    <Fact>
    Public Sub PostbackWithAnEmptyTitleKeepsEveryChoice()
        Dim page = site.Post(site.Open(), Form)
        For i = 0 To Form.Length - 1 Step 2
            If Form(i) <> "Title" Then Assert.Equal(Form(i + 1), Chosen(page, Form(i)))
        Next
        Assert.Matches("<input type=""text"" name=""Title""", page)
    End Sub

    ''' <summary>Counts the red, blue and white pixels of the chart drawn for the form with those choices.</summary>
    Private Function Pixels(ParamArray choices() As String) As Integer()
        Dim page = site.Post(site.Open(), Form.Concat(choices).ToArray())
        ' If the response has no data: URI, this gives no bytes and the Bitmap below cannot be
        ' built.
        Dim png = Convert.FromBase64String(Regex.Match(page, "data:image/png;base64,([^""]+)").Groups(1).Value)
        Dim colours = {Drawing.Color.Red.ToArgb(), Drawing.Color.Blue.ToArgb(), Drawing.Color.White.ToArgb()}, count(2) As Integer
        Using chart As New Drawing.Bitmap(New IO.MemoryStream(png))
            For x = 0 To chart.Width - 1
                For y = 0 To chart.Height - 1
                    ' Only exact matches are counted. Blended edge pixels and any other shades
                    ' fall outside all three counts.
                    Dim i = Array.IndexOf(colours, chart.GetPixel(x, y).ToArgb())
                    If i >= 0 Then count(i) += 1
                Next
            Next
        End Using
        Return count
    End Function

    <Fact>
    Public Sub BarChartDrawsBothColoursAndGridLines()
        Dim plain = Pixels("type", "Bar", "gridlines", "None"), lined = Pixels("type", "Bar", "gridlines", "Horizontal")
        Assert.All(plain.Take(2), Sub(n) Assert.True(n > 0))
        ' Grid lines drawn over the background should lower the count of white pixels.
        Assert.True(lined(2) < plain(2), "grid lines cover white pixels")
    End Sub

    <Fact>
    Public Sub PieChartDrawsBothColoursAndGrowsWithItsSize()
        ' These override the piesize of 5 in Form, while type stays Pie.
        Dim small = Pixels("piesize", "1"), large = Pixels("piesize", "5")
        Assert.All(small.Take(2), Sub(n) Assert.True(n > 0))
        Assert.True(large(0) + large(1) > small(0) + small(1))
    End Sub

End Class

' Stand-in for the blong.WebControls chart control, which no registry serves: the members that
' WebForm1 and its markup use, drawing the chart with System.Drawing into an <img> data: URI.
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
        Both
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
    End Sub

End Class

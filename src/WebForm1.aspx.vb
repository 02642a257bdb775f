' Configures a chart control from the page's form inputs. On a postback, Page_Load reads each
' dropdown and radio list and maps the chosen value through Select Case onto a chart property or
' enum member, so the rendered chart reflects the submitted choices. On the first request, it
' instead fills both color dropdowns with every KnownColor name and preselects the entries
' matching the chart's current primary and alternate colors. A value that matches no case leaves
' that chart property as it was, except grid lines, which fall back to None.
Imports System.Web
Imports System.Web.UI

Public Class WebForm1
    Inherits System.Web.UI.Page

    Protected WithEvents piethickness As System.Web.UI.WebControls.DropDownList
    Protected WithEvents type As System.Web.UI.WebControls.DropDownList
    Protected WithEvents gridlines As System.Web.UI.WebControls.DropDownList
    Protected WithEvents WebChart1 As blong.WebControls.WebChart
    Protected Shadows Title As System.Web.UI.WebControls.TextBox

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents showlegend As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents outlines As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents pColor As System.Web.UI.WebControls.DropDownList
    Protected WithEvents aColor As System.Web.UI.WebControls.DropDownList
    Protected WithEvents submit As System.Web.UI.WebControls.Button
    Protected WithEvents barvalues As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents piesize As System.Web.UI.WebControls.DropDownList

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim c As System.Web.UI.WebControls.ListItem
        With WebChart1

            If IsPostBack Then
                ' Chart type and number format are chosen together: Bar pairs with Percent and Pie
                ' with Discrete, and any other value leaves both Type and Format unchanged.
                Select Case type.SelectedItem.Value
                    Case "Bar"
                        .Type = blong.WebControls.WebChart.ChartType.Bar
                        .Format = blong.WebControls.WebChart.ChartFormat.Percent
                    Case "Pie"
                        .Type = blong.WebControls.WebChart.ChartType.Pie
                        .Format = blong.WebControls.WebChart.ChartFormat.Discrete
                End Select

                Select Case gridlines.SelectedItem.Value
                    Case "Horizontal"
                        .GridLines = blong.WebControls.WebChart.LineStyle.Horizontal
                    Case "Numbered"
                        .GridLines = blong.WebControls.WebChart.LineStyle.Numbered
                    Case "Both"
                        .GridLines = blong.WebControls.WebChart.LineStyle.Both
                    Case Else
                        .GridLines = blong.WebControls.WebChart.LineStyle.None
                End Select

                ' CInt raises an exception on a non-numeric value, and a number outside 0 to 6
                ' matches no case, so Diameter keeps its current setting.
                Select Case CInt(piesize.SelectedItem.Value)
                    Case 0
                        .Diameter = blong.WebControls.WebChart.PieDiameter.Smallest
                    Case 1
                        .Diameter = blong.WebControls.WebChart.PieDiameter.Small
                    Case 2
                        .Diameter = blong.WebControls.WebChart.PieDiameter.MediumSmall
                    Case 3
                        .Diameter = blong.WebControls.WebChart.PieDiameter.Medium
                    Case 4
                        .Diameter = blong.WebControls.WebChart.PieDiameter.MediumLarge
                    Case 5
                        .Diameter = blong.WebControls.WebChart.PieDiameter.Large
                    Case 6
                        .Diameter = blong.WebControls.WebChart.PieDiameter.Largest
                End Select

                ' Only 0, 2, 4, 8, 16 and 32 are mapped, so a submitted 3, for example, leaves
                ' Thickness unchanged.
                Select Case CInt(piethickness.SelectedItem.Value)

                    Case 0
                        .Thickness = blong.WebControls.WebChart.PieThickness.None
                    Case 2
                        .Thickness = blong.WebControls.WebChart.PieThickness.Thick2
                    Case 4
                        .Thickness = blong.WebControls.WebChart.PieThickness.Thick4
                    Case 8
                        .Thickness = blong.WebControls.WebChart.PieThickness.Thick8
                    Case 16
                        .Thickness = blong.WebControls.WebChart.PieThickness.Thick16
                    Case 32
                        .Thickness = blong.WebControls.WebChart.PieThickness.Thick32
                End Select

                ' Each color item was added from a single name string, so its Text and Value are
                ' the same name, and either one can be passed to FromName.
                .ColorPrimary = System.Drawing.Color.FromName(pColor.SelectedItem.Text)
                .ColorAlternate = System.Drawing.Color.FromName(aColor.SelectedItem.Value)


                .Title = Title.Text
                ' CBool accepts strings such as "True" and "False" or numeric text, and any other
                ' text raises InvalidCastException.
                .OutlineBars = CBool(outlines.SelectedItem.Value)
                .ShowLegend = CBool(showlegend.SelectedItem.Value)

                .ShowValues = CBool(barvalues.SelectedItem.Value)

            Else
                Dim sColor As String
                ' Each KnownColor name becomes both the Text and the Value of a new item in both
                ' lists.
                For Each sColor In [Enum].GetNames(GetType(Drawing.KnownColor))
                    pColor.Items.Add(sColor)
                    aColor.Items.Add(sColor)
                Next

                ' Matching compares the item Value with Color.Name. A chart color built from a
                ' known name therefore selects its entry, while a color built from ARGB values has
                ' a hex name, matches nothing and leaves the list's default selection.
                For Each c In pColor.Items
                    If c.Value = .ColorPrimary.Name Then
                        c.Selected = True
                    End If
                Next

                For Each c In aColor.Items
                    If c.Value = .ColorAlternate.Name Then
                        c.Selected = True
                    End If
                Next
            End If
        End With
    End Sub

End Class

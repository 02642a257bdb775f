<%@ Page AutoEventWireup="false" Codebehind="WebForm1.aspx.vb" Inherits="WebChartProject.WebForm1" %>
<%@ Register TagPrefix="blong" Namespace="blong.WebControls" Assembly="blong.WebControls" %>
<!DOCTYPE html>
<html>
<head><title>WebChart</title></head>
<body>
<form runat="server">
<p>Type <asp:DropDownList id="type" runat="server"><asp:ListItem>Bar</asp:ListItem><asp:ListItem>Pie</asp:ListItem></asp:DropDownList>
Grid lines <asp:DropDownList id="gridlines" runat="server"><asp:ListItem>None</asp:ListItem><asp:ListItem>Horizontal</asp:ListItem><asp:ListItem>Numbered</asp:ListItem><asp:ListItem>Both</asp:ListItem></asp:DropDownList>
Pie size <asp:DropDownList id="piesize" runat="server"><asp:ListItem>0</asp:ListItem><asp:ListItem>1</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem Selected="True">3</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem></asp:DropDownList>
Pie thickness <asp:DropDownList id="piethickness" runat="server"><asp:ListItem>0</asp:ListItem><asp:ListItem>2</asp:ListItem><asp:ListItem>4</asp:ListItem><asp:ListItem Selected="True">8</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>32</asp:ListItem></asp:DropDownList></p>
<p>Colour <asp:DropDownList id="pColor" runat="server" />
Alternate colour <asp:DropDownList id="aColor" runat="server" />
Title <asp:TextBox id="Title" runat="server" Text="Sales by region" /></p>
<p>Outlines <asp:RadioButtonList id="outlines" runat="server" RepeatLayout="Flow" RepeatDirection="Horizontal"><asp:ListItem Selected="True">True</asp:ListItem><asp:ListItem>False</asp:ListItem></asp:RadioButtonList>
Legend <asp:RadioButtonList id="showlegend" runat="server" RepeatLayout="Flow" RepeatDirection="Horizontal"><asp:ListItem Selected="True">True</asp:ListItem><asp:ListItem>False</asp:ListItem></asp:RadioButtonList>
Values <asp:RadioButtonList id="barvalues" runat="server" RepeatLayout="Flow" RepeatDirection="Horizontal"><asp:ListItem Selected="True">True</asp:ListItem><asp:ListItem>False</asp:ListItem></asp:RadioButtonList>
<asp:Button id="submit" runat="server" Text="Draw" /></p>
<blong:WebChart id="WebChart1" runat="server" Type="Bar" Format="Percent" GridLines="None" Diameter="Medium" Thickness="Thick8"
 ColorPrimary="Navy" ColorAlternate="Orange" Title="Sales by region" OutlineBars="True" ShowLegend="True" ShowValues="True">
<asp:ListItem Text="North" Value="40" /><asp:ListItem Text="South" Value="25" /><asp:ListItem Text="East" Value="20" /><asp:ListItem Text="West" Value="15" />
</blong:WebChart>
</form>
</body>
</html>

<%@ Page Language="C#" AutoEventWireup="true" Inherits="Dial._Default" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Dial Sample</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:DropDownList ID="DropDownListLine" runat="server" />
        <asp:TextBox ID="TextBoxNumber" runat="server" />
        <asp:Button ID="ButtonDial" runat="server" Text="Dial" OnClick="ButtonDial_Click" />
        <br />
        <asp:Label ID="LabelError" runat="server" />
    </form>
</body>
</html>

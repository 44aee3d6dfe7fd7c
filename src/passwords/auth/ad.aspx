<%@ Page AutoEventWireup="false" CodeBehind="ad.aspx.vb" Inherits="passwords_auth_ad"
    Language="vb" ViewStateEncryptionMode="Always" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">

<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <link rel="stylesheet" type="text/css" href="~/App_Themes/stylesheet-8000.css" />
<script type="text/javascript" src="/App_JScript/jquery-1.9.1.min.js"></script>
<script type="text/javascript" src="/App_JScript/cs_library-8000.min.js"></script>
    <title></title>
    <asp:Literal ID="litHead" runat="server"></asp:Literal>
    <telerik:RadCodeBlock runat="server" ID="RadCodeBlock1">
        <script type="text/javascript">
            function clickLogonButton() {
                <%= Page.ClientScript.GetPostBackEventReference(LogonButton, "") %>;
            }
        </script>
    </telerik:RadCodeBlock>
</head>
<body>
    <form id="form1" runat="server">
    <telerik:RadScriptManager runat="server" ID="RadScriptManager1" AsyncPostBackTimeout="3600">
    </telerik:RadScriptManager>
    <asp:Timer ID="Timer1" runat="server" Interval="1000" Enabled="false">
    </asp:Timer>
    <br />
    <br />
        <div id="ScreenOptions" runat="server" style="margin-left: 20px; display: block; width: 500px; height: 340px;">

            <table style="border: 0px red solid;" width="100%" height="100%" cellpadding="5">
                <tr>
                    <td align="center" width="100%">
                        <br />
                        <img alt="" src="/images/logos/dialog_logo.png" border="0" id="Logo" runat="server" />
                    </td>
                </tr>
                <tr>
                    <td align="center" style="border: 0px green solid;" class="stTitle">
                        <telerik:RadCodeBlock runat="server" ID="RadCodeBlock3">
                                                <div class="title">
                                                    <asp:Image runat="server" ImageAlign="Baseline" ID="TitleImage" />&nbsp;&nbsp;<asp:Label ID="TitleLabel" runat="server"></asp:Label></div>
                                            </telerik:RadCodeBlock>
                    </td>
                </tr>
                <tr>
                    <td align="center" style="border: 0px green solid;" class="stNormal">
                        <asp:Label runat="server" ID="DescriptionLabel"></asp:Label>
                    </td>
                </tr>
                <tr>
                    <td align="center" style="border: 0px red solid;" class="stNormal">
                        <asp:TextBox Width="210px" runat="server" ID="UserID" TextMode="SingleLine"></asp:TextBox>
                    </td>
                </tr>
                <tr>
                    <td align="center" style="border: 0px red solid;" class="stNormal">
                        <asp:TextBox Width="210px" runat="server" ID="Password" TextMode="Password"
                            AutoCompleteType="Disabled" autocomplete="off" onkeydown="if (event.keyCode == 13) { clickLogonButton(); return false; }"></asp:TextBox>&nbsp;&nbsp;
                                                            <asp:LinkButton runat="server" ID="LogonButton" CssClass="stLink2" Text="Logon" style="margin-top: 0px;"></asp:LinkButton>
                    </td>
                </tr>
                <tr>
                    <td align="left" valign="top" style="border: 0px blue solid;" class="stNormal">
                        <asp:Label Height="15px" runat="server" ID="StatusLabel" Visible="true" Text="">Status: Awaiting Login</asp:Label>
                    </td>
                </tr>
                <tr>
                    <td align="left" valign="top" style="border: 0px red solid;">
                    </td>
                </tr>
            </table>
        </div>
    </form>
</body>
</html>

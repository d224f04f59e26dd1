<%@ Page Language="vb" MasterPageFile="masterpage.master" Inherits="login" CodePage="65001" %>
<asp:Content ID="Content" ContentPlaceHolderID="Content" runat="server">
<p class="aspnetmaker ewTitle"><%= Language.Phrase("LoginPage") %></p>
<% If ew_NotEmpty(login_page.FailureMessage) Then %><p class="ewErrorMessage"><%= login_page.FailureMessage %></p><% End If %>
<form name="flogin" id="flogin" class="ewForm" method="post" action="login.aspx">
<table cellspacing="0" class="ewTable">
	<tr><td class="ewTableHeader"><%= Language.Phrase("Username") %></td><td><input type="text" name="username" id="username" value="<%= ew_HtmlEncode(login_page.Username) %>" /></td></tr>
	<tr><td class="ewTableHeader"><%= Language.Phrase("Password") %></td><td><input type="password" name="password" id="password" /></td></tr>
	<tr><td>&nbsp;</td><td><label><input type="checkbox" name="rememberme" id="rememberme" value="a" /><%= Language.Phrase("RememberMe") %></label></td></tr>
</table>
<input type="submit" name="btnsubmit" id="btnsubmit" value="<%= ew_BtnCaption(Language.Phrase("Login")) %>" />
</form>
</asp:Content>

<%@ Page Language="vb" MasterPageFile="masterpage.master" CodePage="65001" Inherits="UserLanguagedelete" %>
<asp:Content ID="Content" ContentPlaceHolderID="Content" runat="server">
<script type="text/javascript">
<!--
// Page object
var UserLanguage_delete = new ew_Page("UserLanguage_delete");
UserLanguage_delete.PageID = "delete";
UserLanguage_delete.ValidateRequired = true; // uses JavaScript validation
// Custom validation of the form
UserLanguage_delete.Form_CustomValidate = function(fobj) {
	return true;
}
//-->
</script>
<%
UserLanguage_delete.Recordset = UserLanguage_delete.LoadRecordset()
If UserLanguage_delete.TotalRecs <= 0 Then
	If UserLanguage_delete.Recordset IsNot Nothing Then
		UserLanguage_delete.Recordset.Close()
		UserLanguage_delete.Recordset.Dispose()
	End If
	UserLanguage_delete.Page_Terminate("UserLanguagelist.aspx")
End If
%>
<p class="aspnetmaker ewTitle"><%= Language.Phrase("Delete") %>&nbsp;<%= Language.Phrase("TblTypeTABLE") %><%= UserLanguage.TableCaption %></p>
<p class="aspnetmaker"><a href="<%= UserLanguage.ReturnUrl %>"><%= Language.Phrase("GoBack") %></a></p>
<% UserLanguage_delete.ShowPageHeader() %><% UserLanguage_delete.ShowMessage() %>
<form method="post">
<p />
<input type="hidden" name="t" id="t" value="UserLanguage" />
<input type="hidden" name="a_delete" id="a_delete" value="D" />
<% For Each key As Object In UserLanguage_delete.RecKeys %>
<input type="hidden" name="key_m" id="key_m" value="<%= ew_HtmlEncode(key) %>" />
<% Next %>
<table class="ewGrid"><tr><td class="ewGridContent">
<div class="ewGridMiddlePanel">
<table cellspacing="0" class="ewTable ewTableSeparate">
<%= UserLanguage.TableCustomInnerHtml %>
	<thead>
	<tr class="ewTableHeader">
		<td valign="top"><%= UserLanguage.LanguageCode.FldCaption %></td>
		<td valign="top"><%= UserLanguage.UserID.FldCaption %></td>
	</tr>
	</thead>
	<tbody>
<%
UserLanguage_delete.RecCnt = 0
Do While UserLanguage_delete.Recordset.Read()
	UserLanguage_delete.RecCnt += 1
	UserLanguage.ResetAttrs()
	UserLanguage.RowType = 1
	UserLanguage_delete.LoadRowValues(UserLanguage_delete.Recordset)
	UserLanguage_delete.RenderRow()
%>
	<tr<%= UserLanguage.RowAttributes %>>
		<td<%= UserLanguage.LanguageCode.CellAttributes %>>
<div<%= UserLanguage.LanguageCode.ViewAttributes %>><%= UserLanguage.LanguageCode.ListViewValue %></div>
</td>
		<td<%= UserLanguage.UserID.CellAttributes %>>
<div<%= UserLanguage.UserID.ViewAttributes %>><%= UserLanguage.UserID.ListViewValue %></div>
</td>
	</tr>
<%
Loop
UserLanguage_delete.Recordset.Close()
UserLanguage_delete.Recordset.Dispose()
%>
	</tbody>
</table>
</div>
</td></tr></table>
<p />
<input type="submit" name="Action" id="Action" value="<%= ew_BtnCaption(Language.Phrase("DeleteBtn")) %>" />
</form>
<% UserLanguage_delete.ShowPageFooter() %>
</asp:Content>

<%@ Page Language="vb" MasterPageFile="masterpage.master" CodeBehind="CompanyApplicationServices_Archiveview.aspx.vb" CodePage="65001" Inherits="CompanyApplicationServices_Archiveview" ClassName="CompanyApplicationServices_Archiveview" %>
<asp:Content ID="Content" ContentPlaceHolderID="Content" runat="server">
<%
If ew_Empty(CompanyApplicationServices_Archive.Export) Then
%><%= Language.ProjectPhrase("MyJsMyJs", 3, 4, True, True)%>
CompanyApplicationServices_Archive_view.ValidateRequired = true; // uses JavaScript validation
<%= Language.ProjectPhrase("MyJsMyJs", 9, 1, True, True)%><%
End If
%>
<p class="aspnetmaker ewTitle"><%= Language.Phrase("View")%>&nbsp;<%= Language.Phrase("TblTypeTABLE")%><%=CompanyApplicationServices_Archive.TableCaption%>
&nbsp;&nbsp;<% CompanyApplicationServices_Archive_view.ExportOptions.Render("body") %>
</p>
<%
If ew_Empty(CompanyApplicationServices_Archive.Export) Then
%>
<p class="aspnetmaker">
<a href="<%= CompanyApplicationServices_Archive_view.ListUrl %>"><%= Language.Phrase("BackToList")%></a>&nbsp;
<%
End If
%>
</p>
<% CompanyApplicationServices_Archive_view.ShowPageHeader() %><% CompanyApplicationServices_Archive_view.ShowMessage() %>
<p />
<table cellspacing="0" class="ewGrid"><tr><td class="ewGridContent">
<div class="ewGridMiddlePanel">
<table cellspacing="0" class="ewTable">
<% If CompanyApplicationServices_Archive.CompanyID.Visible Then %>
	<tr id="r_CompanyID"<%=CompanyApplicationServices_Archive.RowAttributes%>>
		<td class="ewTableHeader"><%= CompanyApplicationServices_Archive.CompanyID.FldCaption %></td>
		<td<%= CompanyApplicationServices_Archive.CompanyID.CellAttributes %>>
<div<%= CompanyApplicationServices_Archive.CompanyID.ViewAttributes %>><%= CompanyApplicationServices_Archive.CompanyID.ViewValue %></div>
</td>
	</tr>
<% End If %><% If CompanyApplicationServices_Archive.ApplicationID.Visible Then %>
	<tr id="r_ApplicationID"<%=CompanyApplicationServices_Archive.RowAttributes%>>
		<td class="ewTableHeader"><%= CompanyApplicationServices_Archive.ApplicationID.FldCaption %></td>
		<td<%= CompanyApplicationServices_Archive.ApplicationID.CellAttributes %>>
<div<%= CompanyApplicationServices_Archive.ApplicationID.ViewAttributes %>><%= CompanyApplicationServices_Archive.ApplicationID.ViewValue %></div>
</td>
	</tr>
<% End If %><% If CompanyApplicationServices_Archive.ApplicationServiceID.Visible Then %>
	<tr id="r_ApplicationServiceID"<%=CompanyApplicationServices_Archive.RowAttributes%>>
		<td class="ewTableHeader"><%= CompanyApplicationServices_Archive.ApplicationServiceID.FldCaption %></td>
		<td<%= CompanyApplicationServices_Archive.ApplicationServiceID.CellAttributes %>>
<div<%= CompanyApplicationServices_Archive.ApplicationServiceID.ViewAttributes %>><%= CompanyApplicationServices_Archive.ApplicationServiceID.ViewValue %></div>
</td>
	</tr>
<% End If %><% If CompanyApplicationServices_Archive.FromDate.Visible Then %>
	<tr id="r_FromDate"<%=CompanyApplicationServices_Archive.RowAttributes%>>
		<td class="ewTableHeader"><%= CompanyApplicationServices_Archive.FromDate.FldCaption %></td>
		<td<%= CompanyApplicationServices_Archive.FromDate.CellAttributes %>>
<div<%= CompanyApplicationServices_Archive.FromDate.ViewAttributes %>><%= CompanyApplicationServices_Archive.FromDate.ViewValue %></div>
</td>
	</tr>
<% End If %><% If CompanyApplicationServices_Archive.ToDate.Visible Then %>
	<tr id="r_ToDate"<%=CompanyApplicationServices_Archive.RowAttributes%>>
		<td class="ewTableHeader"><%= CompanyApplicationServices_Archive.ToDate.FldCaption %></td>
		<td<%= CompanyApplicationServices_Archive.ToDate.CellAttributes %>>
<div<%= CompanyApplicationServices_Archive.ToDate.ViewAttributes %>><%= CompanyApplicationServices_Archive.ToDate.ViewValue %></div>
</td>
	</tr>
<% End If %><% If CompanyApplicationServices_Archive.Notes.Visible Then %>
	<tr id="r_Notes"<%=CompanyApplicationServices_Archive.RowAttributes%>>
		<td class="ewTableHeader"><%= CompanyApplicationServices_Archive.Notes.FldCaption %></td>
		<td<%= CompanyApplicationServices_Archive.Notes.CellAttributes %>>
<div<%= CompanyApplicationServices_Archive.Notes.ViewAttributes %>><%= CompanyApplicationServices_Archive.Notes.ViewValue %></div>
</td>
	</tr>
<% End If %><% If CompanyApplicationServices_Archive.IsActive.Visible Then %>
	<tr id="r_IsActive"<%=CompanyApplicationServices_Archive.RowAttributes%>>
		<td class="ewTableHeader"><%= CompanyApplicationServices_Archive.IsActive.FldCaption %></td>
		<td<%= CompanyApplicationServices_Archive.IsActive.CellAttributes %>>
<% If Convert.ToString(CompanyApplicationServices_Archive.IsActive.CurrentValue) = "1" Then %>
<input type="checkbox" value="<%= CompanyApplicationServices_Archive.IsActive.ViewValue %>" checked onclick="this.form.reset();" disabled="disabled" />
<% Else %>
<input type="checkbox" value="<%= CompanyApplicationServices_Archive.IsActive.ViewValue %>" onclick="this.form.reset();" disabled="disabled" />
<% End If %></td>
	</tr>
<% End If %><% If CompanyApplicationServices_Archive.Price.Visible Then %>
	<tr id="r_Price"<%=CompanyApplicationServices_Archive.RowAttributes%>>
		<td class="ewTableHeader"><%= CompanyApplicationServices_Archive.Price.FldCaption %></td>
		<td<%= CompanyApplicationServices_Archive.Price.CellAttributes %>>
<div<%= CompanyApplicationServices_Archive.Price.ViewAttributes %>><%= CompanyApplicationServices_Archive.Price.ViewValue %></div>
</td>
	</tr>
<% End If %><% If CompanyApplicationServices_Archive.CurrencyID.Visible Then %>
	<tr id="r_CurrencyID"<%=CompanyApplicationServices_Archive.RowAttributes%>>
		<td class="ewTableHeader"><%= CompanyApplicationServices_Archive.CurrencyID.FldCaption %></td>
		<td<%= CompanyApplicationServices_Archive.CurrencyID.CellAttributes %>>
<div<%= CompanyApplicationServices_Archive.CurrencyID.ViewAttributes %>><%= CompanyApplicationServices_Archive.CurrencyID.ViewValue %></div>
</td>
	</tr>
<% End If %><% If CompanyApplicationServices_Archive.IsPaid.Visible Then %>
	<tr id="r_IsPaid"<%=CompanyApplicationServices_Archive.RowAttributes%>>
		<td class="ewTableHeader"><%= CompanyApplicationServices_Archive.IsPaid.FldCaption %></td>
		<td<%= CompanyApplicationServices_Archive.IsPaid.CellAttributes %>>
<% If Convert.ToString(CompanyApplicationServices_Archive.IsPaid.CurrentValue) = "1" Then %>
<input type="checkbox" value="<%= CompanyApplicationServices_Archive.IsPaid.ViewValue %>" checked onclick="this.form.reset();" disabled="disabled" />
<% Else %>
<input type="checkbox" value="<%= CompanyApplicationServices_Archive.IsPaid.ViewValue %>" onclick="this.form.reset();" disabled="disabled" />
<% End If %></td>
	</tr>
<% End If %><% If CompanyApplicationServices_Archive.PayDate.Visible Then %>
	<tr id="r_PayDate"<%=CompanyApplicationServices_Archive.RowAttributes%>>
		<td class="ewTableHeader"><%= CompanyApplicationServices_Archive.PayDate.FldCaption %></td>
		<td<%= CompanyApplicationServices_Archive.PayDate.CellAttributes %>>
<div<%= CompanyApplicationServices_Archive.PayDate.ViewAttributes %>><%= CompanyApplicationServices_Archive.PayDate.ViewValue %></div>
</td>
	</tr>
<% End If %><% If CompanyApplicationServices_Archive.zEmail.Visible Then %>
	<tr id="r_zEmail"<%=CompanyApplicationServices_Archive.RowAttributes%>>
		<td class="ewTableHeader"><%= CompanyApplicationServices_Archive.zEmail.FldCaption %></td>
		<td<%= CompanyApplicationServices_Archive.zEmail.CellAttributes %>>
<div<%= CompanyApplicationServices_Archive.zEmail.ViewAttributes %>>
<% If ew_NotEmpty(CompanyApplicationServices_Archive.zEmail.LinkAttributes) Then %>
<a<%= CompanyApplicationServices_Archive.zEmail.LinkAttributes %>><%= CompanyApplicationServices_Archive.zEmail.ViewValue %></a>
<% Else %><%= CompanyApplicationServices_Archive.zEmail.ViewValue %>
<% End If %>
</div>
</td>
	</tr>
<% End If %><% If CompanyApplicationServices_Archive.UserID_Add.Visible Then %>
	<tr id="r_UserID_Add"<%=CompanyApplicationServices_Archive.RowAttributes%>>
		<td class="ewTableHeader"><%= CompanyApplicationServices_Archive.UserID_Add.FldCaption %></td>
		<td<%= CompanyApplicationServices_Archive.UserID_Add.CellAttributes %>>
<div<%= CompanyApplicationServices_Archive.UserID_Add.ViewAttributes %>><%= CompanyApplicationServices_Archive.UserID_Add.ViewValue %></div>
</td>
	</tr>
<% End If %><% If CompanyApplicationServices_Archive.Date_Add.Visible Then %>
	<tr id="r_Date_Add"<%=CompanyApplicationServices_Archive.RowAttributes%>>
		<td class="ewTableHeader"><%= CompanyApplicationServices_Archive.Date_Add.FldCaption %></td>
		<td<%= CompanyApplicationServices_Archive.Date_Add.CellAttributes %>>
<div<%= CompanyApplicationServices_Archive.Date_Add.ViewAttributes %>><%= CompanyApplicationServices_Archive.Date_Add.ViewValue %></div>
</td>
	</tr>
<% End If %><% If CompanyApplicationServices_Archive.UserID_Edit.Visible Then %>
	<tr id="r_UserID_Edit"<%=CompanyApplicationServices_Archive.RowAttributes%>>
		<td class="ewTableHeader"><%= CompanyApplicationServices_Archive.UserID_Edit.FldCaption %></td>
		<td<%= CompanyApplicationServices_Archive.UserID_Edit.CellAttributes %>>
<div<%= CompanyApplicationServices_Archive.UserID_Edit.ViewAttributes %>><%= CompanyApplicationServices_Archive.UserID_Edit.ViewValue %></div>
</td>
	</tr>
<% End If %><% If CompanyApplicationServices_Archive.Date_Edit.Visible Then %>
	<tr id="r_Date_Edit"<%=CompanyApplicationServices_Archive.RowAttributes%>>
		<td class="ewTableHeader"><%= CompanyApplicationServices_Archive.Date_Edit.FldCaption %></td>
		<td<%= CompanyApplicationServices_Archive.Date_Edit.CellAttributes %>>
<div<%= CompanyApplicationServices_Archive.Date_Edit.ViewAttributes %>><%= CompanyApplicationServices_Archive.Date_Edit.ViewValue %></div>
</td>
	</tr>
<% End If %><% If CompanyApplicationServices_Archive.Action.Visible Then %>
	<tr id="r_Action"<%=CompanyApplicationServices_Archive.RowAttributes%>>
		<td class="ewTableHeader"><%= CompanyApplicationServices_Archive.Action.FldCaption %></td>
		<td<%= CompanyApplicationServices_Archive.Action.CellAttributes %>>
<div<%= CompanyApplicationServices_Archive.Action.ViewAttributes %>><%= CompanyApplicationServices_Archive.Action.ViewValue %></div>
</td>
	</tr>
<% End If %><% If CompanyApplicationServices_Archive.ActionDate.Visible Then %>
	<tr id="r_ActionDate"<%=CompanyApplicationServices_Archive.RowAttributes%>>
		<td class="ewTableHeader"><%= CompanyApplicationServices_Archive.ActionDate.FldCaption %></td>
		<td<%= CompanyApplicationServices_Archive.ActionDate.CellAttributes %>>
<div<%= CompanyApplicationServices_Archive.ActionDate.ViewAttributes %>><%= CompanyApplicationServices_Archive.ActionDate.ViewValue %></div>
</td>
	</tr>
<% End If %>
</table>
</div>
</td></tr></table>
<p />
<% CompanyApplicationServices_Archive_view.ShowPageFooter() %><%
If ew_Empty(CompanyApplicationServices_Archive.Export) Then
%>
<script language="JavaScript" type="text/javascript">
<!--
// Write your table-specific startup script here
// document.write("page loaded");
//-->
</script>
<%
End If
%></asp:Content>

Option Strict On
Option Explicit On

Namespace ASP
    ''' <summary>
    ''' Page class serving ~/Admin/LogUsersedit.aspx that inherits Global.LogUsersedit. It builds
    ''' its output by writing markup straight to the response instead of adding child controls. The
    ''' field values it writes are read from the LogUsers and LogUsers_edit objects.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class LogUsersedit
        Inherits Global.LogUsersedit

        ''' <summary>
        ''' Shared across every instance of the page type. The constructor sets it only after the
        ''' string resource and the dependency list are loaded, so later instances skip that work
        ''' and reuse both shared fields.
        ''' </summary>
        Private Shared __initialized As Boolean

        ''' <summary>
        ''' The page's string resource, read once by the constructor. FrameworkInitialize passes it
        ''' to SetStringResourcePointer, and each WriteUTF8ResourceString call in __RenderContent
        ''' then copies a block of fixed markup out of it.
        ''' </summary>
        Private Shared __stringResource As Object

        ''' <summary>
        ''' Wrapped list of the six files this page depends on. FrameworkInitialize attaches it to
        ''' each new instance through AddWrappedFileDependencies.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            MyBase.New()
            ' Set on every instance, before the shared state is checked, so each page object knows
            ' which admin page it serves.
            Me.AppRelativeVirtualPath = "~/Admin/LogUsersedit.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' A bound of 5 gives six slots, indexes 0 to 5, one for each file listed below.
                Dim dependencies(5) As String
                dependencies(0) = "~/Admin/LogUsersedit.aspx"
                dependencies(1) = "~/Admin/ewmenu.ascx"
                dependencies(2) = "~/Admin/ewmenu.ascx.vb"
                dependencies(3) = "~/Admin/masterpage.master"
                dependencies(4) = "~/Admin/masterpage.master.vb"
                dependencies(5) = "~/Admin/LogUsersedit.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is measured in seconds. It is assigned in the constructor, so every
            ' request that creates this page gets the same limit.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlContent(ByVal __ctrl As System.Web.UI.Control)
            __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf Me.__RenderContent))
        End Sub

        ''' <summary>
        ''' Writes the whole edit form in a fixed order: a resource block with the script section,
        ''' the heading and back link, the page header and messages, one table row per visible
        ''' LogUsers field, then the submit button and footer. Each field row follows the same
        ''' pattern of header cell, caption, attributes, editor and CustomMsg.
        ''' </summary>
        Private Sub __RenderContent(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
            ' Copies 1748 bytes of fixed markup from offset 6154 of the string resource. The final
            ' True argument marks that block as ASCII-only.
            Me.WriteUTF8ResourceString(__w, 6154, 1748, True)
            ' Emits a JavaScript statement that switches on client-side required-field validation
            ' for the LogUsers_edit form object.
            __w.Write(vbCrLf & "LogUsers_edit.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(__w, 7902, 451, True)
            ' Heading text is built from Language phrases followed by the table caption, so it
            ' follows the current language; for example, it reads Edit, a space, the table-type
            ' phrase, then the caption.
            __w.Write(Language.Phrase("Edit"))
            __w.Write("&nbsp;")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(LogUsers.TableCaption)
            __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
            ' The back link's href comes from LogUsers.ReturnUrl and is written as it stands.
            __w.Write(LogUsers.ReturnUrl)
            __w.Write(""">")
            __w.Write(Language.Phrase("GoBack"))
            __w.Write("</a></p>" & vbCrLf)
            ' Called at this point in the write sequence so that any page header and message they
            ' output appear above the field table.
            LogUsers_edit.ShowPageHeader()
            LogUsers_edit.ShowMessage()
            Me.WriteUTF8ResourceString(__w, 8353, 428, True)
            ' The Id row is read-only. It shows EditValue inside a div and carries CurrentValue in
            ' the hidden input x_Id, so the record's Id is posted back with the form.
            If LogUsers.Id.Visible Then
                ' Every row uses the same names: r_ for the row id, el_ for the span, and x_ for
                ' the posted input name and id, each followed by the field name.
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Id""")
                ' RowAttributes is a property of the LogUsers table, so every field row receives
                ' the same attributes.
                __w.Write(LogUsers.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(LogUsers.Id.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(LogUsers.Id.CellAttributes)
                __w.Write("><span id=""el_Id"">" & vbCrLf & "<div")
                __w.Write(LogUsers.Id.ViewAttributes)
                __w.Write(">")
                __w.Write(LogUsers.Id.EditValue)
                __w.Write("</div>" & vbCrLf & "<input type=""hidden"" name=""x_Id"" id=""x_Id"" value=""")
                ' Only the hidden Id value goes through ew_HtmlEncode before being placed inside
                ' the value attribute.
                __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(LogUsers.Id.CurrentValue))
                __w.Write(""" />" & vbCrLf & "</span>")
                __w.Write(LogUsers.Id.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' The DateTime input has no size or maxlength, unlike the Script, User, Action, zTable
            ' and zField inputs, which all use size 30 and maxlength 255.
            If LogUsers.DateTime.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_DateTime""")
                __w.Write(LogUsers.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(LogUsers.DateTime.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(LogUsers.DateTime.CellAttributes)
                __w.Write("><span id=""el_DateTime"">" & vbCrLf & "<input type=""text"" name=""x_DateTime"" id=""x_DateTime"" value=""")
                __w.Write(LogUsers.DateTime.EditValue)
                ' The value attribute is closed before EditAttributes is written, so those
                ' attributes land inside the input tag, ahead of its self-closing end.
                __w.Write("""")
                __w.Write(LogUsers.DateTime.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(LogUsers.DateTime.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If LogUsers.Script.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Script""")
                __w.Write(LogUsers.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(LogUsers.Script.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(LogUsers.Script.CellAttributes)
                __w.Write("><span id=""el_Script"">" & vbCrLf & "<input type=""text"" name=""x_Script"" id=""x_Script"" size=""30"" maxlength=""255"" value=""")
                __w.Write(LogUsers.Script.EditValue)
                __w.Write("""")
                __w.Write(LogUsers.Script.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(LogUsers.Script.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If LogUsers.User.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_User""")
                __w.Write(LogUsers.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(LogUsers.User.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(LogUsers.User.CellAttributes)
                __w.Write("><span id=""el_User"">" & vbCrLf & "<input type=""text"" name=""x_User"" id=""x_User"" size=""30"" maxlength=""255"" value=""")
                __w.Write(LogUsers.User.EditValue)
                __w.Write("""")
                __w.Write(LogUsers.User.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(LogUsers.User.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If LogUsers.Action.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Action""")
                __w.Write(LogUsers.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(LogUsers.Action.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(LogUsers.Action.CellAttributes)
                __w.Write("><span id=""el_Action"">" & vbCrLf & "<input type=""text"" name=""x_Action"" id=""x_Action"" size=""30"" maxlength=""255"" value=""")
                __w.Write(LogUsers.Action.EditValue)
                __w.Write("""")
                __w.Write(LogUsers.Action.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(LogUsers.Action.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' zTable and zField follow the same text-input pattern as the rows above and post as
            ' x_zTable and x_zField.
            If LogUsers.zTable.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_zTable""")
                __w.Write(LogUsers.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(LogUsers.zTable.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(LogUsers.zTable.CellAttributes)
                __w.Write("><span id=""el_zTable"">" & vbCrLf & "<input type=""text"" name=""x_zTable"" id=""x_zTable"" size=""30"" maxlength=""255"" value=""")
                __w.Write(LogUsers.zTable.EditValue)
                __w.Write("""")
                __w.Write(LogUsers.zTable.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(LogUsers.zTable.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If LogUsers.zField.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_zField""")
                __w.Write(LogUsers.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(LogUsers.zField.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(LogUsers.zField.CellAttributes)
                __w.Write("><span id=""el_zField"">" & vbCrLf & "<input type=""text"" name=""x_zField"" id=""x_zField"" size=""30"" maxlength=""255"" value=""")
                __w.Write(LogUsers.zField.EditValue)
                __w.Write("""")
                __w.Write(LogUsers.zField.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(LogUsers.zField.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' KeyValue, OldValue and NewValue use a 35-column, 4-row textarea. Their
            ' EditAttributes go before the closing bracket and their EditValue sits between the
            ' tags rather than in a value attribute.
            If LogUsers.KeyValue.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_KeyValue""")
                __w.Write(LogUsers.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(LogUsers.KeyValue.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(LogUsers.KeyValue.CellAttributes)
                __w.Write("><span id=""el_KeyValue"">" & vbCrLf & "<textarea name=""x_KeyValue"" id=""x_KeyValue"" cols=""35"" rows=""4""")
                __w.Write(LogUsers.KeyValue.EditAttributes)
                __w.Write(">")
                __w.Write(LogUsers.KeyValue.EditValue)
                __w.Write("</textarea>" & vbCrLf & "</span>")
                __w.Write(LogUsers.KeyValue.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If LogUsers.OldValue.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_OldValue""")
                __w.Write(LogUsers.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(LogUsers.OldValue.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(LogUsers.OldValue.CellAttributes)
                __w.Write("><span id=""el_OldValue"">" & vbCrLf & "<textarea name=""x_OldValue"" id=""x_OldValue"" cols=""35"" rows=""4""")
                __w.Write(LogUsers.OldValue.EditAttributes)
                __w.Write(">")
                __w.Write(LogUsers.OldValue.EditValue)
                __w.Write("</textarea>" & vbCrLf & "</span>")
                __w.Write(LogUsers.OldValue.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If LogUsers.NewValue.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_NewValue""")
                __w.Write(LogUsers.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(LogUsers.NewValue.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(LogUsers.NewValue.CellAttributes)
                __w.Write("><span id=""el_NewValue"">" & vbCrLf & "<textarea name=""x_NewValue"" id=""x_NewValue"" cols=""35"" rows=""4""")
                __w.Write(LogUsers.NewValue.EditAttributes)
                __w.Write(">")
                __w.Write(LogUsers.NewValue.EditValue)
                __w.Write("</textarea>" & vbCrLf & "</span>")
                __w.Write(LogUsers.NewValue.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' Closes the field table and its containers, then starts the submit button btnAction.
            __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
            ' The caption is the EditBtn phrase passed through ew_BtnCaption, and it becomes the
            ' button's value attribute.
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("EditBtn")))
            __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
            ' Called after the form tag is closed, so any footer output sits below the form.
            LogUsers_edit.ShowPageFooter()
            ' Emits a script block that holds only comments, as a place for table-specific startup
            ' code.
            __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As LogUsersedit)
            __ctrl.CodePage = 65001
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            ' The template builder calls __BuildControlContent when the master page instantiates
            ' the "Content" placeholder.
            Me.AddContentTemplate("Content", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContent)))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return -155614226
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace

' Renders the add form for the AgentsDictionary table inside the "Content" region of
' masterpage.master. The constructor loads the shared string resource and the file dependency list
' once per process, guarded by a shared flag. FrameworkInitialize then points the page at that
' resource, builds the control tree and registers the dependencies. The tree builder binds the
' content region to __BuildControlContent. That method installs __RenderContent as the region's
' render delegate, so the form markup is written straight to the writer at render time rather than
' through child controls.
Imports System.Web
Imports System.Web.UI

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class AgentsDictionaryadd
    Inherits Global.AgentsDictionaryadd

    ''' <summary>
    ''' Set after the first construction, so the resource read and dependency wrapping in New run
    ''' once and are reused by every later instance.
    ''' </summary>
    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Admin/AgentsDictionaryadd.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' Holds six entries, indexes 0 through 5, naming the files this page is tied to.
            Dim dependencies(5) As String
            dependencies(0) = "~/Admin/AgentsDictionaryadd.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/AgentsDictionaryadd.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' Runs on every construction, outside the one-time block.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlContent(ByVal __ctrl As Control)
        ' Replaces normal child rendering of the content region with __RenderContent.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
    End Sub

    Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        ' Writes a block of markup taken from the shared string resource. The text it leaves open
        ' is a JavaScript string literal, which the caption written next completes; that is why
        ' the following literal begins by closing it with a quote and parenthesis.
        Me.WriteUTF8ResourceString(__w, 1322, 856, True)
        ' Captions and error messages pass through ew_JsEncode2 because they land inside
        ' JavaScript string literals rather than HTML.
        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(AgentsDictionary.LanguageID.FldCaption))
        __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_LanguageID""];" & vbCrLf & vbTab & vbTab & "if (elm && elm.type != ""hidden"" && !ew_CheckInteger(elm.value)) // skip hidden field" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, """)
        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(AgentsDictionary.LanguageID.FldErrMsg))
        __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_AgentName""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(AgentsDictionary.AgentName.FldCaption))
        Me.WriteUTF8ResourceString(__w, 2178, 1116, True)
        ' Turns on the client-side validation defined by the script emitted above.
        __w.Write(vbCrLf & "AgentsDictionary_add.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
        Me.WriteUTF8ResourceString(__w, 3294, 465, True)
        __w.Write(Language.Phrase("Add"))
        __w.Write("&nbsp;")
        __w.Write(Language.Phrase("TblTypeVIEW"))
        __w.Write(AgentsDictionary.TableCaption)
        __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
        __w.Write(AgentsDictionary.ReturnUrl)
        __w.Write(""">")
        __w.Write(Language.Phrase("GoBack"))
        __w.Write("</a></p>" & vbCrLf)
        ' Because these calls sit between writes, any output they produce appears between the back
        ' link and the form table.
        AgentsDictionary_add.ShowPageHeader()
        AgentsDictionary_add.ShowMessage()
        Me.WriteUTF8ResourceString(__w, 3759, 443, True)
        ' Each field row is emitted only when its Visible flag is set. Unlike the next two rows,
        ' this one gets no required-field indicator.
        If AgentsDictionary.AgentID.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_AgentID""")
            __w.Write(AgentsDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(AgentsDictionary.AgentID.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(AgentsDictionary.AgentID.CellAttributes)
            __w.Write("><span id=""el_AgentID"">" & vbCrLf & "<input type=""text"" name=""x_AgentID"" id=""x_AgentID"" size=""30"" value=""")
            ' The quote written next closes the value attribute, and EditAttributes then follows
            ' inside the same input tag.
            __w.Write(AgentsDictionary.AgentID.EditValue)
            __w.Write("""")
            __w.Write(AgentsDictionary.AgentID.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(AgentsDictionary.AgentID.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If AgentsDictionary.LanguageID.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_LanguageID""")
            __w.Write(AgentsDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(AgentsDictionary.LanguageID.FldCaption)
            ' The required-field indicator is appended directly after the caption in the header
            ' cell.
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(AgentsDictionary.LanguageID.CellAttributes)
            __w.Write("><span id=""el_LanguageID"">" & vbCrLf & "<input type=""text"" name=""x_LanguageID"" id=""x_LanguageID"" size=""30"" value=""")
            __w.Write(AgentsDictionary.LanguageID.EditValue)
            __w.Write("""")
            __w.Write(AgentsDictionary.LanguageID.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(AgentsDictionary.LanguageID.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If AgentsDictionary.AgentName.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_AgentName""")
            __w.Write(AgentsDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(AgentsDictionary.AgentName.FldCaption)
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(AgentsDictionary.AgentName.CellAttributes)
            ' AgentName uses a textarea, so its value is written between the opening and closing
            ' tags instead of into a value attribute. Its attributes therefore come before the
            ' value.
            __w.Write("><span id=""el_AgentName"">" & vbCrLf & "<textarea name=""x_AgentName"" id=""x_AgentName"" cols=""35"" rows=""4""")
            __w.Write(AgentsDictionary.AgentName.EditAttributes)
            __w.Write(">")
            __w.Write(AgentsDictionary.AgentName.EditValue)
            __w.Write("</textarea>" & vbCrLf & "</span>")
            __w.Write(AgentsDictionary.AgentName.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' Closes the field table and its wrappers, then opens the submit button named btnAction.
        __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("AddBtn")))
        __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
        ' The footer comes after the form closes, so any output it produces sits outside the form
        ' element.
        AgentsDictionary_add.ShowPageFooter()
        __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As AgentsDictionaryadd)
        ' 65001 is the UTF-8 code page, matching the UTF-8 resource writes in the render method.
        __ctrl.CodePage = 65001
        __ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        ' Binds the master page's "Content" region to __BuildControlContent.
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' Points the page at the resource loaded in the constructor, which every
        ' WriteUTF8ResourceString call in the render method reads from.
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        ' Registers the wrapped dependency list built once in the constructor.
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return 245301490
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        ' Hands request processing entirely to the base page.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace

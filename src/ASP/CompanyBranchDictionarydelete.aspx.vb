Option Strict On
Option Explicit On


Namespace ASP
    ''' <summary>
    ''' Renders a confirmation page that lists the CompanyBranchDictionary records picked for
    ''' deletion, inside the admin master page. The constructor loads the shared string resource and
    ''' file dependency list once per type. FrameworkInitialize then attaches both to each instance
    ''' and builds the control tree, which registers a "Content" template whose render delegate is
    ''' __RenderContent. At render time __RenderContent loads the selected records through
    ''' CompanyBranchDictionary_delete and writes a read-only table of eight fields for each one. It
    ''' also writes a post-back form that carries every record key and the delete action flag.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class CompanyBranchDictionarydelete
        Inherits Global.CompanyBranchDictionarydelete

        ''' <summary>
        ''' These three fields are shared across instances. The first constructor run fills the
        ''' other two and sets this flag, so later requests skip reading the resource and building
        ''' the dependency list.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            ' This is set on every instance, outside the one-time block, because each page object
            ' needs its own virtual path.
            Me.AppRelativeVirtualPath = "~/Admin/CompanyBranchDictionarydelete.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' An upper bound of 5 gives six slots, indexes 0 to 5, one per path below. Adding
                ' a dependency means raising the bound.
                Dim dependencies(5) As String
                dependencies(0) = "~/Admin/CompanyBranchDictionarydelete.aspx"
                dependencies(1) = "~/Admin/ewmenu.ascx"
                dependencies(2) = "~/Admin/ewmenu.ascx.vb"
                dependencies(3) = "~/Admin/masterpage.master"
                dependencies(4) = "~/Admin/masterpage.master.vb"
                dependencies(5) = "~/Admin/CompanyBranchDictionarydelete.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is measured in seconds, so this lets a request run far longer than the
            ' default before the server aborts it.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As System.Web.UI.Control)
            ' The template adds no child controls. It only redirects rendering of the content
            ' container to __RenderContent, so all of this page's markup is written there.
            __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf __RenderContent))
        End Sub

        Private Sub __RenderContent(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
            ' Fixed markup is copied from the shared string resource as slices given by offset and
            ' length. The slices are interleaved in order with the dynamic writes.
            Me.WriteUTF8ResourceString(__w, 9874, 644, True)
            __w.Write(vbCrLf & "CompanyBranchDictionary_delete.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(__w, 10518, 370, True)
            ' TotalRecs is tested only after the recordset has been loaded, so the check depends
            ' on this call coming first.
            CompanyBranchDictionary_delete.Recordset = CompanyBranchDictionary_delete.LoadRecordset()
            ' When no record matches, the open recordset is closed and disposed before
            ' Page_Terminate is called with the list page name.
            If CompanyBranchDictionary_delete.TotalRecs <= 0 Then
                If CompanyBranchDictionary_delete.Recordset IsNot Nothing Then
                    CompanyBranchDictionary_delete.Recordset.Close()
                    CompanyBranchDictionary_delete.Recordset.Dispose()
                End If
                CompanyBranchDictionary_delete.Page_Terminate("CompanyBranchDictionarylist.aspx")
            End If
            __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
            __w.Write(Language.Phrase("Delete"))
            __w.Write("&nbsp;")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(CompanyBranchDictionary.TableCaption)
            __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
            __w.Write(CompanyBranchDictionary.ReturnUrl)
            __w.Write(""">")
            __w.Write(Language.Phrase("GoBack"))
            __w.Write("</a></p>" & vbCrLf)
            CompanyBranchDictionary_delete.ShowPageHeader()
            CompanyBranchDictionary_delete.ShowMessage()
            ' The hidden "t" input names the table, and a_delete=D marks the post as the delete
            ' action. The form has no action attribute, so it posts back to this same page.
            __w.Write(vbCrLf & "<form method=""post"">" & vbCrLf & "<p />" & vbCrLf & "<input type=""hidden"" name=""t"" id=""t"" value=""CompanyBranchDictionary"" />" & vbCrLf & "<input type=""hidden"" name=""a_delete"" id=""a_delete"" value=""D"" />" & vbCrLf)
            Dim key As Object
            Dim keyValue As String
            For Each key In CompanyBranchDictionary_delete.RecKeys
                ' A composite key is joined with commas, so {"12","3"} becomes "12,3", while a
                ' scalar key such as 7 becomes "7". An array key must be a String array for the
                ' cast to succeed. Each key gets its own key_m input, so the post carries all of
                ' them.
                If IsArray(key) Then keyValue = String.Join(",", DirectCast(key, String())) Else keyValue = Convert.ToString(key)
                __w.Write(vbCrLf & "<input type=""hidden"" name=""key_m"" id=""key_m"" value=""")
                ' The value is HTML-encoded so that quotes or angle brackets in a key stay inside
                ' the value attribute.
                __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(keyValue))
                __w.Write(""" />" & vbCrLf)
            Next
            __w.Write(vbCrLf & "<table class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "<div class=""ewGridMiddlePanel"">" & vbCrLf & "<table cellspacing=""0"" class=""ewTable ewTableSeparate"">" & vbCrLf)
            __w.Write(CompanyBranchDictionary.TableCustomInnerHtml)
            ' The header captions follow the same order as the cells written for each row below. A
            ' column added or moved in one place has to change in the other too.
            __w.Write(vbCrLf & vbTab & "<thead>" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CompanyBranchDictionary.BranchID.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CompanyBranchDictionary.LanguageID.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CompanyBranchDictionary.zName.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CompanyBranchDictionary.Address.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CompanyBranchDictionary.UserID_Add.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CompanyBranchDictionary.Date_Add.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CompanyBranchDictionary.UserID_Edit.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
            __w.Write(CompanyBranchDictionary.Date_Edit.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf & vbTab & "</thead>" & vbCrLf & vbTab & "<tbody>" & vbCrLf)
            ' RecCnt is reset here and counts one per record read, so after the loop it equals the
            ' number of rows rendered.
            CompanyBranchDictionary_delete.RecCnt = 0
            Do While CompanyBranchDictionary_delete.Recordset.Read()
                CompanyBranchDictionary_delete.RecCnt += 1
                ' Attributes left over from the previous row are cleared first. RowType is then
                ' set, the current record's values are loaded, and RenderRow fills the
                ' ListViewValue and attribute strings that the writes below read. Loading must
                ' come before rendering, and rendering before writing, or a row would show stale
                ' data.
                CompanyBranchDictionary.ResetAttrs()
                CompanyBranchDictionary.RowType = 1
                CompanyBranchDictionary_delete.LoadRowValues(CompanyBranchDictionary_delete.Recordset)
                CompanyBranchDictionary_delete.RenderRow()
                __w.Write(vbCrLf & vbTab & "<tr")
                __w.Write(CompanyBranchDictionary.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyBranchDictionary.BranchID.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CompanyBranchDictionary.BranchID.ViewAttributes)
                __w.Write(">")
                __w.Write(CompanyBranchDictionary.BranchID.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyBranchDictionary.LanguageID.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CompanyBranchDictionary.LanguageID.ViewAttributes)
                __w.Write(">")
                __w.Write(CompanyBranchDictionary.LanguageID.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyBranchDictionary.zName.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CompanyBranchDictionary.zName.ViewAttributes)
                __w.Write(">")
                __w.Write(CompanyBranchDictionary.zName.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyBranchDictionary.Address.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CompanyBranchDictionary.Address.ViewAttributes)
                __w.Write(">")
                __w.Write(CompanyBranchDictionary.Address.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyBranchDictionary.UserID_Add.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CompanyBranchDictionary.UserID_Add.ViewAttributes)
                __w.Write(">")
                __w.Write(CompanyBranchDictionary.UserID_Add.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyBranchDictionary.Date_Add.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CompanyBranchDictionary.Date_Add.ViewAttributes)
                __w.Write(">")
                __w.Write(CompanyBranchDictionary.Date_Add.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyBranchDictionary.UserID_Edit.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CompanyBranchDictionary.UserID_Edit.ViewAttributes)
                __w.Write(">")
                __w.Write(CompanyBranchDictionary.UserID_Edit.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyBranchDictionary.Date_Edit.CellAttributes)
                __w.Write(">" & vbCrLf & "<div")
                __w.Write(CompanyBranchDictionary.Date_Edit.ViewAttributes)
                __w.Write(">")
                __w.Write(CompanyBranchDictionary.Date_Edit.ListViewValue)
                __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            Loop
            ' The reader is closed and disposed once every row has been written, so the data
            ' connection is released before the footer is rendered.
            CompanyBranchDictionary_delete.Recordset.Close()
            CompanyBranchDictionary_delete.Recordset.Dispose()
            __w.Write(vbCrLf & vbTab & "</tbody>" & vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""Action"" id=""Action"" value=""")
            ' The button caption comes from the DeleteBtn phrase via ew_BtnCaption. Submitting the
            ' form sends Action together with the t, a_delete and key_m inputs written above.
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("DeleteBtn")))
            __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
            CompanyBranchDictionary_delete.ShowPageFooter()
            ' This script block holds only commented placeholder lines, so it runs nothing in the
            ' browser.
            __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As CompanyBranchDictionarydelete)
            ' The code page is set before the master page and culture so that the response
            ' encoding matches the UTF-8 slices written by __RenderContent.
            __ctrl.CodePage = 65001
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            ' The master page supplies the layout, and this template fills its "Content"
            ' placeholder. Building the template calls __BuildControlContent, which hooks up
            ' __RenderContent.
            Me.AddContentTemplate("Content", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent)))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The resource pointer is set before the tree is built because __RenderContent reads
            ' its text slices from this resource.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            ' The dependency list prepared in the constructor is attached to every instance, not
            ' just the first one.
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 94597564
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' The request goes straight to the base handler, which runs the page life cycle that
            ' ends in __RenderContent.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace

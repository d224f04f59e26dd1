' Renders the edit form for one CompanyFAQ record inside the master page's Content placeholder.
' The constructor loads the shared string resource and file dependencies once, and
' FrameworkInitialize attaches them to each instance before building the control tree.
' __BuildControlTree registers a content template whose builder sets __RenderContent as the render
' delegate, so the form is written when that placeholder renders. __RenderContent writes
' client-side validation script, then one table row per visible field from the CompanyFAQ object,
' a hidden key field, an optional embedded detail grid and the submit button.
Option Explicit On

Imports System.Collections.Generic
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Collections.Specialized
Imports ASP

Namespace ASP
    ''' <summary>
    ''' Page class derived from the code-behind CompanyFAQedit; it fills in the markup while the
    ''' base class supplies CompanyFAQ, CompanyFAQ_edit, Language and the working fields used in
    ''' rendering.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class CompanyFAQedit
        Inherits Global.CompanyFAQedit

        ''' <summary>
        ''' Set by the first constructed instance so the resource and dependency setup below runs
        ''' once per application domain, not once per request.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the page's string resource, from which WriteUTF8ResourceString copies fixed blocks
        ''' of markup; FrameworkInitialize points each instance at it.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped list of the files this page depends on, built once from the paths in the
        ''' constructor and added to every instance.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Admin/CompanyFAQedit.aspx"
            ' Only the first instance reaches this block; later instances reuse the shared values
            ' it stores.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' VB array bounds are inclusive, so this holds six paths, indexes 0 through 5.
                Dim dependencies(5) As String
                dependencies(0) = "~/Admin/CompanyFAQedit.aspx"
                dependencies(1) = "~/Admin/ewmenu.ascx"
                dependencies(2) = "~/Admin/ewmenu.ascx.vb"
                dependencies(3) = "~/Admin/masterpage.master"
                dependencies(4) = "~/Admin/masterpage.master.vb"
                dependencies(5) = "~/Admin/CompanyFAQedit.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As Control)
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
        End Sub

        ''' <summary>
        ''' Writes the whole form body as a fixed sequence of static resource blocks and dynamic
        ''' values, so moving a write changes the HTML and script structure.
        ''' </summary>
        Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            ' Writes a stored block of markup and script from the string resource; the dynamic
            ' writes that follow finish its unterminated JavaScript strings.
            Me.WriteUTF8ResourceString(__w, 11831, 821, True)
            ' Field captions are JavaScript-encoded because they land inside quoted script strings
            ' of the required-field error messages.
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(CompanyFAQ.CompanyID.FldCaption))
            ' Each generated check looks up the form element "x" + infix + "_Field" and, if it has
            ' no value, returns an error built from the EnterRequiredField phrase plus the
            ' caption.
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_FAQName_Unused""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(CompanyFAQ.FAQName_Unused.FldCaption))
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Sort""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(CompanyFAQ.Sort.FldCaption))
            ' Sort is checked twice: first as required, then as an integer, with hidden inputs
            ' skipped by the type test.
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Sort""];" & vbCrLf & vbTab & vbTab & "if (elm && elm.type != ""hidden"" && !ew_CheckInteger(elm.value)) // skip hidden field" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, """)
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(CompanyFAQ.Sort.FldErrMsg))
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_ApplicationIDs""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(CompanyFAQ.ApplicationIDs.FldCaption))
            Me.WriteUTF8ResourceString(__w, 12652, 1111, True)
            ' Turns on the client validation built above for the CompanyFAQ_edit script object.
            __w.Write(vbCrLf & "CompanyFAQ_edit.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(__w, 13763, 455, True)
            __w.Write(Language.Phrase("Edit"))
            __w.Write("&nbsp;")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(CompanyFAQ.TableCaption)
            ' ReturnUrl is written unencoded into the href of the Go Back link.
            __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
            __w.Write(CompanyFAQ.ReturnUrl)
            __w.Write(""">")
            __w.Write(Language.Phrase("GoBack"))
            __w.Write("</a></p>" & vbCrLf)
            ' Header and message output are requested at this point, between the page title and
            ' the form table.
            CompanyFAQ_edit.ShowPageHeader()
            CompanyFAQ_edit.ShowMessage()
            Me.WriteUTF8ResourceString(__w, 14218, 436, True)
            ' i, j and k are loop counters; the other working variables used below are not
            ' declared here, which Option Explicit On only allows because they are declared
            ' elsewhere and reachable from this class.
            Dim i, j, k As Integer
            Dim sDetailQry As String
            ' Every field row is written only when that field is Visible; a hidden field leaves no
            ' row and no input in the form.
            If CompanyFAQ.CompanyID.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_CompanyID""")
                __w.Write(CompanyFAQ.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(CompanyFAQ.CompanyID.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyFAQ.CompanyID.CellAttributes)
                __w.Write("><span id=""el_CompanyID"">" & vbCrLf & "<select id=""x_CompanyID"" name=""x_CompanyID""")
                __w.Write(CompanyFAQ.CompanyID.EditAttributes)
                __w.Write(">" & vbCrLf)
                ' Cleared whenever an option matches the current value.
                emptywrk = True
                ' EditValue must be an ArrayList of OrderedDictionary entries; otherwise the
                ' select is written with no options.
                If AspNetMaker9_Travel_System_Centralized.ew_IsArrayList(CompanyFAQ.CompanyID.EditValue) Then
                    alwrk = CType(CompanyFAQ.CompanyID.EditValue, ArrayList)
                    For i = 0 To alwrk.Count - 1
                        odwrk = CType(alwrk(i), OrderedDictionary)
                        ' Entry 0 of each dictionary is the option value and entry 1 its display
                        ' text; the option equal to CurrentValue gets selected, e.g. CurrentValue
                        ' 3 selects the entry whose key is 3.
                        If AspNetMaker9_Travel_System_Centralized.ew_SameStr(odwrk(0), CompanyFAQ.CompanyID.CurrentValue) Then
                            selwrk = " selected=""selected"""
                            emptywrk = False
                        Else
                            selwrk = ""
                        End If
                        __w.Write(vbCrLf & "<option value=""")
                        ' Only the option value is HTML-encoded; the display text below is written
                        ' as stored.
                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(odwrk(0)))
                        __w.Write("""")
                        __w.Write(selwrk)
                        __w.Write(">" & vbCrLf)
                        __w.Write(odwrk(1))
                        __w.Write(vbCrLf & "</option>" & vbCrLf)
                    Next
                End If
                __w.Write(vbCrLf & "</select>" & vbCrLf & "</span>")
                __w.Write(CompanyFAQ.CompanyID.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If CompanyFAQ.FAQName_Unused.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_FAQName_Unused""")
                __w.Write(CompanyFAQ.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(CompanyFAQ.FAQName_Unused.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyFAQ.FAQName_Unused.CellAttributes)
                __w.Write("><span id=""el_FAQName_Unused"">" & vbCrLf & "<input type=""text"" name=""x_FAQName_Unused"" id=""x_FAQName_Unused"" size=""30"" maxlength=""100"" value=""")
                ' EditValue goes into the value attribute as given, so any encoding must already
                ' have been applied to it.
                __w.Write(CompanyFAQ.FAQName_Unused.EditValue)
                __w.Write("""")
                __w.Write(CompanyFAQ.FAQName_Unused.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(CompanyFAQ.FAQName_Unused.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If CompanyFAQ.Sort.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Sort""")
                __w.Write(CompanyFAQ.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(CompanyFAQ.Sort.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyFAQ.Sort.CellAttributes)
                __w.Write("><span id=""el_Sort"">" & vbCrLf & "<input type=""text"" name=""x_Sort"" id=""x_Sort"" size=""30"" value=""")
                __w.Write(CompanyFAQ.Sort.EditValue)
                __w.Write("""")
                __w.Write(CompanyFAQ.Sort.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(CompanyFAQ.Sort.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' Show has no required indicator and no client check, matching the script above.
            If CompanyFAQ.Show.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Show""")
                __w.Write(CompanyFAQ.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(CompanyFAQ.Show.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyFAQ.Show.CellAttributes)
                __w.Write("><span id=""el_Show"">" & vbCrLf)
                ' The checkbox posts "1" when ticked and is pre-checked only when the current
                ' value compares equal to "1".
                If AspNetMaker9_Travel_System_Centralized.ew_SameStr(CompanyFAQ.Show.CurrentValue, "1") Then
                    selwrk = " checked=""checked"""
                Else
                    selwrk = ""
                End If
                __w.Write(vbCrLf & "<input type=""checkbox"" name=""x_Show"" id=""x_Show"" value=""1""")
                __w.Write(selwrk)
                __w.Write(CompanyFAQ.Show.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(CompanyFAQ.Show.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If CompanyFAQ.ApplicationIDs.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_ApplicationIDs""")
                __w.Write(CompanyFAQ.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(CompanyFAQ.ApplicationIDs.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(CompanyFAQ.ApplicationIDs.CellAttributes)
                ' The hidden template div keeps a checkbox with a {value} placeholder next to the
                ' real list.
                __w.Write("><span id=""el_ApplicationIDs"">" & vbCrLf & "<div id=""tp_x_ApplicationIDs"" class=""")
                __w.Write("ewTemplate")
                __w.Write("""><input type=""checkbox"" name=""x_ApplicationIDs"" id=""x_ApplicationIDs"" value=""{value}""")
                __w.Write(CompanyFAQ.ApplicationIDs.EditAttributes)
                ' The list is laid out in 8 columns, the same count passed to the column helper
                ' below.
                __w.Write(" /></div>" & vbCrLf & "<div id=""dsl_x_ApplicationIDs"" data-repeatcolumn=""8"" class=""ewItemList"">" & vbCrLf)
                ' Reset so any matching application clears it.
                emptywrk = True
                If AspNetMaker9_Travel_System_Centralized.ew_IsArrayList(CompanyFAQ.ApplicationIDs.EditValue) Then
                    alwrk = CType(CompanyFAQ.ApplicationIDs.EditValue, ArrayList)
                    ' Current selections arrive as one comma-separated string, e.g. "2,5" gives
                    ' {"2","5"}, which checks the boxes whose values are 2 and 5.
                    armultiwrk = Convert.ToString(CompanyFAQ.ApplicationIDs.CurrentValue).Split(New Char() {","c})
                    For j = 0 To alwrk.Count - 1
                        odwrk = CType(alwrk(j), OrderedDictionary)
                        selwrk = ""
                        ' Stops at the first match, since one match is enough to check the box.
                        For k = 0 To armultiwrk.GetUpperBound(0)
                            If AspNetMaker9_Travel_System_Centralized.ew_SameStr(odwrk(0), armultiwrk(k)) Then
                                selwrk = " checked=""checked"""
                                emptywrk = False
                                Exit For
                            End If
                        Next
                        ' Called with the last index, the current index and 8 columns, with 1
                        ' before each item and 2 after it; its returned markup surrounds each
                        ' checkbox.
                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_RepeatColumnTable(alwrk.Count - 1, j, 8, 1))
                        __w.Write(vbCrLf & "<label><input type=""checkbox"" name=""x_ApplicationIDs"" id=""x_ApplicationIDs"" value=""")
                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(odwrk(0)))
                        __w.Write("""")
                        __w.Write(selwrk)
                        __w.Write(CompanyFAQ.ApplicationIDs.EditAttributes)
                        __w.Write(" />")
                        __w.Write(odwrk(1))
                        __w.Write("</label>" & vbCrLf)
                        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_RepeatColumnTable(alwrk.Count - 1, j, 8, 2))
                        __w.Write(vbCrLf)
                    Next
                End If
                __w.Write(vbCrLf & "</div>" & vbCrLf & "</span>")
                __w.Write(CompanyFAQ.ApplicationIDs.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' The record key travels in a hidden, HTML-encoded field so the posted form identifies
            ' which FAQ to update.
            __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<input type=""hidden"" name=""x_FAQID"" id=""x_FAQID"" value=""")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(CompanyFAQ.FAQID.CurrentValue))
            __w.Write(""" />" & vbCrLf & "<p />" & vbCrLf)
            ' The detail grid is embedded only when CompanyFAQDictionary is the current detail
            ' table and allows detail editing.
            If CompanyFAQ.CurrentDetailTable = "CompanyFAQDictionary" AndAlso CompanyFAQDictionary.DetailEdit Then
                __w.Write(vbCrLf & "<br />" & vbCrLf)
                sDetailQry = CompanyFAQDictionary.DetailParms
                ' With FAQID 7 and EventCancelled False the query ends
                ' "&FAQID=7&mastereventcancelled=0".
                sDetailQry = sDetailQry & "&FAQID=" & AspNetMaker9_Travel_System_Centralized.ew_UrlEncode(CompanyFAQDictionary.FAQID.CurrentValue)
                sDetailQry = sDetailQry & ("&mastereventcancelled=" & IIf(CompanyFAQ.EventCancelled, "1", "0"))
                ' Server.Execute runs the grid page within this request, so its output goes into
                ' this response before the submit button.
                Me.Server.Execute("CompanyFAQDictionarygrid.aspx?" & sDetailQry)
                __w.Write(vbCrLf & "<br />" & vbCrLf)
            End If
            __w.Write(vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("EditBtn")))
            __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
            ' Footer output is requested after the form is closed.
            CompanyFAQ_edit.ShowPageFooter()
            __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As CompanyFAQedit)
            ' 65001 is the UTF-8 code page, matching the UTF-8 resource blocks written during
            ' rendering.
            __ctrl.CodePage = 65001
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            ' The Content template builder only installs __RenderContent as the render delegate of
            ' its container; no child controls are parsed for it.
            Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' Must run before rendering, because every WriteUTF8ResourceString call reads from the
            ' resource set here.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            ' Uses the wrapped list built in the constructor, which is why the constructor must
            ' have run first.
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -254447832
        End Function

        ''' <summary>
        ''' Adds nothing; the base class handles the request.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace

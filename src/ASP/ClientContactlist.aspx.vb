' Renders an admin list page for client contact records, with paging, sortable column headers and
' optional export handling. The constructor fills shared fields once per application domain with
' the page's string resource and its wrapped file dependencies. FrameworkInitialize then attaches
' that resource, builds the control tree against the master page and registers those dependencies.
' The "Content" template does not build child controls: it installs __RenderContent as a render
' delegate, so all of the body is written straight to the HtmlTextWriter when the page renders.
' __RenderContent drives the paging counters on ClientContact_list (StartRec, DisplayRecs,
' StopRec, RecCnt, RowCnt) in a fixed order: load the recordset, settle the start and stop
' positions, skip earlier rows, render one page of rows, then close the recordset before the lower
' pager is written.
Imports System.Web.UI

Namespace ASP

    ''' <summary>
    ''' Page class that the request pipeline instantiates; it inherits the page logic and exposes
    ''' the members used during rendering, such as ClientContact and ClientContact_list.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class ClientContactlist
        Inherits Global.ClientContactlist

        ''' <summary>
        ''' Shared by every instance in the application domain, so the setup block in the
        ''' constructor runs on the first construction and is skipped afterwards. It is set to True
        ''' only after both resource fields are filled.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Result of ReadStringResource, kept for all instances. FrameworkInitialize passes it to
        ''' SetStringResourcePointer, which must happen before __RenderContent calls
        ''' WriteUTF8ResourceString with byte offsets into it.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped form of the six dependency paths, built once in the constructor and attached to
        ''' every instance in FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        ''' <summary>
        ''' Sets the virtual path for each instance. On the first construction only, it also caches
        ''' the string resource and the file dependency list in the shared fields.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Public Sub New()
            ' Assigned before the shared setup runs. ReadStringResource and
            ' GetWrappedFileDependencies are page members that run after it, so the path is
            ' already in place when they execute.
            Me.AppRelativeVirtualPath = "~/Admin/ClientContactlist.aspx"
            ' The shared fields are filled only when the flag is still False. Later instances
            ' reuse the cached objects instead of reading them again.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' In Visual Basic the bound is the upper index, so New String(5) gives six slots,
                ' 0 through 5, one for each path assigned below.
                Dim dependencies As String() = New String(5) {}
                dependencies(0) = "~/Admin/ClientContactlist.aspx"
                dependencies(1) = "~/Admin/ewmenu.ascx"
                dependencies(2) = "~/Admin/ewmenu.ascx.vb"
                dependencies(3) = "~/Admin/masterpage.master"
                dependencies(4) = "~/Admin/masterpage.master.vb"
                dependencies(5) = "~/Admin/ClientContactlist.aspx.vb"
                ' The wrapped list is stored, not the raw array. FrameworkInitialize hands this
                ' same object to AddWrappedFileDependencies for each instance.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' Set last, so the flag turns True only after both __stringResource and
                ' __fileDependencies hold values.
                __initialized = True
            End If
            ' ScriptTimeout is measured in seconds. This line is outside the first-time block, so
            ' it runs on every construction and applies to each request, not only the first.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Invoked when the "Content" template is instantiated into the master page. Instead of
        ''' adding child controls, it sets a render delegate, so the container's output comes
        ''' entirely from __RenderContent at render time.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Sub __BuildControlContent(ByVal __ctrl As Control)
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__RenderContent))
        End Sub

        ''' <summary>
        ''' Writes the whole body of the page in document order: client script, title and export
        ''' options, the upper pager panel, the grid form with header and rows, the lower pager
        ''' panel, the footer and a startup script. Besides writing HTML, it mutates paging state on
        ''' ClientContact_list, so the order of the steps here matters. The recordset is opened near
        ''' the start and closed once the grid is done.
        ''' </summary>
        Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            __w.Write(vbCrLf)
            ' Client-side script is emitted only when no export format is requested. The inline
            ' ValidateRequired assignment sits between two stored byte ranges of the page
            ' resource: offset 0 for 558 bytes, then offset 558 for 764 bytes, that is, bytes 558
            ' through 1321.
            If ew_Empty(ClientContact.Export) Then
                Me.WriteUTF8ResourceString(__w, 0, 558, True)
                __w.Write(vbCrLf & "ClientContact_list.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
                Me.WriteUTF8ResourceString(__w, 558, 764, True)
            End If
            If Not ew_Empty(ClientContact.Export) AndAlso ClientContact.Export = "print" Then
            End If
            ' Opens the reader that the row loop consumes. TotalRecs, StartRec and DisplayRecs are
            ' all read after this call, so the paging decisions below follow it.
            ClientContact_list.Recordset = ClientContact_list.LoadRecordset()
            ' Defaults the first record position to 1. SetUpStartRec may move it below, unless an
            ' export of all records is in progress.
            ClientContact_list.StartRec = 1

            ' Set the last record to display
            If ClientContact_list.DisplayRecs <= 0 Then
                ' A non-positive page size means one page with every record. For example,
                ' DisplayRecs 0 with TotalRecs 37 becomes 37, so the single page covers records 1
                ' to 37.
                ClientContact_list.DisplayRecs = ClientContact_list.TotalRecs
            End If

            ' When exporting all records, StartRec stays at 1 so the export begins with the first
            ' record. Otherwise SetUpStartRec adjusts it for the requested page.
            If Not (ClientContact.ExportAll AndAlso ew_NotEmpty(ClientContact.Export)) Then
                ClientContact_list.SetUpStartRec() ' Set up start record position
            End If
            ' Title paragraph: a localized table-type phrase followed by the table caption. The
            ' export options are rendered before the paragraph closes.
            __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"" style=""white-space: nowrap;"">")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(ClientContact.TableCaption)
            __w.Write(vbCrLf & "&nbsp;&nbsp;")
            ' Called between the caption and the closing paragraph tag, with the "body" argument.
            ClientContact_list.ExportOptions.Render("body")
            __w.Write(vbCrLf & "</p>" & vbCrLf)
            ' Header text and any pending message are shown after the title and before the outer
            ' grid table opens.
            ClientContact_list.ShowPageHeader()
            ClientContact_list.ShowMessage()
            ' Outer grid table. Its single cell wraps the upper panel, the grid form and the lower
            ' panel, and it is closed near the end of this method.
            __w.Write(vbCrLf & "<br />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf)
            ' The upper panel (pager plus Add link) appears only for normal viewing, never in
            ' export output.
            If ew_Empty(ClientContact.Export) Then
                __w.Write(vbCrLf & "<div class=""ewGridUpperPanel"">" & vbCrLf)
                ' The pager form is left out while the grid is in gridadd or gridedit mode, so
                ' page navigation is not offered in the middle of a grid edit.
                If ClientContact.CurrentAction <> "gridadd" AndAlso ClientContact.CurrentAction <> "gridedit" Then
                    __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                    ' The pager is created lazily and kept on ClientContact_list. The lower panel
                    ' checks it again and normally reuses this same instance.
                    If ClientContact_list.Pager Is Nothing Then
                        ' Built from the current start record, page size and total count, so it
                        ' must come after SetUpStartRec and the DisplayRecs adjustment above.
                        ClientContact_list.Pager = New cPrevNextPager(ClientContact_list.StartRec, ClientContact_list.DisplayRecs, ClientContact_list.TotalRecs)
                    End If
                    ' With at least one record, the full navigator is shown. Otherwise the else
                    ' branch prints one explanatory message in its place.
                    If ClientContact_list.Pager.RecordCount > 0 Then
                        __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Page"))
                        __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                        ' Each navigation button is either a link or a greyed image, depending on
                        ' its Enabled flag. The link is PageUrl followed directly by "start=" and
                        ' the button's Start value; no separator is added here.
                        If ClientContact_list.Pager.FirstButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(ClientContact_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(ClientContact_list.Pager.FirstButton.Start)
                            __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            ' The disabled state keeps the same localized alt text but has no
                            ' link, so the button cannot be clicked.
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                        ' The previous-page button follows the same link or disabled pattern,
                        ' using PrevButton.Start as the target record.
                        If ClientContact_list.Pager.PrevButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(ClientContact_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(ClientContact_list.Pager.PrevButton.Start)
                            __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerPrevious"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerPrevious"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        ' The page-number box shows Pager.CurrentPage under the name and id
                        ' "pageno". It lives inside the ewpagerform form, which declares no
                        ' method, so a browser submits it as a GET to the current URL.
                        __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                        __w.Write("pageno")
                        __w.Write(""" id=""")
                        __w.Write("pageno")
                        __w.Write(""" value=""")
                        __w.Write(ClientContact_list.Pager.CurrentPage)
                        __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                        ' The next-page button uses the same pattern with NextButton.Start.
                        If ClientContact_list.Pager.NextButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(ClientContact_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(ClientContact_list.Pager.NextButton.Start)
                            __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                        ' The last-page button uses the same pattern with LastButton.Start.
                        If ClientContact_list.Pager.LastButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(ClientContact_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(ClientContact_list.Pager.LastButton.Start)
                            __w.Write("""><img src=""aspximages/last.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerLast"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerLast"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
                        __w.Write(Language.Phrase("Of"))
                        __w.Write("&nbsp;")
                        ' Completes the "Page [box] of N" text with the pager's PageCount.
                        __w.Write(ClientContact_list.Pager.PageCount)
                        __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Record"))
                        __w.Write("&nbsp;")
                        ' The record range text reads "Record FromIndex To ToIndex Of
                        ' RecordCount", with all three numbers taken from the pager.
                        __w.Write(ClientContact_list.Pager.FromIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("To"))
                        __w.Write("&nbsp;")
                        __w.Write(ClientContact_list.Pager.ToIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("Of"))
                        __w.Write("&nbsp;")
                        __w.Write(ClientContact_list.Pager.RecordCount)
                        __w.Write("</span>" & vbCrLf)
                    Else
                        ' With no records, the message depends on permission first. Without list
                        ' permission, NoPermission is shown whatever the search state.
                        If Security.CanList Then
                            ' When SearchWhere equals this exact string, the user is asked to
                            ' enter search criteria. Any other empty result shows NoRecord.
                            If ClientContact_list.SearchWhere = "0=101" Then
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("EnterSearchCriteria"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("NoRecord"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            End If
                        Else
                            __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("NoPermission"))
                            __w.Write("</span>" & vbCrLf & vbTab)
                        End If
                    End If
                    __w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                    ' The records-per-page selector appears only when there is at least one
                    ' record. Changing it submits the pager form at once through onchange.
                    If ClientContact_list.TotalRecs > 0 Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                        __w.Write(Language.Phrase("RecordsPerPage"))
                        ' The hidden "t" field carries the table name "ClientContact" along with
                        ' the RecPerPage choice when the form is submitted.
                        __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""ClientContact"" />" & vbCrLf & "<select name=""")
                        __w.Write("RecPerPage")
                        __w.Write(""" id=""")
                        __w.Write("RecPerPage")
                        __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                        ' An option is marked selected only when DisplayRecs equals it exactly. If
                        ' DisplayRecs is something else, for example 37 after the whole-set rule
                        ' above, no option is marked, and browsers then show the first option, 20.
                        If ClientContact_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                        __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                        If ClientContact_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                        __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                        If ClientContact_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                        __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
                End If
                __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
                ' The Add link appears only for users with add permission and points to AddUrl.
                If Security.CanAdd Then
                    __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                    __w.Write(ClientContact_list.AddUrl)
                    __w.Write(""">")
                    __w.Write(Language.Phrase("AddLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                End If
                __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
            End If
            ' The grid sits in its own POST form, named fClientContactlist, separate from the GET
            ' pager form. It repeats the hidden "t" field.
            __w.Write(vbCrLf & "<form name=""fClientContactlist"" id=""fClientContactlist"" class=""ewForm"" method=""post"">" & vbCrLf & "<input type=""hidden"" name=""t"" id=""t"" value=""ClientContact"" />" & vbCrLf & "<div id=""gmp_ClientContact"" class=""ewGridMiddlePanel"">" & vbCrLf)
            ' The header and rows are written only when TotalRecs is positive. Otherwise the form
            ' contains only the empty middle panel div.
            If ClientContact_list.TotalRecs > 0 Then
                __w.Write(vbCrLf & "<table cellspacing=""0"" data-rowhighlightclass=""ewTableHighlightRow"" data-rowselectclass=""ewTableSelectRow"" data-roweditclass=""ewTableEditRow"" class=""ewTable ewTableSeparate"">" & vbCrLf)
                ' Custom inner HTML for the table is inserted right after the opening tag and
                ' before the header section.
                __w.Write(ClientContact.TableCustomInnerHtml)
                __w.Write(vbCrLf & "<thead><!-- Table header -->" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf)

                ' Render list options
                ClientContact_list.RenderListOptions()

                ' Render list options (header, left)
                ClientContact_list.ListOptions.Render("header", "left")
                ' Every column header follows one pattern. If the field is hidden, no cell is
                ' written. If SortUrl returns "", the cell holds the plain caption. Otherwise the
                ' caption sits in a clickable div that calls ew_Sort with the sort URL on
                ' mousedown, and an arrow reflects the field's current Sort value.
                If ClientContact.CompanyID.Visible Then ' CompanyID
                    If ClientContact.SortUrl(ClientContact.CompanyID) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(ClientContact.CompanyID.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(ClientContact.SortUrl(ClientContact.CompanyID))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(ClientContact.CompanyID.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        ' An up arrow is shown for "ASC" and a down arrow for "DESC". Any other
                        ' Sort value, including "", leaves the 10-pixel arrow cell empty.
                        If ClientContact.CompanyID.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf ClientContact.CompanyID.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' Same header pattern as above for RegisteredFromApplicationID.
                If ClientContact.RegisteredFromApplicationID.Visible Then ' RegisteredFromApplicationID
                    If ClientContact.SortUrl(ClientContact.RegisteredFromApplicationID) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(ClientContact.RegisteredFromApplicationID.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(ClientContact.SortUrl(ClientContact.RegisteredFromApplicationID))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(ClientContact.RegisteredFromApplicationID.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If ClientContact.RegisteredFromApplicationID.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf ClientContact.RegisteredFromApplicationID.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' Same header pattern as above for ClientID.
                If ClientContact.ClientID.Visible Then ' ClientID
                    If ClientContact.SortUrl(ClientContact.ClientID) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(ClientContact.ClientID.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(ClientContact.SortUrl(ClientContact.ClientID))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(ClientContact.ClientID.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If ClientContact.ClientID.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf ClientContact.ClientID.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' Same header pattern as above for ClientContactTypeID.
                If ClientContact.ClientContactTypeID.Visible Then ' ClientContactTypeID
                    If ClientContact.SortUrl(ClientContact.ClientContactTypeID) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(ClientContact.ClientContactTypeID.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(ClientContact.SortUrl(ClientContact.ClientContactTypeID))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(ClientContact.ClientContactTypeID.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If ClientContact.ClientContactTypeID.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf ClientContact.ClientContactTypeID.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' Same header pattern as above for Contact.
                If ClientContact.Contact.Visible Then ' Contact
                    If ClientContact.SortUrl(ClientContact.Contact) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(ClientContact.Contact.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(ClientContact.SortUrl(ClientContact.Contact))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(ClientContact.Contact.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If ClientContact.Contact.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf ClientContact.Contact.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' Same header pattern as above for IsActive. Only the body cell differs: it shows
                ' a checkbox.
                If ClientContact.IsActive.Visible Then ' IsActive
                    If ClientContact.SortUrl(ClientContact.IsActive) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(ClientContact.IsActive.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(ClientContact.SortUrl(ClientContact.IsActive))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(ClientContact.IsActive.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If ClientContact.IsActive.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf ClientContact.IsActive.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' Same header pattern as above for the field named Sort. Its own sort direction is
                ' read through Sort.Sort.
                If ClientContact.Sort.Visible Then ' Sort
                    If ClientContact.SortUrl(ClientContact.Sort) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(ClientContact.Sort.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(ClientContact.SortUrl(ClientContact.Sort))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(ClientContact.Sort.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If ClientContact.Sort.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf ClientContact.Sort.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' Same header pattern as above for CreateDate.
                If ClientContact.CreateDate.Visible Then ' CreateDate
                    If ClientContact.SortUrl(ClientContact.CreateDate) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(ClientContact.CreateDate.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(ClientContact.SortUrl(ClientContact.CreateDate))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(ClientContact.CreateDate.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If ClientContact.CreateDate.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf ClientContact.CreateDate.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If

                ' Render list options (header, right)
                ClientContact_list.ListOptions.Render("header", "right")
                ' The header row closes here, and the body section opens before the stop position
                ' is computed.
                __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</thead>" & vbCrLf & "<tbody><!-- Table body -->" & vbCrLf)
                ' StopRec is the last record number to render. When exporting all records it is
                ' the total. Otherwise it is the page's last record, capped at the total. With
                ' StartRec 21 and DisplayRecs 20, a total of 45 gives StopRec 40 (45 > 40), and a
                ' total of 30 gives StopRec 30.
                If (ClientContact.ExportAll AndAlso ew_NotEmpty(ClientContact.Export)) Then
                    ClientContact_list.StopRec = ClientContact_list.TotalRecs
                Else
                    If ClientContact_list.TotalRecs > ClientContact_list.StartRec + ClientContact_list.DisplayRecs - 1 Then
                        ClientContact_list.StopRec = ClientContact_list.StartRec + ClientContact_list.DisplayRecs - 1
                    Else
                        ClientContact_list.StopRec = ClientContact_list.TotalRecs
                    End If
                End If
                ' Rows before StartRec are skipped by reading them forward. RecCnt grows by one
                ' only for each read that succeeds. With StartRec 21, up to 20 rows are consumed
                ' and RecCnt ends 20 higher if all of them exist.
                If ClientContact_list.Recordset IsNot Nothing AndAlso ClientContact_list.Recordset.HasRows Then
                    Dim i As Integer
                    For i = 1 To ClientContact_list.StartRec - 1
                        If ClientContact_list.Recordset.Read() Then
                            ClientContact_list.RecCnt += 1
                        End If
                    Next
                ElseIf (Not ClientContact.AllowAddDeleteRow) AndAlso ClientContact_list.StopRec = 0 Then
                    ClientContact_list.StopRec = ClientContact.GridAddRowCount
                End If

                ' Initialize aggregate
                ClientContact.RowType = 6
                ' RowType was set to 6 just before this, so this ResetAttrs and RenderRow pass
                ' runs once before any data row is loaded or counted.
                ClientContact.ResetAttrs()
                ClientContact_list.RenderRow()
                ' RowCnt counts only the rows actually rendered on this page. It numbers the row
                ' anchors written in the CompanyID cell.
                ClientContact_list.RowCnt = 0
                ' Records whether the reader has run out. Once set, no further Read calls are
                ' made.
                Dim bEof As Boolean = False
                ' Each iteration advances RecCnt by one, so the loop runs StopRec minus the
                ' current RecCnt times even if the reader runs dry earlier. From RecCnt 20 to
                ' StopRec 40, that is 20 iterations.
                Do While ClientContact_list.RecCnt < ClientContact_list.StopRec
                    ' In gridadd mode the reader is never advanced.
                    If ClientContact.CurrentAction <> "gridadd" Then
                        ' Read is called only while rows remain. After the first False, bEof stays
                        ' True and later iterations still count but read nothing.
                        If Not bEof Then bEof = (Not ClientContact_list.Recordset.Read())
                    End If
                    ClientContact_list.RecCnt += 1
                    ' Rows are rendered only once RecCnt reaches StartRec. If the skip loop above
                    ' read fewer rows than intended, for example reaching 18 instead of 20, the
                    ' first two iterations here only catch the count up and write nothing.
                    If ClientContact_list.RecCnt >= ClientContact_list.StartRec Then
                        ' RowCnt starts at 1 for the first rendered row, so anchors are numbered
                        ' 1, 2, 3 and so on within the page.
                        ClientContact_list.RowCnt += 1

                        ' Set up key count
                        ClientContact_list.KeyCount = ew_ConvertToInt(ClientContact_list.RowIndex)

                        ' Init row class and style
                        ClientContact.ResetAttrs()
                        ' The row class is cleared after ResetAttrs, so classes from the previous
                        ' row do not carry over to this one.
                        ClientContact.CssClass = ""
                        If ClientContact.CurrentAction = "gridadd" Then
                        Else
                            ' Outside gridadd, the current reader row is copied into the field
                            ' objects before RenderRow formats them for display.
                            ClientContact_list.LoadRowValues(ClientContact_list.Recordset) ' Load row values
                        End If
                        ' The view row type must be set before RenderRow, which runs just below.
                        ClientContact.RowType = 1 ' Render view

                        ' Set up row attributes
                        ew_SetAttr(ClientContact.RowAttrs, New String(,) {{"onmouseover", "ew_MouseOver(event, this);"}, _
                            {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})

                        ' Render row
                        ClientContact_list.RenderRow()

                        ' Render list options
                        ClientContact_list.RenderListOptions()
                        ' The tr attributes come from ClientContact.RowAttributes, which now
                        ' include the mouse-over, mouse-out and click handlers set above.
                        __w.Write(vbCrLf & vbTab & "<tr")
                        __w.Write(ClientContact.RowAttributes)
                        __w.Write(">" & vbCrLf)

                        ' Render list options (body, left)
                        ClientContact_list.ListOptions.Render("body", "left")
                        ' Each visible field writes a td with its CellAttributes, wrapping a div
                        ' with its ViewAttributes around its ListViewValue. Hidden fields write
                        ' nothing, which keeps body cells aligned with the header cells that
                        ' follow the same Visible checks.
                        If ClientContact.CompanyID.Visible Then ' CompanyID
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(ClientContact.CompanyID.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(ClientContact.CompanyID.ViewAttributes)
                            __w.Write(">")
                            __w.Write(ClientContact.CompanyID.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "<a name=""")
                            ' The anchor name and id combine PageObjName, "_row_" and RowCnt,
                            ' giving names ending in "_row_3" for the third rendered row. The
                            ' anchor is written only when CompanyID is visible.
                            __w.Write(ClientContact_list.PageObjName & "_row_" & ClientContact_list.RowCnt)
                            __w.Write(""" id=""")
                            __w.Write(ClientContact_list.PageObjName & "_row_" & ClientContact_list.RowCnt)
                            __w.Write("""></a></td>" & vbCrLf & vbTab)
                        End If
                        ' Same cell pattern as above for RegisteredFromApplicationID.
                        If ClientContact.RegisteredFromApplicationID.Visible Then ' RegisteredFromApplicationID
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(ClientContact.RegisteredFromApplicationID.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(ClientContact.RegisteredFromApplicationID.ViewAttributes)
                            __w.Write(">")
                            __w.Write(ClientContact.RegisteredFromApplicationID.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        ' Same cell pattern as above for ClientID.
                        If ClientContact.ClientID.Visible Then ' ClientID
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(ClientContact.ClientID.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(ClientContact.ClientID.ViewAttributes)
                            __w.Write(">")
                            __w.Write(ClientContact.ClientID.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        ' Same cell pattern as above for ClientContactTypeID.
                        If ClientContact.ClientContactTypeID.Visible Then ' ClientContactTypeID
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(ClientContact.ClientContactTypeID.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(ClientContact.ClientContactTypeID.ViewAttributes)
                            __w.Write(">")
                            __w.Write(ClientContact.ClientContactTypeID.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        ' Same cell pattern as above for Contact.
                        If ClientContact.Contact.Visible Then ' Contact
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(ClientContact.Contact.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(ClientContact.Contact.ViewAttributes)
                            __w.Write(">")
                            __w.Write(ClientContact.Contact.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        ' IsActive is shown as a disabled checkbox rather than as text.
                        ' ListViewValue goes into the value attribute.
                        If ClientContact.IsActive.Visible Then ' IsActive
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(ClientContact.IsActive.CellAttributes)
                            __w.Write(">" & vbCrLf)
                            ' The box is checked only when the current value converts to the
                            ' string "1". Convert.ToString of Nothing gives "", so a missing value
                            ' shows the box unchecked.
                            If Convert.ToString(ClientContact.IsActive.CurrentValue) = "1" Then
                                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                                __w.Write(ClientContact.IsActive.ListViewValue)
                                ' onclick resets the form, and the disabled attribute blocks user
                                ' changes to the displayed state.
                                __w.Write(""" checked onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
                            Else
                                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                                __w.Write(ClientContact.IsActive.ListViewValue)
                                __w.Write(""" onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
                            End If
                            __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        ' Same cell pattern as above for the field named Sort.
                        If ClientContact.Sort.Visible Then ' Sort
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(ClientContact.Sort.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(ClientContact.Sort.ViewAttributes)
                            __w.Write(">")
                            __w.Write(ClientContact.Sort.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        ' Same cell pattern as above for CreateDate.
                        If ClientContact.CreateDate.Visible Then ' CreateDate
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(ClientContact.CreateDate.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(ClientContact.CreateDate.ViewAttributes)
                            __w.Write(">")
                            __w.Write(ClientContact.CreateDate.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If

                        ' Render list options (body, right)
                        ClientContact_list.ListOptions.Render("body", "right")
                        ' Closes the row after the right-hand list options, so option cells sit on
                        ' both sides of the data cells.
                        __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf)
                    End If
                Loop
                ' The table is closed only inside the TotalRecs branch, which matches where it was
                ' opened.
                __w.Write(vbCrLf & "</tbody>" & vbCrLf & "</table>" & vbCrLf)
            End If
            ' The middle panel and the POST form are closed whether or not any grid was written.
            __w.Write(vbCrLf & "</div>" & vbCrLf & "</form>" & vbCrLf)

            'Close recordset
            If ClientContact_list.Recordset IsNot Nothing Then
                ClientContact_list.Recordset.Close()
                ClientContact_list.Recordset.Dispose()
            End If
            ' Unlike the upper panel, the lower panel is written only when there is at least one
            ' record and no export is requested.
            If ClientContact_list.TotalRecs > 0 Then
                If ew_Empty(ClientContact.Export) Then
                    __w.Write(vbCrLf & "<div class=""ewGridLowerPanel"">" & vbCrLf)
                    ' Same gridadd and gridedit suppression as in the upper pager.
                    If ClientContact.CurrentAction <> "gridadd" AndAlso ClientContact.CurrentAction <> "gridedit" Then
                        __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                        ' The upper panel builds the pager under the same conditions, so this
                        ' check normally finds it already set and reuses it.
                        If ClientContact_list.Pager Is Nothing Then
                            ClientContact_list.Pager = New cPrevNextPager(ClientContact_list.StartRec, ClientContact_list.DisplayRecs, ClientContact_list.TotalRecs)
                        End If
                        ' The lower navigator mirrors the upper one: first, previous, page box,
                        ' next, last, page count and record range.
                        If ClientContact_list.Pager.RecordCount > 0 Then
                            __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("Page"))
                            __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                            ' The first-page button uses the same link or disabled pattern as
                            ' above.
                            If ClientContact_list.Pager.FirstButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(ClientContact_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(ClientContact_list.Pager.FirstButton.Start)
                                __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerFirst"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerFirst"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                            ' The previous-page button uses the same link or disabled pattern as
                            ' above.
                            If ClientContact_list.Pager.PrevButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(ClientContact_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(ClientContact_list.Pager.PrevButton.Start)
                                __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerPrevious"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerPrevious"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            ' This second "pageno" input uses the same name and id as the one in
                            ' the upper form. Each sits in its own ewpagerform form.
                            __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                            __w.Write("pageno")
                            __w.Write(""" id=""")
                            __w.Write("pageno")
                            __w.Write(""" value=""")
                            __w.Write(ClientContact_list.Pager.CurrentPage)
                            __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                            ' The next-page button uses the same link or disabled pattern as
                            ' above.
                            If ClientContact_list.Pager.NextButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(ClientContact_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(ClientContact_list.Pager.NextButton.Start)
                                __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerNext"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerNext"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                            ' The last-page button uses the same link or disabled pattern as
                            ' above.
                            If ClientContact_list.Pager.LastButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(ClientContact_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(ClientContact_list.Pager.LastButton.Start)
                                __w.Write("""><img src=""aspximages/last.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerLast"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerLast"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
                            __w.Write(Language.Phrase("Of"))
                            __w.Write("&nbsp;")
                            __w.Write(ClientContact_list.Pager.PageCount)
                            __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("Record"))
                            __w.Write("&nbsp;")
                            ' The record range is the same FromIndex, ToIndex and RecordCount text
                            ' as in the upper panel.
                            __w.Write(ClientContact_list.Pager.FromIndex)
                            __w.Write("&nbsp;")
                            __w.Write(Language.Phrase("To"))
                            __w.Write("&nbsp;")
                            __w.Write(ClientContact_list.Pager.ToIndex)
                            __w.Write("&nbsp;")
                            __w.Write(Language.Phrase("Of"))
                            __w.Write("&nbsp;")
                            __w.Write(ClientContact_list.Pager.RecordCount)
                            __w.Write("</span>" & vbCrLf)
                        Else
                            ' The same permission and search messages as in the upper panel are
                            ' used here.
                            If Security.CanList Then
                                If ClientContact_list.SearchWhere = "0=101" Then
                                    __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                    __w.Write(Language.Phrase("EnterSearchCriteria"))
                                    __w.Write("</span>" & vbCrLf & vbTab)
                                Else
                                    __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                    __w.Write(Language.Phrase("NoRecord"))
                                    __w.Write("</span>" & vbCrLf & vbTab)
                                End If
                            Else
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("NoPermission"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            End If
                        End If
                        __w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                        If ClientContact_list.TotalRecs > 0 Then
                            ' The records-per-page selector again submits its own form on change,
                            ' carrying the hidden "t" field.
                            __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                            __w.Write(Language.Phrase("RecordsPerPage"))
                            __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""ClientContact"" />" & vbCrLf & "<select name=""")
                            __w.Write("RecPerPage")
                            __w.Write(""" id=""")
                            __w.Write("RecPerPage")
                            __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                            ' An option is marked selected only on an exact match with
                            ' DisplayRecs, as in the upper selector.
                            If ClientContact_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                            __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                            If ClientContact_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                            __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                            If ClientContact_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                            __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                        End If
                        __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
                    ' Same permission-gated Add link as in the upper panel.
                    If Security.CanAdd Then
                        __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                        __w.Write(ClientContact_list.AddUrl)
                        __w.Write(""">")
                        __w.Write(Language.Phrase("AddLink"))
                        __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
                End If
            End If
            ' Closes the outer grid table opened before the upper panel.
            __w.Write(vbCrLf & "</td></tr></table>" & vbCrLf)
            If ClientContact.Export = "" AndAlso ClientContact.CurrentAction = "" Then
            End If
            ' The footer is shown after the grid table and before the optional startup script.
            ClientContact_list.ShowPageFooter()
            ' The startup script block is written only for normal viewing, never in export output.
            If ew_Empty(ClientContact.Export) Then
                __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
            End If
        End Sub

        ''' <summary>
        ''' Configures the page before rendering. The response code page is set to 65001 (UTF-8),
        ''' the master page is assigned, culture is initialized, and the "Content" template is
        ''' registered so that __BuildControlContent runs when the master instantiates it.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As ClientContactlist)
            __ctrl.CodePage = 65001
            ' The master page is assigned here, during FrameworkInitialize, which comes before the
            ' PreInit stage where a master page can no longer be changed.
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            ' The template name "Content" must match a content placeholder ID in the master page
            ' for this body to appear.
            Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent)))
            Dim parser As IParserAccessor = __ctrl
            ' A line-break literal is added as a parsed child of the page itself.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        ''' <summary>
        ''' Runs the base initialization first, then attaches the cached string resource, builds the
        ''' control tree and registers the cached dependencies. The resource pointer has to be set
        ''' before any render writes resource bytes.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The pointer starts at offset 0 of the shared resource. The offsets used in
            ' __RenderContent are counted from that point.
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            ' Uses the wrapped list cached by the first constructor call rather than rebuilding it
            ' for each instance.
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        ''' <summary>
        ''' Returns a fixed constant as this page type's hash code for the page framework.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1133043307
        End Function

        ''' <summary>
        ''' Passes the request straight to the base page, which runs the page lifecycle, including
        ''' FrameworkInitialize and the delegate-based render above.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace

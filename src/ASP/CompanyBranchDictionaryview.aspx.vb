' Renders a read-only detail view of one CompanyBranchDictionary record inside the Admin master
' page. The constructor fills state shared by all instances: the page's string resource and its
' file-dependency list. FrameworkInitialize then gives that state to the current instance and
' builds the control tree. The tree attaches the master page's "Content" placeholder to a template
' whose only job is to install __RenderContent as the render delegate. At render time
' __RenderContent reads captions, attributes and display values from CompanyBranchDictionary and
' CompanyBranchDictionary_view. When Export is empty it adds client script and navigation links;
' otherwise it writes only the title, header, messages, field table and footer.
Option Strict Off
Option Explicit On

Imports System.Web.UI.WebControls
Imports System.Web.UI

Namespace ASP
''' <summary>
''' Inherits the page class named Global.CompanyBranchDictionaryview, so the page behaviour lives in
''' the base and this class supplies construction, control-tree setup and rendering.
''' </summary>
Public Class CompanyBranchDictionaryview
    Inherits Global.CompanyBranchDictionaryview

    ''' <summary>
    ''' Guards the one-time setup in the constructor; once True, later instances reuse the two
    ''' shared fields below instead of filling them again.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Holds the page's string resource, from which WriteUTF8ResourceString copies blocks by offset
    ''' and length; FrameworkInitialize points each instance at it.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Wrapped list of the six files this page depends on, added to every instance in
    ''' FrameworkInitialize.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Admin/CompanyBranchDictionaryview.aspx"
        ' Only the first construction reads the resource and builds the dependency list; because
        ' the fields are Shared, every later instance reuses them.
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' Dim dependencies(5) gives six slots, indexes 0 to 5: the page, the menu control and
            ' the master page with their code files, and this page's own code file.
            Dim dependencies(5) As String
            dependencies(0) = "~/Admin/CompanyBranchDictionaryview.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/CompanyBranchDictionaryview.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' ScriptTimeout is in seconds, so 30000000 is about 347 days (30000000 / 86400). It is set
        ' on every construction, outside the one-time block.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlContent(ByVal __ctrl As Control)
        ' Runs when the Content template is instantiated; instead of adding child controls, it
        ' routes that container's rendering to __RenderContent.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
    End Sub

    ''' <summary>
    ''' Writes the whole content region straight to the writer, reading every value from the shared
    ''' table and page objects rather than from child controls.
    ''' </summary>
    Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        __w.Write(vbCrLf)
        ' An empty Export means a normal browser view, so the validation script block is written
        ' around the ValidateRequired flag; exports skip it.
        If ew_Empty(CompanyBranchDictionary.Export) Then
            ' Writes a fixed block of markup taken from the string resource at the given offset
            ' and length, rather than from a literal in code.
            Me.WriteUTF8ResourceString(__w, 5160, 628, True)
            __w.Write(vbCrLf & "CompanyBranchDictionary_view.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(__w, 5788, 366, True)
        End If
        ' The title joins translated phrases for the view and table type with the table caption,
        ' so its text follows the current Language.
        __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
        __w.Write(Language.Phrase("View"))
        __w.Write("&nbsp;")
        __w.Write(Language.Phrase("TblTypeTABLE"))
        __w.Write(CompanyBranchDictionary.TableCaption)
        __w.Write(vbCrLf & "&nbsp;&nbsp;")
        CompanyBranchDictionary_view.ExportOptions.Render("body")
        __w.Write(vbCrLf & "</p>" & vbCrLf)
        ' Navigation links appear only outside export. Back to list is always shown in this mode,
        ' while Add, Edit and Delete each also need the matching Security permission.
        If ew_Empty(CompanyBranchDictionary.Export) Then
            __w.Write(vbCrLf & "<p class=""aspnetmaker"">" & vbCrLf & "<a href=""")
            __w.Write(CompanyBranchDictionary_view.ListUrl)
            __w.Write(""">")
            __w.Write(Language.Phrase("BackToList"))
            __w.Write("</a>&nbsp;" & vbCrLf)
            If Security.CanAdd Then
                __w.Write(vbCrLf & "<a href=""")
                __w.Write(CompanyBranchDictionary_view.AddUrl)
                __w.Write(""">")
                __w.Write(Language.Phrase("ViewPageAddLink"))
                __w.Write("</a>&nbsp;" & vbCrLf)
            End If
            If Security.CanEdit Then
                __w.Write(vbCrLf & "<a href=""")
                __w.Write(CompanyBranchDictionary_view.EditUrl)
                __w.Write(""">")
                __w.Write(Language.Phrase("ViewPageEditLink"))
                __w.Write("</a>&nbsp;" & vbCrLf)
            End If
            If Security.CanDelete Then
                __w.Write(vbCrLf & "<a href=""")
                __w.Write(CompanyBranchDictionary_view.DeleteUrl)
                __w.Write(""">")
                __w.Write(Language.Phrase("ViewPageDeleteLink"))
                __w.Write("</a>&nbsp;" & vbCrLf)
            End If
        End If
        __w.Write(vbCrLf & "</p>" & vbCrLf)
        ' The header and message output come after the link paragraph and before the field table.
        CompanyBranchDictionary_view.ShowPageHeader()
        CompanyBranchDictionary_view.ShowMessage()
        ' Opens the nested grid: an outer table cell wraps a div that holds the field table, and
        ' all of it is closed again after the last field row.
        __w.Write(vbCrLf & "<p />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "<div class=""ewGridMiddlePanel"">" & vbCrLf & "<table cellspacing=""0"" class=""ewTable"">" & vbCrLf)
        ' Every field row follows this pattern and is written only when the field is Visible. Each
        ' row uses the table-level RowAttributes, while the cell and value attributes come from
        ' the field. For example, if only BranchID and zName are visible, the table has two rows,
        ' r_BranchID and r_zName.
        If CompanyBranchDictionary.BranchID.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_BranchID""")
            __w.Write(CompanyBranchDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(CompanyBranchDictionary.BranchID.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranchDictionary.BranchID.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranchDictionary.BranchID.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranchDictionary.BranchID.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CompanyBranchDictionary.LanguageID.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_LanguageID""")
            __w.Write(CompanyBranchDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(CompanyBranchDictionary.LanguageID.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranchDictionary.LanguageID.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranchDictionary.LanguageID.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranchDictionary.LanguageID.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CompanyBranchDictionary.zName.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_zName""")
            __w.Write(CompanyBranchDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(CompanyBranchDictionary.zName.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranchDictionary.zName.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranchDictionary.zName.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranchDictionary.zName.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CompanyBranchDictionary.Address.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Address""")
            __w.Write(CompanyBranchDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(CompanyBranchDictionary.Address.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranchDictionary.Address.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranchDictionary.Address.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranchDictionary.Address.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' The audit fields (who added, when added, who edited, when edited) use the same Visible
        ' check, so each one can be hidden on its own.
        If CompanyBranchDictionary.UserID_Add.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_UserID_Add""")
            __w.Write(CompanyBranchDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(CompanyBranchDictionary.UserID_Add.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranchDictionary.UserID_Add.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranchDictionary.UserID_Add.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranchDictionary.UserID_Add.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CompanyBranchDictionary.Date_Add.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Date_Add""")
            __w.Write(CompanyBranchDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(CompanyBranchDictionary.Date_Add.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranchDictionary.Date_Add.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranchDictionary.Date_Add.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranchDictionary.Date_Add.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CompanyBranchDictionary.UserID_Edit.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_UserID_Edit""")
            __w.Write(CompanyBranchDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(CompanyBranchDictionary.UserID_Edit.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranchDictionary.UserID_Edit.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranchDictionary.UserID_Edit.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranchDictionary.UserID_Edit.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If CompanyBranchDictionary.Date_Edit.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Date_Edit""")
            __w.Write(CompanyBranchDictionary.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(CompanyBranchDictionary.Date_Edit.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(CompanyBranchDictionary.Date_Edit.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(CompanyBranchDictionary.Date_Edit.ViewAttributes)
            __w.Write(">")
            __w.Write(CompanyBranchDictionary.Date_Edit.ViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' Closes the field table, the middle-panel div and the outer grid in the reverse order of
        ' how they were opened.
        __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf)
        ' The footer is written after the grid in both browser and export views.
        CompanyBranchDictionary_view.ShowPageFooter()
        ' The placeholder startup script is written only outside export, so exported output holds
        ' no script.
        If ew_Empty(CompanyBranchDictionary.Export) Then
            __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As CompanyBranchDictionaryview)
        ' 65001 is the UTF-8 code page, which matches the UTF-8 resource writes in
        ' __RenderContent.
        __ctrl.CodePage = 65001
        ' The relative master page path resolves against the page's ~/Admin location, matching the
        ' masterpage.master dependency.
        __ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        ' Registers the template for the master page placeholder named Content; its builder only
        ' installs the render delegate.
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' Returns the same fixed value for every instance of this page type.
        Return 736022677
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace

' Builds the view page for a single ApplicationServices record as content inside
' masterpage.master. The first instance fills the shared string resource and file dependencies in
' its constructor. FrameworkInitialize then points the page at that resource, builds the control
' tree and registers the dependencies. The content template hands rendering to RenderContent,
' which writes the title, action links, a field table and the footer straight to the output.
' Scripts and navigation links are written only when ApplicationServices.Export is empty.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports AspNetMaker9_Travel_System_Centralized

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class ApplicationServicesview
    Inherits Global.ApplicationServicesview

    ''' <summary>
    ''' These are shared by every instance of the page. They are filled once, by the first
    ''' constructor that finds __initialized False.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Handle returned by ReadStringResource; every WriteUTF8ResourceString call in RenderContent
    ''' pulls a fixed offset and length span out of it, so it has to exist before any instance
    ''' renders.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Wrapped once from the six paths below and added to every instance in FrameworkInitialize, so
    ''' ASP.NET tracks each page against those files.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        ' Set outside the shared block, so every instance, not only the first, knows its own
        ' virtual path.
        Me.AppRelativeVirtualPath = "~/Admin/ApplicationServicesview.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' In VB, dependencies(5) declares six slots, indices 0 to 5, one for each path
            ' assigned below.
            Dim dependencies(5) As String
            dependencies(0) = "~/Admin/ApplicationServicesview.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/ApplicationServicesview.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' Runs on each construction, unlike the shared setup above; the value is in seconds.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildControlContent(ByVal ctrl As Control)
        ' The content placeholder gets no child controls; its whole output comes from
        ' RenderContent writing directly to the HtmlTextWriter.
        ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderContent))
    End Sub

    Private Sub RenderContent(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
        writer.Write(vbCrLf)
        ' An empty Export value means normal browsing. In that case the inline ValidateRequired
        ' line is written between two resource spans, one of 600 bytes from offset 4202 and one of
        ' 358 bytes from offset 4802.
        If AspNetMaker9_Travel_System_Centralized.ew_Empty(ApplicationServices.Export) Then
            Me.WriteUTF8ResourceString(writer, 4202, 600, True)
            writer.Write(vbCrLf & "ApplicationServices_view.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(writer, 4802, 358, True)
        End If
        writer.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
        writer.Write(Language.Phrase("View"))
        writer.Write("&nbsp;")
        writer.Write(Language.Phrase("TblTypeTABLE"))
        writer.Write(ApplicationServices.TableCaption)
        writer.Write(vbCrLf & "&nbsp;&nbsp;")
        ' Called for its own output with "body" as the argument; nothing goes through writer at
        ' this step.
        ApplicationServices_view.ExportOptions.Render("body")
        writer.Write(vbCrLf & "</p>" & vbCrLf)
        ' Navigation appears only in normal view, and each action link is further gated by its
        ' permission. For example, a user with CanAdd and CanEdit but not CanDelete sees Back to
        ' list, Add and Edit, and no Delete link.
        If AspNetMaker9_Travel_System_Centralized.ew_Empty(ApplicationServices.Export) Then
            writer.Write(vbCrLf & "<p class=""aspnetmaker"">" & vbCrLf & "<a href=""")
            writer.Write(ApplicationServices_view.ListUrl)
            writer.Write(""">")
            writer.Write(Language.Phrase("BackToList"))
            writer.Write("</a>&nbsp;" & vbCrLf)
            If Security.CanAdd Then
                writer.Write(vbCrLf & "<a href=""")
                writer.Write(ApplicationServices_view.AddUrl)
                writer.Write(""">")
                writer.Write(Language.Phrase("ViewPageAddLink"))
                writer.Write("</a>&nbsp;" & vbCrLf)
            End If
            If Security.CanEdit Then
                writer.Write(vbCrLf & "<a href=""")
                writer.Write(ApplicationServices_view.EditUrl)
                writer.Write(""">")
                writer.Write(Language.Phrase("ViewPageEditLink"))
                writer.Write("</a>&nbsp;" & vbCrLf)
            End If
            If Security.CanDelete Then
                writer.Write(vbCrLf & "<a href=""")
                writer.Write(ApplicationServices_view.DeleteUrl)
                writer.Write(""">")
                writer.Write(Language.Phrase("ViewPageDeleteLink"))
                writer.Write("</a>&nbsp;" & vbCrLf)
            End If
        End If
        writer.Write(vbCrLf & "</p>" & vbCrLf)
        ' Header and messages come after the links but before the table, so status text sits above
        ' the record.
        ApplicationServices_view.ShowPageHeader()
        ApplicationServices_view.ShowMessage()
        writer.Write(vbCrLf & "<p />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "<div class=""ewGridMiddlePanel"">" & vbCrLf & "<table cellspacing=""0"" class=""ewTable"">" & vbCrLf)
        ' Every field row has the same shape: a header cell with the caption, then a cell and a
        ' div carrying that field's attribute strings around ViewValue. A field whose Visible is
        ' False drops its whole row. All rows share ApplicationServices.RowAttributes.
        If ApplicationServices.ApplicationID.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_ApplicationID""")
            writer.Write(ApplicationServices.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(ApplicationServices.ApplicationID.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(ApplicationServices.ApplicationID.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(ApplicationServices.ApplicationID.ViewAttributes)
            writer.Write(">")
            writer.Write(ApplicationServices.ApplicationID.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If ApplicationServices.ServiceName.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_ServiceName""")
            writer.Write(ApplicationServices.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(ApplicationServices.ServiceName.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(ApplicationServices.ServiceName.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(ApplicationServices.ServiceName.ViewAttributes)
            writer.Write(">")
            writer.Write(ApplicationServices.ServiceName.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If ApplicationServices.ServiceDescription.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_ServiceDescription""")
            writer.Write(ApplicationServices.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(ApplicationServices.ServiceDescription.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(ApplicationServices.ServiceDescription.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(ApplicationServices.ServiceDescription.ViewAttributes)
            writer.Write(">")
            writer.Write(ApplicationServices.ServiceDescription.ViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        writer.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf)
        ' The footer comes after the table closes, so it renders below the record in both normal
        ' and export modes.
        ApplicationServices_view.ShowPageFooter()
        If AspNetMaker9_Travel_System_Centralized.ew_Empty(ApplicationServices.Export) Then
            ' A placeholder script block that is written only in normal view and does nothing as
            ' it stands.
            writer.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
        End If
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildControlTree(ByVal ctrl As ApplicationServicesview)
        ' 65001 is the UTF-8 code page, which matches the UTF-8 resource spans written in
        ' RenderContent.
        ctrl.CodePage = 65001
        ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        ' "Content" has to match a ContentPlaceHolder ID in masterpage.master, or the template has
        ' nowhere to render.
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildControlContent)))
        Dim parserAccessor As IParserAccessor = ctrl
        parserAccessor.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' Depends on the constructor having already filled __stringResource. The constructor
        ' always runs before FrameworkInitialize, so the resource is set before the tree is built
        ' or rendered.
        Me.SetStringResourcePointer(__stringResource, 0)
        BuildControlTree(Me)
        ' Adds the shared dependency list to this instance after the tree is built.
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1184198472
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        ' Passes the request unchanged to the base page, which drives initialization and
        ' rendering.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace

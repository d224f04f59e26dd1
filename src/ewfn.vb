Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml

'
' Base page class of the site: the shared ew_* functions, the objects of the current request
' (language, security, connection, form, current page and table) and the classes the pages use
'
Partial Public Class AspNetMaker9_Travel_System_Centralized
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Used as the name of the connection string in the configuration and as the prefix of every
    ''' session key for sorting, paging and filters. Renaming it needs a matching connection string
    ''' entry and drops any state already kept in sessions.
    ''' </summary>
    Public Const EW_PROJECT_NAME As String = "Travel_System_Centralized"

    Public Const ewDebug As Boolean = False

    ' Objects of the current request, shared by the page and its page object
    Private Shared Property ew_RequestItem(ByVal name As String) As Object
        Get
            ' The "ew_" prefix keeps these keys apart from other entries in HttpContext.Items, so
            ' each object lives for one request only. HttpContext.Current must be available, so
            ' these properties work only on a thread serving a request; a key that was never set
            ' reads as Nothing.
            Return HttpContext.Current.Items("ew_" & name)
        End Get
        Set(value As Object)
            HttpContext.Current.Items("ew_" & name) = value
        End Set
    End Property

    Public Shared Property Language() As cLanguage
        Get
            ' The Object from the request items is converted on return; it is Nothing until a
            ' cLanguage is stored, and FldCaption and TableCaption need it to be set.
            Return ew_RequestItem("Language")
        End Get
        Set(value As cLanguage)
            ew_RequestItem("Language") = value
        End Set
    End Property

    Public Shared Property Security() As cAdvancedSecurity
        Get
            Return ew_RequestItem("Security")
        End Get
        Set(value As cAdvancedSecurity)
            ew_RequestItem("Security") = value
        End Set
    End Property

    ''' <summary>
    ''' Each request has its own connection slot, so a cConnection stored here is not seen by other
    ''' requests.
    ''' </summary>
    Public Shared Property Conn() As cConnection
        Get
            Return ew_RequestItem("Conn")
        End Get
        Set(value As cConnection)
            ew_RequestItem("Conn") = value
        End Set
    End Property

    Public Shared Property ObjForm() As cFormObj
        Get
            Return ew_RequestItem("ObjForm")
        End Get
        Set(value As cFormObj)
            ew_RequestItem("ObjForm") = value
        End Set
    End Property

    Public Shared Property CurrentPage() As AspNetMakerPage
        Get
            Return ew_RequestItem("CurrentPage")
        End Get
        Set(value As AspNetMakerPage)
            ew_RequestItem("CurrentPage") = value
        End Set
    End Property

    Public Shared Property CurrentTable() As cTable
        Get
            Return ew_RequestItem("CurrentTable")
        End Get
        Set(value As cTable)
            ew_RequestItem("CurrentTable") = value
        End Set
    End Property

    Public Shared Property gsExport() As String
        Get
            ' Convert.ToString turns a missing item into "", so gsExport is "" when no export was
            ' set, and ew_Header then adds no export headers.
            Return Convert.ToString(ew_RequestItem("gsExport"))
        End Get
        Set(value As String)
            ew_RequestItem("gsExport") = value
        End Set
    End Property

    Public Shared Property gsExportFile() As String
        Get
            Return Convert.ToString(ew_RequestItem("gsExportFile"))
        End Get
        Set(value As String)
            ew_RequestItem("gsExportFile") = value
        End Set
    End Property

    ' Global Page Loading event
    Public Sub Page_Loading()
    End Sub

    ' Global Page Unloaded event
    Public Sub Page_Unloaded()
    End Sub

    '
    ' Shared functions
    '
    Public Shared Property ew_Session(ByVal name As String) As Object
        Get
            ' Keys are used exactly as given; cField and cTable build theirs from EW_PROJECT_NAME,
            ' the table var and a name.
            Return HttpContext.Current.Session(name)
        End Get
        Set(value As Object)
            HttpContext.Current.Session(name) = value
        End Set
    End Property

    Public Shared Function ew_Get(ByVal name As String) As String
        ' A missing parameter comes back as "" rather than Nothing, so callers test with = "" or
        ' ew_Empty.
        Return Convert.ToString(HttpContext.Current.Request.QueryString(name))
    End Function

    Public Shared Function ew_Post(ByVal name As String) As String
        Return Convert.ToString(HttpContext.Current.Request.Form(name))
    End Function

    Public Shared Sub ew_Write(ByVal value As Object)
        HttpContext.Current.Response.Write(value)
    End Sub

    Public Shared Sub ew_End()
        HttpContext.Current.Response.End()
    End Sub

    Public Shared Function ew_Empty(ByVal value As Object) As Boolean
        ' Nothing, DBNull and any value whose string form is "" count as empty. There is no
        ' trimming, so " " is not empty, and 0 or False are not empty either.
        Return IsNothing(value) OrElse IsDBNull(value) OrElse Convert.ToString(value) = ""
    End Function

    Public Shared Function ew_NotEmpty(ByVal value As Object) As Boolean
        Return Not ew_Empty(value)
    End Function

    ''' <summary>
    ''' Messages are joined with a line break: msg "A" plus "B" gives "A&lt;br /&gt;B". An empty
    ''' msgtoadd leaves msg unchanged, and an empty msg gets no leading break.
    ''' </summary>
    Public Shared Sub ew_AddMessage(ByRef msg As String, ByVal msgtoadd As String)
        If ew_Empty(msgtoadd) Then Return
        If ew_NotEmpty(msg) Then msg &= "<br />"
        msg &= msgtoadd
    End Sub

    ' Write the response headers: no caching unless asked, the charset, and for an export the
    ' content type and file name (gsExport, gsExportFile)
    Public Shared Sub ew_Header(ByVal cache As Boolean)
        Dim Response As HttpResponse = HttpContext.Current.Response
        ' Both the no-cache and no-store directives are set, so a response written without cache
        ' is kept neither by the browser nor by proxies.
        If Not cache Then
            Response.Cache.SetCacheability(HttpCacheability.NoCache)
            Response.Cache.SetNoStore()
        End If
        Response.ContentEncoding = System.Text.Encoding.UTF8
        Response.Charset = "utf-8"
        ' Only the values excel and word change the content type. Any other value, including "",
        ' leaves the page served as normal HTML.
        Select Case gsExport
            Case "excel"
                Response.ContentType = "application/vnd.ms-excel"
                ' The file name is gsExportFile plus the extension; for example, "LogUsers" is
                ' sent as LogUsers.xls.
                Response.AddHeader("Content-Disposition", "attachment; filename=" & gsExportFile & ".xls")
            Case "word"
                Response.ContentType = "application/vnd.ms-word"
                Response.AddHeader("Content-Disposition", "attachment; filename=" & gsExportFile & ".doc")
        End Select
    End Sub

    ' File name of the current page
    Public Shared Function ew_CurrentPage() As String
        ' FilePath has no query string, so a request for Userslist.aspx?start=11 gives
        ' Userslist.aspx. SortUrl and the inline URLs use this so that links return to the same
        ' page.
        Return Path.GetFileName(HttpContext.Current.Request.FilePath)
    End Function

    ' Current URL with its query string
    Public Shared Function ew_CurrentUrl() As String
        ' RawUrl keeps the query string exactly as the client sent it.
        Return HttpContext.Current.Request.RawUrl
    End Function

    ' Full URL of a link, relative to the current page
    Public Shared Function ew_ConvertFullUrl(ByVal url As String) As String
        ' An empty URL, or one containing a colon (one that already has a scheme), is returned
        ' unchanged. Any other URL is resolved against the request URL, so view.aspx?Id=3 becomes
        ' the absolute address of view.aspx in the folder of the current request.
        If url = "" OrElse url.Contains(":") Then Return url
        Return New Uri(HttpContext.Current.Request.Url, url).ToString()
    End Function

    Public Shared Function ew_ConvertToInt(ByVal value As Object) As Integer
        Dim i As Integer
        ' Empty text, decimals such as "2.5" and out-of-range numbers all give 0, so a result of 0
        ' does not tell a stored zero from an invalid value.
        If Integer.TryParse(Convert.ToString(value), i) Then Return i
        Return 0
    End Function

    Public Shared Function ew_ConvertToBool(ByVal value As Object) As Boolean
        If ew_Empty(value) Then Return False
        ' A Boolean is returned as it is. Any other value is true only for "1", "true" or "y" in
        ' any letter case, so "yes", "0" and "false" all give False.
        If TypeOf value Is Boolean Then Return value
        Dim s As String = Convert.ToString(value)
        Return s = "1" OrElse ew_SameText(s, "true") OrElse ew_SameText(s, "y")
    End Function

    Public Shared Function ew_SameText(ByVal v1 As Object, ByVal v2 As Object) As Boolean
        ' Nothing converts to "", so Nothing and "" compare as equal; letter case is ignored.
        Return String.Equals(Convert.ToString(v1), Convert.ToString(v2), StringComparison.OrdinalIgnoreCase)
    End Function

    Public Shared Function ew_SameStr(ByVal v1 As Object, ByVal v2 As Object) As Boolean
        ' The comparison is case-sensitive but trims both sides, so " a" equals "a" while "A" does
        ' not.
        Return Convert.ToString(v1).Trim() = Convert.ToString(v2).Trim()
    End Function

    Public Shared Function ew_IsArrayList(ByVal value As Object) As Boolean
        Return TypeOf value Is ArrayList
    End Function

    ' Empty or an integer (as the client script's check)
    Public Shared Function ew_CheckInteger(ByVal value As Object) As Boolean
        ' Blank text or text with only spaces passes, as do signed digits with surrounding spaces
        ' such as " -12 ". Text such as "1.0" or "1e3" fails.
        Return Text.RegularExpressions.Regex.IsMatch(Convert.ToString(value), "^\s*([+-]?\d+)?\s*$")
    End Function

    ' Add a filter with AND
    Public Shared Sub ew_AddFilter(ByRef filter As String, ByVal newfilter As String)
        ' Both sides are wrapped in parentheses so that an OR inside either one stays grouped: "a
        ' OR b" plus "c" gives "(a OR b) AND (c)". An empty newfilter leaves filter unchanged.
        If ew_Empty(newfilter) Then Return
        If ew_NotEmpty(filter) Then
            filter = "(" & filter & ") AND (" & newfilter & ")"
        Else
            filter = newfilter
        End If
    End Sub

    ' Make a value safe inside SQL text
    Public Shared Function ew_AdjustSql(ByVal value As Object) As String
        ' The value is trimmed and each single quote is doubled, so O'Brien becomes O''Brien. The
        ' result is meant to sit inside '...' literals, as KeyFilter uses it. Because of the trim,
        ' leading and trailing spaces are lost.
        Return Convert.ToString(value).Trim().Replace("'", "''")
    End Function

    ' Format a date: 5 yyyy/mm/dd, 6 mm/dd/yyyy, 7 dd/mm/yyyy; 9, 10 and 11 the same with the time
    Public Shared Function ew_FormatDateTime(ByVal value As Object, ByVal format As Integer) As Object
        ' Empty values and values that are not dates are returned unchanged as the original
        ' object, not as a string.
        If ew_Empty(value) OrElse Not IsDate(value) Then Return value
        ' Choose is 1-based and returns Nothing outside its range. Format 5 gives (5 - 4) Mod 4 =
        ' 1, which selects yyyy/MM/dd; 6 gives 2 and 7 gives 3. Format 9 gives 5 Mod 4 = 1, so 9,
        ' 10 and 11 reuse the same three patterns. Formats such as 4, 8 and 12 give 0, and numbers
        ' below 4 give a negative index; all of these fall to Nothing.
        Dim sFormat As String = Choose((format - 4) Mod 4, "yyyy/MM/dd", "MM/dd/yyyy", "dd/MM/yyyy")
        If sFormat Is Nothing Then Return value
        ' Only format codes above 8 get the 24-hour time added after the date.
        If format > 8 Then sFormat &= " HH:mm:ss"
        ' The invariant culture keeps "/" as a literal slash instead of the separator of the
        ' server's culture.
        Return CDate(value).ToString(sFormat, Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Shared Function ew_HtmlEncode(ByVal value As Object) As String
        Return HttpUtility.HtmlEncode(Convert.ToString(value))
    End Function

    Public Shared Function ew_UrlEncode(ByVal value As Object) As String
        Return HttpUtility.UrlEncode(Convert.ToString(value))
    End Function

    ' Encode a value for a JavaScript string in double quotes
    Public Shared Function ew_JsEncode2(ByVal value As Object) As String
        ' The backslash is escaped first, so the backslashes added for quotes are not doubled: a"b
        ' becomes a\"b. Single quotes are left as they are, so callers that use single-quoted
        ' strings escape those themselves.
        Return Convert.ToString(value).Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

    ' Caption of a button
    Public Shared Function ew_BtnCaption(ByVal caption As String) As String
        ' The caption is HTML-encoded, so an & in a caption is shown literally on the button.
        Return ew_HtmlEncode(caption)
    End Function

    ' Keys as a JSON object in an HTML attribute
    Public Shared Function ew_ArrayToJsonAttr(ByVal ar As Hashtable) As String
        Dim items As New List(Of String)
        ' Each key and value goes through ew_JsEncode2 and then has its single quotes escaped,
        ' because the object uses single-quoted strings. The order follows the Hashtable, which
        ' does not keep insertion order.
        For Each key As Object In ar.Keys
            items.Add("'" & ew_JsEncode2(key).Replace("'", "\'") & "':'" & ew_JsEncode2(ar(key)).Replace("'", "\'") & "'")
        Next
        ' The whole object is HTML-encoded so that it can stand inside an attribute value.
        Return ew_HtmlEncode("{" & String.Join(",", items.ToArray()) & "}")
    End Function

    ' Set attributes from name/value pairs
    Public Shared Sub ew_SetAttr(ByVal attrs As OrderedDictionary, ByVal pairs(,) As String)
        ' pairs is an n-by-2 array in which row i holds a name and a value. A later row with the
        ' same name overwrites an earlier one.
        For i As Integer = 0 To pairs.GetUpperBound(0)
            attrs(pairs(i, 0)) = pairs(i, 1)
        Next
    End Sub

    ' Attributes as HTML, with custom attributes appended
    Public Shared Function ew_AttrsToString(ByVal attrs As OrderedDictionary, Optional ByVal custom As String = "") As String
        Dim sAttrs As String = ""
        For Each key As String In attrs.Keys
            ' An attribute whose value is empty is left out, so setting a value to "" removes it
            ' from the output. Values are HTML-encoded and keys are written as given. Each
            ' attribute begins with a space, so the result can follow a tag name directly.
            If ew_NotEmpty(attrs(key)) Then sAttrs &= " " & key & "=""" & ew_HtmlEncode(attrs(key)) & """"
        Next
        ' The custom string is appended without encoding, after all the dictionary attributes.
        If ew_NotEmpty(custom) Then sAttrs &= " " & custom
        Return sAttrs
    End Function

    ' Markup before (part 1) or after (part 2) item i of count + 1 items laid out in a table of
    ' cols columns
    Public Shared Function ew_RepeatColumnTable(ByVal count As Integer, ByVal i As Integer, ByVal cols As Integer, ByVal part As Integer) As String
        If part = 1 Then
            ' With count 4 (items 0 to 4) and cols 2, item 0 opens the table and a row, and items
            ' 2 and 4 open new rows, because i Mod cols is 0 for them.
            Return IIf(i = 0, "<table class=""ewItemTable""><tr>", IIf(i Mod cols = 0, "<tr>", "")) & "<td>"
        End If
        ' With the same numbers, items 1 and 3 close their row (i Mod 2 = 1), and item 4, which
        ' equals count, closes both the row and the table.
        Return "</td>" & IIf(i = count, "</tr></table>", IIf(i Mod cols = cols - 1, "</tr>", ""))
    End Function

    ' Remove temporary images of an export (the site writes none)
    Public Shared Sub ew_DeleteTmpImages()
    End Sub

    ' View value of a user field: the user's full name, the value itself when no user has it
    Public Shared Function ew_UserFullName(ByVal userid As Object) As Object
        ' An empty user id gives DBNull.Value, not the empty value that was passed in.
        If ew_Empty(userid) Then Return DBNull.Value
        Dim params As New OrderedDictionary
        params("UserID") = userid
        ' The lookup uses the temporary connection with @UserID as a parameter, so it can run
        ' while a reader on the main connection is still open. GetTempDataReader first closes any
        ' earlier temporary reader.
        Dim dr As SqlDataReader = Conn.GetTempDataReader("SELECT [FullName] FROM [dbo].[Users] WHERE [UserID] = @UserID", params)
        ' When no user matches, the id itself is returned, so an unknown id such as 42 is shown as
        ' 42. A matching row whose FullName is NULL returns DBNull.
        If dr.Read() Then userid = dr("FullName")
        ' The reader is closed before returning so that the next lookup can reuse TempConn.
        Conn.CloseTempDataReader()
        Return userid
    End Function

    Public Shared Sub ew_SetDebugMsg(ByVal msg As String)
        ' The message goes to ASP.NET tracing and appears only when tracing is enabled.
        HttpContext.Current.Trace.Write(msg)
    End Sub

    '
    ' Page object: base of the page classes nested in each page
    '
    Public Class AspNetMakerPage
        ''' <summary>
        ''' These fields are protected so that the nested page classes can set them; only
        ''' ParentPage, PageObjName and TableName can be read from outside.
        ''' </summary>
        Protected m_ParentPage As AspNetMaker9_Travel_System_Centralized
        Protected m_Page As AspNetMakerPage
        Protected m_PageID As String
        Protected m_PageObjName As String
        Protected m_PageObjTypeName As String
        Protected m_TableName As String
        Protected m_Table As cTable

        Public ReadOnly Property ParentPage() As AspNetMaker9_Travel_System_Centralized
            Get
                Return m_ParentPage
            End Get
        End Property

        Public ReadOnly Property PageObjName() As String
            Get
                Return m_PageObjName
            End Get
        End Property

        Public ReadOnly Property TableName() As String
            Get
                Return m_TableName
            End Get
        End Property
    End Class

    '
    ' Connection: a main connection and a temporary one for lookups while a reader is open
    '
    Public Class cConnection
        Implements IDisposable

        ''' <summary>
        ''' The main connection is opened by the constructor. GetDataReader, ExecuteScalar and
        ''' Execute all run on it, inside Trans whenever a transaction is open.
        ''' </summary>
        Public Conn As SqlConnection
        ''' <summary>
        ''' The temporary connection is opened on the first GetTempDataReader call and kept open
        ''' until Dispose, so that repeated lookups reuse it.
        ''' </summary>
        Private TempConn As SqlConnection
        Private TempReader As SqlDataReader
        ''' <summary>
        ''' Trans is Nothing when no transaction is open; a command given Nothing as its transaction
        ''' runs outside any transaction.
        ''' </summary>
        Private Trans As SqlTransaction

        Public Shared ReadOnly Property ConnectionString() As String
            Get
                ' The connection string is found under EW_PROJECT_NAME; if the configuration has
                ' no such entry, the indexer returns Nothing and reading ConnectionString throws.
                Return Configuration.ConfigurationManager.ConnectionStrings(EW_PROJECT_NAME).ConnectionString
            End Get
        End Property

        Public Sub New()
            Conn = New SqlConnection(ConnectionString)
            ' The connection is opened right away, so each cConnection holds an open connection
            ' from construction until Dispose.
            Conn.Open()
        End Sub

        Public Function GetDataReader(ByVal sql As String) As SqlDataReader
            ' The reader is returned open. Without multiple active result sets enabled, a
            ' SqlConnection allows only one open reader, so the caller must close this reader
            ' before Conn runs another command.
            Return New SqlCommand(sql, Conn, Trans).ExecuteReader()
        End Function

        ' Reader on the temporary connection, with the statement's values as parameters if given
        Public Function GetTempDataReader(ByVal sql As String, Optional ByVal params As OrderedDictionary = Nothing) As SqlDataReader
            ' The previous temporary reader is closed first, because TempConn can have only one
            ' open reader. As a result, only the most recent temporary reader remains usable.
            CloseTempDataReader()
            If TempConn Is Nothing Then
                TempConn = New SqlConnection(ConnectionString)
                TempConn.Open()
            End If
            ' The lookup runs on TempConn with no transaction, so it is separate from any work in
            ' progress under Trans on the main connection.
            TempReader = Command(sql, TempConn, Nothing, params).ExecuteReader()
            Return TempReader
        End Function

        Public Sub CloseTempDataReader()
            ' Calling this with no temporary reader open does nothing, so Dispose and
            ' GetTempDataReader can call it unconditionally.
            If TempReader IsNot Nothing Then TempReader.Close()
            TempReader = Nothing
        End Sub

        Public Function ExecuteScalar(ByVal sql As String) As Object
            ' As with any SqlCommand, the result is Nothing when there are no rows and DBNull when
            ' the first column is NULL.
            Return New SqlCommand(sql, Conn, Trans).ExecuteScalar()
        End Function

        ' Run a statement with its values as parameters (@name, value pairs)
        Public Function Execute(ByVal sql As String, ByVal params As OrderedDictionary) As Integer
            ' Returns the number of rows affected; Insert, Update and Delete treat a value above 0
            ' as success.
            Return Command(sql, Conn, Trans, params).ExecuteNonQuery()
        End Function

        Private Shared Function Command(ByVal sql As String, ByVal cn As SqlConnection, ByVal tr As SqlTransaction, ByVal params As OrderedDictionary) As SqlCommand
            Dim cmd As New SqlCommand(sql, cn, tr)
            If params Is Nothing Then Return cmd
            For Each name As String In params.Keys
                ' Each key becomes a parameter named @key. An empty value (Nothing, DBNull or "")
                ' is sent as DBNull, so an empty string is stored as NULL. AddWithValue infers the
                ' SQL type from the .NET type of each value.
                cmd.Parameters.AddWithValue("@" & name, IIf(ew_Empty(params(name)), DBNull.Value, params(name)))
            Next
            Return cmd
        End Function

        ' Current row as name/value pairs
        Public Function GetRow(ByVal dr As SqlDataReader) As OrderedDictionary
            Dim row As New OrderedDictionary
            For i As Integer = 0 To dr.FieldCount - 1
                ' Columns are keyed by their names, so a second column with the same name
                ' overwrites the first. NULL values stay as DBNull.
                row(dr.GetName(i)) = dr(i)
            Next
            Return row
        End Function

        ' All remaining rows
        Public Function GetRows(ByVal dr As SqlDataReader) As ArrayList
            Dim rows As New ArrayList
            ' Reading starts from the reader's current position, and the reader is left open when
            ' this returns.
            While dr.Read()
                rows.Add(GetRow(dr))
            End While
            Return rows
        End Function

        Public Sub BeginTrans()
            ' Only one transaction can be open at a time; SqlConnection throws if BeginTransaction
            ' is called while one is already open.
            Trans = Conn.BeginTransaction()
        End Sub

        Public Sub CommitTrans()
            ' BeginTrans must have been called first, since Trans is Nothing otherwise. Resetting
            ' Trans afterwards makes later commands run outside a transaction again.
            Trans.Commit()
            Trans = Nothing
        End Sub

        Public Sub RollbackTrans()
            Trans.Rollback()
            Trans = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The temporary reader is closed before its connection, and both connections are
            ' closed; the cConnection cannot be used afterwards.
            CloseTempDataReader()
            If TempConn IsNot Nothing Then TempConn.Close()
            If Conn IsNot Nothing Then Conn.Close()
        End Sub
    End Class

    '
    ' Field
    '
    Public Class cField
        ''' <summary>
        ''' TblVar and FldVar are the names used for language lookups and session keys, FldName is
        ''' the column name, and FldExpression is the bracketed column name used in SQL.
        ''' </summary>
        Public TblVar As String
        Public FldVar As String
        Public FldName As String
        Public FldExpression As String
        Public Visible As Boolean = True
        ''' <summary>
        ''' CurrentValue is the working value: DbValue and QueryStringValue write to it, and
        ''' KeyFilter, KeyUrl, KeyWhere and the URL properties read from it.
        ''' </summary>
        Public CurrentValue As Object
        Public ViewValue As Object
        Public EditValue As Object
        Public FormValue As Object
        Public HrefValue As String = ""
        Public TooltipValue As String = ""
        Public LinkCustomAttributes As String = ""
        Public ViewCustomAttributes As String = ""
        Public EditCustomAttributes As String = ""
        Public CustomMsg As String = ""
        Public FldErrMsg As String = ""
        ''' <summary>
        ''' These attribute sets are written out by the matching *Attributes properties and emptied
        ''' by ResetAttrs.
        ''' </summary>
        Public CellAttrs As New OrderedDictionary
        Public ViewAttrs As New OrderedDictionary
        Public EditAttrs As New OrderedDictionary
        Public LinkAttrs As New OrderedDictionary

        Public Sub New(ByVal tblvar As String, ByVal fldvar As String, ByVal fldname As String, Optional ByVal errmsg As String = "")
            Me.TblVar = tblvar
            Me.FldVar = fldvar
            Me.FldName = fldname
            ' Brackets let SQL use names that are reserved words: the column Table becomes
            ' [Table].
            FldExpression = "[" & fldname & "]"
            FldErrMsg = errmsg
        End Sub

        ' Value from the database
        Public WriteOnly Property DbValue() As Object
            Set(value As Object)
                ' Setting DbValue is the same as setting CurrentValue; there is no getter.
                CurrentValue = value
            End Set
        End Property

        ' Value from the query string
        Public Property QueryStringValue() As String
            Get
                ' Nothing and DBNull both read back as "".
                Return Convert.ToString(CurrentValue)
            End Get
            Set(value As String)
                CurrentValue = value
            End Set
        End Property

        Public ReadOnly Property FldCaption() As String
            Get
                ' Language must be set for the request. When the language file has no caption, the
                ' column name is used, so zTable shows as "Table".
                Dim sCaption As String = Language.FieldPhrase(TblVar, FldVar, "FldCaption")
                Return IIf(sCaption <> "", sCaption, FldName)
            End Get
        End Property

        ' Caption of a tag value (1 for checked, 2 for unchecked)
        Public Function FldTagCaption(ByVal i As Integer) As String
            ' The phrase id is FldTagCaption1 or FldTagCaption2. A missing phrase gives "", with
            ' no fallback.
            Return Language.FieldPhrase(TblVar, FldVar, "FldTagCaption" & i)
        End Function

        ' Sort order kept in the session
        Public Property Sort() As String
            Get
                ' The key combines EW_PROJECT_NAME, the table var, "_Sort_" and the field var, as
                ' in EW_PROJECT_NAME & "_LogUsers_Sort_Id", so each field keeps its own sort per
                ' session.
                Return Convert.ToString(ew_Session(EW_PROJECT_NAME & "_" & TblVar & "_Sort_" & FldVar))
            End Get
            Set(value As String)
                ew_Session(EW_PROJECT_NAME & "_" & TblVar & "_Sort_" & FldVar) = value
            End Set
        End Property

        Public ReadOnly Property ReverseSort() As String
            Get
                ' Anything but "ASC", including "" for an unsorted field, gives "ASC", so the
                ' first click on an unsorted column sorts it in ascending order.
                Return IIf(Sort = "ASC", "DESC", "ASC")
            End Get
        End Property

        Public ReadOnly Property ListViewValue() As String
            Get
                ' An empty value gives &nbsp; so that the table cell is still drawn. Any other
                ' value is returned as it is, so ViewValue may contain markup.
                Return IIf(ew_Empty(ViewValue), "&nbsp;", Convert.ToString(ViewValue))
            End Get
        End Property

        Public ReadOnly Property CellAttributes() As String
            Get
                ' Cell attributes take no custom string, unlike the view, edit and link
                ' attributes.
                Return ew_AttrsToString(CellAttrs)
            End Get
        End Property

        Public ReadOnly Property ViewAttributes() As String
            Get
                Return ew_AttrsToString(ViewAttrs, ViewCustomAttributes)
            End Get
        End Property

        Public ReadOnly Property EditAttributes() As String
            Get
                Return ew_AttrsToString(EditAttrs, EditCustomAttributes)
            End Get
        End Property

        Public ReadOnly Property LinkAttributes() As String
            Get
                Dim attrs As New OrderedDictionary
                ' href and title are put first so that they lead the output. LinkAttrs entries
                ' with the same names replace them, and an empty HrefValue produces no href at
                ' all.
                attrs("href") = HrefValue
                attrs("title") = TooltipValue
                For Each key As String In LinkAttrs.Keys
                    attrs(key) = LinkAttrs(key)
                Next
                Return ew_AttrsToString(attrs, LinkCustomAttributes)
            End Get
        End Property

        Public Sub ResetAttrs()
            ' Only the dictionaries are cleared; HrefValue, TooltipValue and the custom attribute
            ' strings are kept.
            CellAttrs.Clear()
            ViewAttrs.Clear()
            EditAttrs.Clear()
            LinkAttrs.Clear()
        End Sub
    End Class

    '
    ' Table: base of the table classes
    '
    Public MustInherit Class cTable
        Implements IDisposable

        ''' <summary>
        ''' TableVar names the URLs, session keys and language entries; TableName is used only in
        ''' SQL.
        ''' </summary>
        Public TableVar As String
        Public TableName As String
        ''' <summary>
        ''' Fields are keyed by field var, in the order AddField was called.
        ''' </summary>
        Public Fields As New OrderedDictionary
        Public Export As String = ""
        Public ExportReturnUrl As String = ""
        Public ExportAll As Boolean = True
        Public CurrentAction As String = ""
        Public CurrentFilter As String = ""
        Public CurrentOrder As String = ""
        Public CurrentOrderType As String = ""
        Public CurrentDetailTable As String = ""
        Public EventCancelled As Boolean = False
        Public CancelMessage As String = ""
        Public SendEmail As Boolean = False
        Public UseTokenInUrl As Boolean = False
        Public GridAddRowCount As Integer = 5
        Public AllowAddDeleteRow As Boolean = True
        Public RowType As Integer
        Public CssClass As String = ""
        Public RowAttrs As New OrderedDictionary
        Public TableCustomInnerHtml As String = ""
        ''' <summary>
        ''' SqlWhere is ANDed into every statement that BuildSql makes. SqlOrderBy is used only by
        ''' SQL; ListSQL uses the order kept in the session.
        ''' </summary>
        Public SqlSelect As String
        Public SqlWhere As String = ""
        Public SqlOrderBy As String = ""

        Protected Sub New(ByVal tablevar As String, ByVal tablename As String)
            Me.TableVar = tablevar
            Me.TableName = tablename
            ' For example, the LogUsers table gets SELECT * FROM [dbo].[LogUsers].
            SqlSelect = "SELECT * FROM [dbo].[" & tablename & "]"
        End Sub

        ' Add a field; its error message is the language file's, or the given one
        Protected Function AddField(ByVal fldvar As String, Optional ByVal fldname As String = Nothing, Optional ByVal errmsg As String = "") As cField
            ' When no column name is given, the var is used, so AddField("Id") maps to [Id] while
            ' AddField("zTable", "Table") maps to [Table]. A second field with the same var
            ' replaces the first in Fields.
            Dim fld As New cField(TableVar, fldvar, IIf(fldname Is Nothing, fldvar, fldname), errmsg)
            Fields(fldvar) = fld
            Return fld
        End Function

        Public ReadOnly Property TableCaption() As String
            Get
                ' When the language file has no table caption, the table var is shown.
                Dim sCaption As String = Language.TablePhrase(TableVar, "TblCaption")
                Return IIf(sCaption <> "", sCaption, TableVar)
            End Get
        End Property

        ' Values kept in the session
        Private Property SessionValue(ByVal name As String) As Object
            Get
                ' Keys take the form EW_PROJECT_NAME, then "_", the table var, "_" and the name,
                ' so the same table keeps separate state in each session.
                Return ew_Session(EW_PROJECT_NAME & "_" & TableVar & "_" & name)
            End Get
            Set(value As Object)
                ew_Session(EW_PROJECT_NAME & "_" & TableVar & "_" & name) = value
            End Set
        End Property

        Public Property RecordsPerPage() As Integer
            Get
                ' A missing or non-numeric value gives 0, so 0 means that no page size has been
                ' kept.
                Return ew_ConvertToInt(SessionValue("RecPerPage"))
            End Get
            Set(value As Integer)
                SessionValue("RecPerPage") = value
            End Set
        End Property

        Public Property StartRecordNumber() As Integer
            Get
                ' A missing value gives 0.
                Return ew_ConvertToInt(SessionValue("start"))
            End Get
            Set(value As Integer)
                SessionValue("start") = value
            End Set
        End Property

        Public Property SessionOrderBy() As String
            Get
                Return Convert.ToString(SessionValue("OrderBy"))
            End Get
            Set(value As String)
                SessionValue("OrderBy") = value
            End Set
        End Property

        Public Property SessionWhere() As String
            Get
                Return Convert.ToString(SessionValue("Where"))
            End Get
            Set(value As String)
                SessionValue("Where") = value
            End Set
        End Property

        ' Key value kept in the session
        Public Function GetKey(ByVal fld As String) As Object
            ' The key is read from the session entry "Key_" plus the given field name.
            Return SessionValue("Key_" & fld)
        End Function

        ' Key fields and values: filter and URL parameters
        Protected MustOverride ReadOnly Property KeyFields() As cField()

        Public ReadOnly Property KeyFilter() As String
            Get
                Dim sFilter As String = ""
                For Each fld As cField In KeyFields
                    ' Each key field adds a condition with its value in quotes, ANDed together: Id
                    ' 5 gives "[Id] = '5'", and two keys give "([A] = '1') AND ([B] = '2')".
                    ew_AddFilter(sFilter, fld.FldExpression & " = '" & ew_AdjustSql(fld.CurrentValue) & "'")
                Next
                Return sFilter
            End Get
        End Property

        Public ReadOnly Property KeyUrl() As String
            Get
                Dim sUrl As String = ""
                For Each fld As cField In KeyFields
                    ' Keys are joined with &, and each value is URL-encoded: "A=1&B=2".
                    sUrl &= IIf(sUrl = "", "", "&") & fld.FldVar & "=" & ew_UrlEncode(fld.CurrentValue)
                Next
                Return sUrl
            End Get
        End Property

        ' Keys of the chosen records: the key in the query string, or else every posted key_m; a
        ' key of several fields is an array of their values (posted joined with ",")
        Public Function GetRecordKeys() As ArrayList
            Dim keys As New ArrayList
            Dim values As New List(Of String)
            For Each fld As cField In KeyFields
                ' A key field is counted only when its query string value is not empty.
                If ew_Get(fld.FldVar) <> "" Then values.Add(ew_Get(fld.FldVar))
            Next
            ' The query string is used only when every key field has a value. Otherwise posted
            ' key_m values are used, and if only some of the key fields are in the query string
            ' and nothing is posted, the list is empty.
            If values.Count = KeyFields.Length Then
                ' A single-field key is stored as a String, and a key of several fields as a
                ' String array in KeyFields order.
                keys.Add(If(values.Count = 1, values(0), values.ToArray()))
            ElseIf HttpContext.Current.Request.Form.GetValues("key_m") IsNot Nothing Then
                For Each key As String In HttpContext.Current.Request.Form.GetValues("key_m")
                    ' For keys of several fields, "1,2" becomes {"1", "2"}. A value that contains
                    ' a comma yields more parts than there are key fields, and GetKeyFilter skips
                    ' such a key.
                    keys.Add(If(KeyFields.Length = 1, key, key.Split(","c)))
                Next
            End If
            Return keys
        End Function

        ' One filter for all the record keys (sets the key fields); empty when there is none
        Public Function GetKeyFilter() As String
            Dim sFilter As String = ""
            For Each key As Object In GetRecordKeys()
                ' A single String key is wrapped in a one-element array, so both shapes of key
                ' take the same path below.
                Dim values() As String = If(TypeOf key Is String(), key, New String() {key})
                If values.Length <> KeyFields.Length Then Continue For
                For i As Integer = 0 To values.Length - 1
                    ' This sets the key fields' CurrentValue, so KeyFilter reads them. After the
                    ' loop, the fields hold the values of the last key.
                    KeyFields(i).CurrentValue = values(i)
                Next
                ' Filters for different keys are ORed: keys 3 and 7 on Id give "([Id] = '3') OR
                ' ([Id] = '7')".
                sFilter &= IIf(sFilter = "", "", " OR ") & "(" & KeyFilter & ")"
            Next
            Return sFilter
        End Function

        ' Statement for a filter and an order
        Private Function BuildSql(ByVal filter As String, ByVal orderBy As String) As String
            Dim sWhere As String = SqlWhere
            ' The base SqlWhere and the given filter are ANDed.
            ew_AddFilter(sWhere, filter)
            ' With an empty SqlWhere, filter "[Id] = '3'" and no order, LogUsers gives SELECT *
            ' FROM [dbo].[LogUsers] WHERE [Id] = '3'.
            Return SqlSelect & IIf(sWhere <> "", " WHERE " & sWhere, "") & IIf(orderBy <> "", " ORDER BY " & orderBy, "")
        End Function

        ' Record of the current filter
        Public ReadOnly Property SQL() As String
            Get
                Return BuildSql(CurrentFilter, SqlOrderBy)
            End Get
        End Property

        ' List: the filter kept in the session and the current filter, in the kept order
        Public ReadOnly Property ListSQL() As String
            Get
                ' The filter kept in the session is combined with CurrentFilter, and the order
                ' kept in the session is used, so the list keeps its state across requests.
                Dim sFilter As String = SessionWhere
                ew_AddFilter(sFilter, CurrentFilter)
                Return BuildSql(sFilter, SessionOrderBy)
            End Get
        End Property

        Public ReadOnly Property SelectCountSQL() As String
            Get
                Dim sFilter As String = SessionWhere
                ew_AddFilter(sFilter, CurrentFilter)
                ' The count uses the same filter as ListSQL but no ORDER BY, because SQL Server
                ' does not allow ORDER BY in a derived table without TOP.
                Return "SELECT COUNT(*) FROM (" & BuildSql(sFilter, "") & ") AS [EW_COUNT_TABLE]"
            End Get
        End Property

        ' Sort by a field when the request names it
        Public Sub UpdateSort(ByVal fld As cField)
            ' CurrentOrder is compared with the column name, not the var, because SortUrl sends
            ' FldName.
            If CurrentOrder = fld.FldName Then
                Dim sThisSort As String = CurrentOrderType
                ' A missing or unknown order type toggles the field's previous sort.
                If sThisSort <> "ASC" AndAlso sThisSort <> "DESC" Then sThisSort = fld.ReverseSort
                fld.Sort = sThisSort
                ' Only the requested field replaces SessionOrderBy, so the list is always sorted
                ' by a single column, such as "[Id] DESC".
                SessionOrderBy = fld.FldExpression & " " & sThisSort
            Else
                ' Every other field loses its kept sort, so only the chosen field has a Sort
                ' value.
                fld.Sort = ""
            End If
        End Sub

        Public Function SortUrl(ByVal fld As cField) As String
            ' No sort links are given while an action is in progress or during an export.
            If CurrentAction <> "" OrElse Export <> "" Then Return ""
            ' The ordertype sent is the reverse of the current sort, so each click toggles the
            ' order.
            Return ew_CurrentPage() & "?order=" & ew_UrlEncode(fld.FldName) & "&ordertype=" & fld.ReverseSort
        End Function

        ' URLs
        Public ReadOnly Property ListUrl() As String
            Get
                ' Page names are built from the table var: UserLanguage gives
                ' UserLanguagelist.aspx.
                Return TableVar & "list.aspx"
            End Get
        End Property

        Public ReadOnly Property ReturnUrl() As String
            Get
                Return ListUrl
            End Get
        End Property

        Public ReadOnly Property AddUrl() As String
            Get
                Return TableVar & "add.aspx"
            End Get
        End Property

        Public ReadOnly Property ViewUrl() As String
            Get
                ' Key-based URLs read the key fields' CurrentValue, so those values must be set
                ' before these properties are read.
                Return TableVar & "view.aspx?" & KeyUrl
            End Get
        End Property

        Public ReadOnly Property EditUrl() As String
            Get
                Return TableVar & "edit.aspx?" & KeyUrl
            End Get
        End Property

        Public ReadOnly Property InlineEditUrl() As String
            Get
                ' Inline URLs stay on the current page and add a=edit (or a=copy below).
                Return ew_CurrentPage() & "?" & KeyUrl & "&a=edit"
            End Get
        End Property

        Public ReadOnly Property CopyUrl() As String
            Get
                Return TableVar & "add.aspx?" & KeyUrl
            End Get
        End Property

        Public ReadOnly Property InlineCopyUrl() As String
            Get
                Return ew_CurrentPage() & "?" & KeyUrl & "&a=copy"
            End Get
        End Property

        Public ReadOnly Property DeleteUrl() As String
            Get
                Return TableVar & "delete.aspx?" & KeyUrl
            End Get
        End Property

        ' Add a row (column name, value pairs)
        Public Function Insert(ByVal row As OrderedDictionary) As Boolean
            Dim names As New List(Of String)
            For Each name As String In row.Keys
                names.Add(name)
            Next
            ' Columns come from the row's keys, each with a parameter of the same name: {Script,
            ' User} gives INSERT INTO [dbo].[LogUsers] ([Script], [User]) VALUES (@Script, @User).
            ' Empty values are stored as NULL by Command.
            Return Conn.Execute("INSERT INTO [dbo].[" & TableName & "] ([" & String.Join("], [", names.ToArray()) & "]) VALUES (@" & String.Join(", @", names.ToArray()) & ")", row) > 0
        End Function

        ' Update the current record (its key fields' values) with a row of column name, value pairs
        Public Function Update(ByVal row As OrderedDictionary) As Boolean
            Dim params As New OrderedDictionary
            Dim sets As New List(Of String)
            For Each name As String In row.Keys
                ' The SET parameters copy the row. KeyWhere then adds parameters with the key_
                ' prefix, so a key column listed in the row does not clash with the parameter of
                ' its own SET.
                sets.Add("[" & name & "] = @" & name)
                params(name) = row(name)
            Next
            ' Updating OldValue for Id 5 gives UPDATE [dbo].[LogUsers] SET [OldValue] = @OldValue
            ' WHERE [Id] = @key_Id, with @key_Id taken from Id's CurrentValue.
            Return Conn.Execute("UPDATE [dbo].[" & TableName & "] SET " & String.Join(", ", sets.ToArray()) & " WHERE " & KeyWhere(params, Nothing), params) > 0
        End Function

        ' Delete a row (column name, value pairs, with the key columns)
        Public Function Delete(ByVal row As OrderedDictionary) As Boolean
            Dim params As New OrderedDictionary
            ' Key values are read from the row by column name (FldName), not by var, so the row
            ' must contain each key column. A missing key value is sent as NULL.
            Return Conn.Execute("DELETE FROM [dbo].[" & TableName & "] WHERE " & KeyWhere(params, row), params) > 0
        End Function

        ' Key condition with parameters, from a row or else the key fields' current values
        Private Function KeyWhere(ByVal params As OrderedDictionary, ByVal row As OrderedDictionary) As String
            Dim conds As New List(Of String)
            For Each fld As cField In KeyFields
                conds.Add(fld.FldExpression & " = @key_" & fld.FldVar)
                ' The key values come from the row when one is given, and from the fields'
                ' CurrentValue when it is Nothing. All key conditions are ANDed.
                params("key_" & fld.FldVar) = If(row Is Nothing, fld.CurrentValue, row(fld.FldName))
            Next
            Return String.Join(" AND ", conds.ToArray())
        End Function

        ' Row attributes
        Public ReadOnly Property RowAttributes() As String
            Get
                ' CssClass is copied into RowAttrs on each read; an empty CssClass leaves any
                ' earlier class entry in place.
                If CssClass <> "" Then RowAttrs("class") = CssClass
                Return ew_AttrsToString(RowAttrs)
            End Get
        End Property

        Public Sub ResetAttrs()
            ' The row attributes and the attributes of every field in Fields are cleared, so
            ' nothing set for a previous row is written out again.
            RowAttrs.Clear()
            For Each fld As cField In Fields.Values
                fld.ResetAttrs()
            Next
        End Sub

        ' Row and recordset events
        Public Sub Recordset_Selecting(ByRef filter As String)
        End Sub

        Public Sub Recordset_Selected(ByVal rs As SqlDataReader)
        End Sub

        Public Sub Row_Selecting(ByRef filter As String)
        End Sub

        Public Sub Row_Selected(ByVal rs As OrderedDictionary)
        End Sub

        Public Sub Row_Rendering()
        End Sub

        Public Sub Row_Rendered()
        End Sub

        ''' <summary>
        ''' Row_Inserting, Row_Updating and Row_Deleting always return True here.
        ''' </summary>
        Public Function Row_Inserting(ByVal rsold As OrderedDictionary, ByVal rsnew As OrderedDictionary) As Boolean
            Return True
        End Function

        Public Sub Row_Inserted(ByVal rsold As OrderedDictionary, ByVal rsnew As OrderedDictionary)
        End Sub

        Public Function Row_Updating(ByVal rsold As OrderedDictionary, ByVal rsnew As OrderedDictionary) As Boolean
            Return True
        End Function

        Public Sub Row_Updated(ByVal rsold As OrderedDictionary, ByVal rsnew As OrderedDictionary)
        End Sub

        Public Function Row_Deleting(ByVal rs As OrderedDictionary) As Boolean
            Return True
        End Function

        Public Sub Row_Deleted(ByVal rs As OrderedDictionary)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    '
    ' List options
    '
    Public Class cListOption
        Public Name As String
        Public Body As String = ""
        Public CssStyle As String = ""
        Public Visible As Boolean = True
        Public OnLeft As Boolean = False

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class cListOptions
        ''' <summary>
        ''' Items are kept in the order they were added, and Render writes them in that order.
        ''' </summary>
        Public Items As New List(Of cListOption)
        ''' <summary>
        ''' The default tag is td, so each option is rendered as a table cell.
        ''' </summary>
        Public Tag As String = "td"
        Public Separator As String = ""

        Public Function Add(ByVal name As String) As cListOption
            Dim item As New cListOption(name)
            Items.Add(item)
            Return item
        End Function

        Public Function GetItem(ByVal name As String) As cListOption
            ' Returns the first option with that name, or Nothing when there is none.
            Return Items.Find(Function(item) item.Name = name)
        End Function

        ' Clear the bodies before the options of a row are set
        Public Sub LoadDefault()
            For Each item As cListOption In Items
                ' Only the bodies are cleared; the visibility and style of each option are kept.
                item.Body = ""
            Next
        End Sub

        Public Sub HideAllOptions()
            For Each item As cListOption In Items
                item.Visible = False
            Next
        End Sub

        ' Write the visible options of a part ("header" or "body"), left or right of the fields
        Public Sub Render(ByVal part As String, Optional ByVal pos As String = "")
            Dim parts As New List(Of String)
            For Each item As cListOption In Items
                ' An empty pos renders every visible option. "left" renders only options with
                ' OnLeft set, and any other pos, such as "right", renders only those without it.
                If item.Visible AndAlso (pos = "" OrElse item.OnLeft = (pos = "left")) Then
                    Dim sStyle As String = IIf(item.CssStyle <> "", " style=""" & item.CssStyle & """", "")
                    ' In the header, each cell holds &nbsp; instead of the option body; CssStyle
                    ' is written into the style attribute as it is.
                    parts.Add("<" & Tag & sStyle & ">" & IIf(part = "header", "&nbsp;", item.Body) & "</" & Tag & ">")
                End If
            Next
            ' The cells are joined with Separator and written straight to the response.
            ew_Write(String.Join(Separator, parts.ToArray()))
        End Sub
    End Class

    '
    ' Pager with first, previous, next and last buttons
    '
    Public Class cPagerItem
        Public Start As Integer
        Public Enabled As Boolean

        Public Sub New(ByVal start As Integer, ByVal enabled As Boolean)
            Me.Start = start
            Me.Enabled = enabled
        End Sub
    End Class

    Public Class cPrevNextPager
        Public FirstButton, PrevButton, NextButton, LastButton As cPagerItem
        Public FromIndex, ToIndex, RecordCount, PageSize, CurrentPage, PageCount As Integer

        Public Sub New(ByVal StartRec As Integer, ByVal DisplayRecs As Integer, ByVal TotalRecs As Integer)
            RecordCount = TotalRecs
            ' A page size of at least 1 keeps the divisions below from dividing by zero.
            PageSize = Math.Max(DisplayRecs, 1)
            FromIndex = StartRec
            ' For example, StartRec 11, DisplayRecs 10 and TotalRecs 25 give ToIndex 20; on the
            ' last page, StartRec 21 gives min(30, 25) = 25.
            ToIndex = Math.Min(StartRec + PageSize - 1, RecordCount)
            ' With StartRec 11 and PageSize 10, (10 \ 10) + 1 gives page 2.
            CurrentPage = (StartRec - 1) \ PageSize + 1
            ' With 25 records, (24 \ 10) + 1 gives 3 pages. With 0 records, -1 \ 10 truncates to
            ' 0, so there is 1 page.
            PageCount = Math.Max((RecordCount - 1) \ PageSize + 1, 1)
            FirstButton = New cPagerItem(1, StartRec > 1)
            PrevButton = New cPagerItem(Math.Max(StartRec - PageSize, 1), StartRec > 1)
            ' With StartRec 11, Next starts at 21 and is enabled because 21 <= 25.
            NextButton = New cPagerItem(StartRec + PageSize, StartRec + PageSize <= RecordCount)
            ' Last starts at (3 - 1) * 10 + 1 = 21 and is enabled under the same condition as
            ' Next.
            LastButton = New cPagerItem((PageCount - 1) * PageSize + 1, StartRec + PageSize <= RecordCount)
        End Sub
    End Class

    '
    ' Language: phrases, table and field captions from the language file
    '
    Public Class cLanguage
        ''' <summary>
        ''' Doc is shared, so the file is loaded by the first cLanguage created in the application
        ''' domain and then reused by every request after it.
        ''' </summary>
        Private Shared Doc As XmlDocument

        Public Sub New(ByVal page As AspNetMakerPage)
            If Doc Is Nothing Then
                Dim xml As New XmlDocument
                ' The file path is fixed, and the page argument does not affect which file is
                ' loaded.
                xml.Load(HttpContext.Current.Server.MapPath("~/Admin/lang/english.xml"))
                Doc = xml
            End If
        End Sub

        Private Function Lookup(ByVal xpath As String) As String
            Dim node As XmlNode = Doc.SelectSingleNode(xpath)
            ' A missing node gives "", which FldCaption and TableCaption treat as having no
            ' caption.
            Return If(node Is Nothing, "", node.Attributes("value").Value)
        End Function

        Public Function Phrase(ByVal id As String) As String
            ' The id is placed inside a single-quoted XPath literal: Phrase("Edit") selects
            ' /language/global/phrase[@id='Edit'].
            Return Lookup("/language/global/phrase[@id='" & id & "']")
        End Function

        ' Project phrase (no text is kept for the project's own ids)
        Public Function ProjectPhrase(ByVal id As String, ParamArray args() As Object) As String
            Return Lookup("/language/project/phrase[@id='" & id & "']")
        End Function

        Public Function TablePhrase(ByVal tblvar As String, ByVal id As String) As String
            ' Table phrases are nested under the table's var: TablePhrase("Users", "TblCaption")
            ' selects the TblCaption phrase of table Users.
            Return Lookup("/language/table[@id='" & tblvar & "']/phrase[@id='" & id & "']")
        End Function

        Public Function FieldPhrase(ByVal tblvar As String, ByVal fldvar As String, ByVal id As String) As String
            Return Lookup("/language/table[@id='" & tblvar & "']/field[@id='" & fldvar & "']/phrase[@id='" & id & "']")
        End Function

        ' Phrases the client script uses, as a JavaScript object
        Public Function ClientPhrases() As String
            Dim items As New List(Of String)
            ' Only global phrases marked client='1' are included; the ids are written as they are
            ' and the values through ew_JsEncode2, giving {"id":"value",...}.
            For Each node As XmlNode In Doc.SelectNodes("/language/global/phrase[@client='1']")
                items.Add("""" & node.Attributes("id").Value & """:""" & ew_JsEncode2(node.Attributes("value").Value) & """")
            Next
            Return "{" & String.Join(",", items.ToArray()) & "}"
        End Function
    End Class

    '
    ' Posted form values
    '
    Public Class cFormObj
        Public Function GetValue(ByVal name As String) As String
            ' Gives "" both for a missing field and for an empty one.
            Return ew_Post(name)
        End Function

        Public Function HasValue(ByVal name As String) As Boolean
            ' Form returns Nothing for a field that was not posted and "" for one that was posted
            ' empty, so this tells the two cases apart where GetValue cannot.
            Return HttpContext.Current.Request.Form(name) IsNot Nothing
        End Function
    End Class
End Class

Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Table objects sit on the partial parent class, so derived page classes, and page objects
    ''' through ParentPage, share one instance.
    ''' </summary>
    Public CompanyFAQ As cCompanyFAQ

    Public CompanyFAQDictionary As cCompanyFAQDictionary

    '
    ' Table class for CompanyFAQ
    '
    Public Class cCompanyFAQ
        Inherits cTable

        Public FAQID, CompanyID, FAQName_Unused, Sort, Show, ApplicationIDs As cField

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New("CompanyFAQ", "CompanyFAQ")
            FAQID = AddField("FAQID")
            CompanyID = AddField("CompanyID")
            FAQName_Unused = AddField("FAQName_Unused")
            ' Sort is the only field given a third AddField argument, the IncorrectInteger phrase.
            Sort = AddField("Sort", , Language.Phrase("IncorrectInteger"))
            Show = AddField("Show")
            ApplicationIDs = AddField("ApplicationIDs")
        End Sub

        ''' <summary>
        ''' FAQID alone forms the key used to build KeyFilter for loading and updating.
        ''' </summary>
        Protected Overrides ReadOnly Property KeyFields() As cField()
            Get
                Return New cField() {FAQID}
            End Get
        End Property
    End Class

    '
    ' Detail table of CompanyFAQ (its grid page is not part of this site)
    '
    Public Class cCompanyFAQDictionary
        Inherits cTable

        Public FAQID As cField
        Public DetailEdit As Boolean
        Public DetailParms As String = ""

        Public Sub New(ByVal APage As AspNetMakerPage)
            MyBase.New("CompanyFAQDictionary", "CompanyFAQDictionary")
            FAQID = AddField("FAQID")
        End Sub

        ''' <summary>
        ''' An empty key list: the detail table declares no key fields.
        ''' </summary>
        Protected Overrides ReadOnly Property KeyFields() As cField()
            Get
                Return New cField() {}
            End Get
        End Property
    End Class
End Class

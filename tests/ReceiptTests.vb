''' <summary>The jobs of the receipt page, run against the site as a user would.</summary>
Public Class ReceiptTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' Every request in these tests goes to this page unless a path is passed to Get.
    ''' </summary>
    Private Const Page As String = "/Obsalia/User/OnlineReceipt.aspx"
    ''' <summary>
    ''' Columns and Values are paired by position, 15 of each, so the two must be edited together.
    ''' </summary>
    Private Const Columns As String = "DocumentSubmitMethodType, Email, FirstName, LastName, Address, City, StProv, PostalCode, Phone, VehicleYear, VehicleMake, VehicleModel, TireModel, TireSize, ObsaliaPromotionNumber"
    Private Const Values As String = "'Online', 'ann@x.org', 'Ann', 'Lee', '1 Elm', 'Troy', 'NY', '12180', '555-0100', 2019, 'Kia', 'Rio', 'Eco', '195/65R15', '12'"
    Private ReadOnly _site As Site

    Public Sub New(site As Site)
        Me._site = site
    End Sub

    ''' <summary>
    ''' Blocks on .Result to keep the tests synchronous. Redirects come back as responses, because
    ''' clients from Site.SignIn never follow them.
    ''' </summary>
    Private Function [Get](client As HttpClient, Optional path As String = Page) As HttpResponseMessage
        Return client.GetAsync(Me._site.Address & path).Result
    End Function

    Private Function Body(response As HttpResponseMessage) As String
        Return response.Content.ReadAsStringAsync().Result
    End Function

    ''' <summary>
    ''' The shared id links the two rows. AddUser's profile points at SubmissionID id and CartID id
    ''' + 100, which is exactly the row AddSubmission stores. For example, id 1 gives SubmissionID
    ''' 1, CartID 101 and UserID 'ID-ann'.
    ''' </summary>
    Private Function SignInWith(user As String, id As Integer, columns As String, values As String) As HttpClient
        Me._site.AddUser(user, id)
        Me._site.AddSubmission(user, id, columns, values)
        Return Me._site.SignIn(user)
    End Function

    ''' <summary>Posts the banner back as a browser does after the page was shown.</summary>
    Private Function ClickBanner(client As HttpClient, html As String) As HttpResponseMessage
        ' An image button click is posted as its name with .x and .y coordinates, here fixed at 5.
        Dim form As New Dictionary(Of String, String) From {{"btnObsaliaReview.x", "5"}, {"btnObsaliaReview.y", "5"}}
        For Each name In {"__VIEWSTATE", "__EVENTVALIDATION"}
            ' The hidden view state and event validation fields are copied from the page as it was
            ' shown, so the post acts as a postback of that page. A field that is not found is
            ' sent as an empty string.
            form(name) = Regex.Match(html, "id=""" & name & """ value=""([^""]*)""").Groups(1).Value
        Next
        Return client.PostAsync(Me._site.Address & Page, New FormUrlEncodedContent(form)).Result
    End Function

    <Fact>
    Public Sub VisitorWhoIsNotSignedInIsSentToLogin()
        ' A client with no sign-in is redirected, and the relative Location path is compared
        ' exactly as sent.
        Assert.Equal("/Obsalia/Login.aspx", Me.Get(Me._site.SignIn()).Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub ReceiptShowsTheSignedInUsersSubmission()
        Dim html = Me.Body(Me.Get(Me.SignInWith("ann", 1, Columns, Values)))
        Assert.Contains("Obsalia Tire Rebates - Online Submission Receipt", html)
        Assert.Contains("""lblSubmissionType"">Online<", html)
        Assert.Contains("""lblEmailAddress"">ann@x.org<", html)
        ' The address parts share one label joined by <br />. The assertion pins the exact
        ' spacing, including the space before the second break.
        Assert.Contains("Ann Lee<br />1 Elm <br />Troy, NY 12180<br />555-0100", html)
        Assert.Contains("2019 Kia Rio<br />Eco 195/65R15<br />", html)
        Assert.Contains("Submission ID: 1<", html)
        Assert.Contains("onclick=""window.print(); return false;""", html)
    End Sub

    <Fact>
    Public Sub SoccerTableShowsOnlyForPromotion55()
        Const soccer As String = "DocumentSubmitMethodType, ObsaliaPromotionNumber, SoccerLeagueName, SoccerRebateCode"
        ' Promotion 55 shows the table with the league name and rebate code.
        Dim html = Me.Body(Me.Get(Me.SignInWith("sam", 2, soccer, "'Online', '55', 'Kids', 'R-42'")))
        Assert.Contains("""tblSoccer"" style=""display:;""><tr><td><span id=""lblSoccerInfo"">Soccer League Name: Kids<br />Rebate Code: R-42<", html)
        ' A NULL league and an empty code both render as nothing after their captions, and the
        ' table still shows.
        html = Me.Body(Me.Get(Me.SignInWith("sue", 3, soccer, "'Online', '55', NULL, ''")))
        Assert.Contains("""display:;""><tr><td><span id=""lblSoccerInfo"">Soccer League Name: <br />Rebate Code: <", html)
        ' Any other number, here 56, removes the table from the markup, while the rest of the
        ' receipt still renders.
        html = Me.Body(Me.Get(Me.SignInWith("sid", 4, soccer, "'Online', '56', 'Kids', 'R-42'")))
        Assert.DoesNotContain("tblSoccer", html)
        Assert.Contains("Submission ID: 4<", html)
    End Sub

    <Fact>
    Public Sub MailAndFaxSubmissionsGoToMailFaxReceipt()
        For Each method In {"Mail", "Fax"}
            ' The ids differ per method: "Mail" gives 24 and "Fax" gives 23. Only the method
            ' column is set, and it alone decides the redirect.
            Dim response = Me.Get(Me.SignInWith(method, 20 + method.Length, "DocumentSubmitMethodType", "'" & method & "'"))
            Assert.Equal("/Obsalia/User/MailFaxReceipt.aspx", response.Headers.Location.OriginalString)
        Next
    End Sub

    <Fact>
    Public Sub ProfileOfAnotherUsersSubmissionShowsNothingOfIt()
        ' Submission 10 belongs to 'ID-owner', while other's profile points at the same
        ' SubmissionID 10 and CartID 110. The UserID in the query must keep the row off other's
        ' receipt.
        Me._site.AddSubmission("owner", 10, Columns, Values)
        Me._site.AddUser("other", 10)
        Dim html = Me.Body(Me.Get(Me._site.SignIn("other")))
        Assert.DoesNotContain("Ann", html)
        Assert.DoesNotContain("Submission ID", html)
    End Sub

    <Fact>
    Public Sub FirstViewRecordsOneBannerImpression()
        ' One GET writes one row: ad 1, the full page address, the banner image, 1 view and 0
        ' clicks. sqlite3 prints the columns joined by '|'.
        Me.Get(Me.SignInWith("vic", 11, Columns, Values))
        Assert.Equal("1|" & Me._site.Address & Page & "|ObsaliaReview256x163.jpg|1|0",
            Me._site.Sql("SELECT AdID, Url, ImageName, Views, Clicks FROM AdImpressions WHERE UserName = 'vic';"))
    End Sub

    <Fact>
    Public Sub BannerClickRecordsAClickAndGoesToReviews()
        Dim client = Me.SignInWith("cal", 12, Columns, Values)
        ' Loading the page writes the view row first. The click then adds its own row with 0 views
        ' and 1 click, which the Clicks = 1 filter selects.
        Dim response = Me.ClickBanner(client, Me.Body(Me.Get(client)))
        Assert.Equal("http://www.tirebrand.example/tirereviews", response.Headers.Location.OriginalString)
        Assert.Equal("1|0|1", Me._site.Sql("SELECT AdID, Views, Clicks FROM AdImpressions WHERE UserName = 'cal' AND Clicks = 1;"))
    End Sub

    <Fact>
    Public Sub ImpressionThatCannotBeRecordedGoesToErrorPage()
        Dim client = Me.SignInWith("eve", 13, Columns, Values)
        Dim html = Me.Body(Me.Get(client))
        ' With the table renamed, the insert fails for both a plain view and a click. The html was
        ' captured beforehand so the click can still post back.
        Me._site.Sql("ALTER TABLE AdImpressions RENAME TO Gone;")
        Try
            Assert.Equal("/Errors/Default.aspx", Me.Get(client).Headers.Location.OriginalString)
            Assert.Equal("/Errors/Default.aspx", Me.ClickBanner(client, html).Headers.Location.OriginalString)
        Finally
            ' The fixture's store is shared by every test in this class, so the table is restored
            ' even when an assertion fails.
            Me._site.Sql("ALTER TABLE Gone RENAME TO AdImpressions;")
        End Try
    End Sub

    <Fact>
    Public Sub PageErrorSendsErrorEmailAndLoadWritesTrace()
        ' CreateDirectory also returns the folder when it already exists. Files present beforehand
        ' are remembered so only the new mail is read.
        Dim mail = IO.Directory.CreateDirectory(IO.Path.Combine(Me._site.Root, "src", "App_Data", "Mail"))
        Dim before = mail.GetFiles().Select(Function(file) file.Name).ToList()
        ' Only Email is set, so the other columns stay NULL. The page fails on this with a
        ' NullReferenceException, which the mail asserts.
        Dim client = Me.SignInWith("nel", 14, "Email", "'nel@x.org'")
        ' Clears the trace so that the failing request below becomes entry 1, read back at the
        ' end.
        Me.Get(client, "/Trace.axd?clear=1")
        Assert.Equal(HttpStatusCode.InternalServerError, Me.Get(client).StatusCode)
        ' Single fails unless exactly one new file appeared, so no mail and two mails both fail
        ' the test.
        Dim email = IO.File.ReadAllText(mail.GetFiles().Single(Function(file) Not before.Contains(file.Name)).FullName)
        Assert.Contains("To: webmaster@localhost", email)
        Assert.Contains("Subject: Error on Obsalia/User/OnlineReceipt.aspx", email)
        Assert.Contains("System.NullReferenceException", email)
        ' The trace of the failed request must still hold the entry the page wrote while loading
        ' its data.
        Assert.Contains("obsalia_user_onlinereceipt_aspx</td><td>LoadPageData", Me.Body(Me.Get(client, "/Trace.axd?id=1")))
    End Sub

End Class

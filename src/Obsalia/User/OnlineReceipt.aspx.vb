' Renders the receipt page for an online submission to a signed-in user. Init creates three
' presenters, each given this page as its view, and they push data back through the write-only
' properties, which update fields or fill labels. On the first non-postback load, LoadPageData
' looks up the login first because Step3Values takes UserID, which is assigned only through the
' LoginUserInformation setter. The receipt presenter's SubmissionInfo callback then renders labels
' through DisplayUserInfo. The cart, user and submission ids are kept in ViewState so they survive
' postbacks, and banner views and clicks are recorded through the impression presenter.
Imports MinoLix.Web
Imports MinoLix.Web.Views
Imports Microsoft.VisualBasic
Imports System.Configuration
Imports System.Convert
Imports System.Linq
Imports System.Web.HttpContext
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports AppGlobal = MinoLix.Web.Utility.Constant
Imports MinoLix.Web.BusinessObjects
Imports MinoLix.Web.Utility.Constant

Partial Class Obsalia_User_OnlineReceipt
    Inherits MinoLix.Web.UI.BasePage
    Implements IRequiresSessionState
    Implements MinoLix.Web.Views.IMembershipView
    Implements MinoLix.Web.Views.IReceiptView
    Implements IReceiptViewImpression

#Region "Privates and Properties"

    Private _uploadRootDirectory As String = "~/Upload/Obsalia/"
    ''' <summary>
    ''' A new page instance is built for every request, so this starts at zero on each first load.
    ''' </summary>
    Private pageLoadCount As Integer = 0
    Private membershipPresenter As MinoLix.Web.Presenters.MembershipPresenter
    Private receiptPresenter As MinoLix.Web.Presenters.ReceiptPresenter
    Private impressionPresenter As ImpressionPresenter

    ''' <summary>
    ''' Assigned only through the AdImpression setter and read right after each AddAdImpression call
    ''' to choose between continuing and the error page.
    ''' </summary>
    Private _isBannerTracked As Boolean
    Public WriteOnly Property AdImpression As Boolean Implements IReceiptViewImpression.AdImpression
        Set(value As Boolean)
            _isBannerTracked = value
        End Set
    End Property

    Public WriteOnly Property LoginUserInformation As UserInformation Implements IMembershipView.LoginUserInformation
        Set(value As UserInformation)
            ' A Nothing value leaves UserID as it was, so any id already in ViewState is kept.
            If value IsNot Nothing Then
                Me.UserID = value.UserID
            End If
        End Set
    End Property

    Public WriteOnly Property LoginResult As UserLogin Implements IMembershipView.LoginResult
        Set(value As UserLogin)

        End Set
    End Property

    Private _isExistingUser As Boolean
    Public WriteOnly Property IsExistingUser As Boolean Implements IMembershipView.IsExistingUser
        Set(value As Boolean)
            _isExistingUser = value
        End Set
    End Property

    Public WriteOnly Property SubmissionInfo As SubmissionInformation Implements IReceiptView.SubmissionInfo
        Set(value As SubmissionInformation)
            ' Rendering happens as soon as the presenter assigns this property.
            Me.DisplayUserInfo(value)
        End Set
    End Property

    Private _userID As String
    Public Property UserID() As String Implements Views.IReceiptView.UserID
        Get
            ' In Visual Basic, Nothing compares equal to "", so an unset field falls back to
            ' ViewState; CStr of a missing entry yields Nothing.
            If _userID = "" Then
                _userID = CStr(ViewState("UserID"))
            End If
            Return _userID
        End Get
        Set(value As String)
            _userID = value
            ViewState("UserID") = value
        End Set
    End Property

    Private _cartID As Integer
    Public Property CartID() As Integer Implements Views.IReceiptView.CartID
        Get
            ' An Integer compared with Nothing is compared with 0, so a zero field always re-reads
            ' ViewState, and CInt of a missing entry gives 0. Example: CartID is set to 42 on the
            ' first GET; on a postback the field is 0 and 42 is read back.
            If _cartID = Nothing Then
                _cartID = CInt(ViewState("CartID"))
            End If
            Return _cartID
        End Get
        Set(value As Integer)
            _cartID = value
            ViewState("CartID") = value
        End Set
    End Property

    Private _submissionID As Integer
    Public Property SubmissionID() As Integer Implements Views.IReceiptView.SubmissionID
        Get
            ' Same zero-means-reload rule as CartID.
            If _submissionID = Nothing Then
                _submissionID = CInt(ViewState("SubmissionID"))
            End If
            Return _submissionID
        End Get
        Set(value As Integer)
            _submissionID = value
            ViewState("SubmissionID") = value
        End Set
    End Property

    Protected ReadOnly Property Profile() As ProfileCommon
        Get
            ' Casts the request profile to ProfileCommon so CartID, SubmissionID and UserName can
            ' be read as typed members.
            Return CType(Context.Profile, ProfileCommon)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As System.Web.HttpApplication
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

#End Region

    Protected Sub Obsalia_User_OnlineReceipt_Error(sender As Object, e As EventArgs) Handles Me.Error
        ' Sends the last server error, tagged with this page's path, through the diagnostics error
        ' email.
        Dim ex As Exception = Server.GetLastError
        Diagnostics.CurrentContext.PageName = "Obsalia/User/OnlineReceipt.aspx"
        Diagnostics.CurrentContext.SendErrorEmail(ex)
    End Sub

    Protected Sub Obsalia_User_OnlineReceipt_Init(sender As Object, e As EventArgs) Handles Me.Init
        ' The presenters are created in Init so they exist before Load and before any button click
        ' handler runs.
        Me.membershipPresenter = New MinoLix.Web.Presenters.MembershipPresenter(Me)
        Me.receiptPresenter = New MinoLix.Web.Presenters.ReceiptPresenter(Me)
        Me.impressionPresenter = New ImpressionPresenter(Me)
    End Sub

    Protected Sub Obsalia_User_OnlineReceipt_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The site name is URL-decoded before it is prefixed to the page title.
        Me.Page.Title = Server.UrlDecode(ConfigurationManager.AppSettings("WebSiteName")) & "Online Submission Receipt"

        If Request.IsAuthenticated Then
            ' Prints on the client; returning false stops the link from posting back.
            Me.lnkPrinter.Attributes.Add("onclick", "window.print(); return false;")

            ' Profile ids that are zero or negative are stored as 0. Example: Profile.CartID of -1
            ' sets CartID, and its ViewState entry, to 0.
            If Me.Profile.CartID > 0 Then
                Me.CartID = Me.Profile.CartID
            Else
                Me.CartID = 0
            End If

            If Me.Profile.SubmissionID > 0 Then
                Me.SubmissionID = Me.Profile.SubmissionID
            Else
                Me.SubmissionID = 0
            End If

            If Page.IsPostBack Then

            Else

                ' Data is loaded only on the first GET; postbacks skip this branch.
                Me.LoadPageData()

                If pageLoadCount = 0 Then
                    ' Records a banner view with the arguments 1, 0; the click handler sends the
                    ' same call with 0, 1.
                    impressionPresenter.AddAdImpression(1S, Me.Profile.UserName, Current.Request.Url.AbsoluteUri, "ObsaliaReview256x163.jpg", 1, 0)
                    pageLoadCount = 1
                    If Not _isBannerTracked Then
                        ' Passing False to Redirect does not abort the thread, so the rest of the
                        ' page lifecycle still runs.
                        Current.Response.Redirect("~/Errors/Default.aspx", False)
                    End If
                End If

            End If

        Else

            ' Unauthenticated requests go to the login page, and CompleteRequest skips the
            ' remaining pipeline events.
            Current.Response.Redirect("~/Obsalia/Login.aspx", False)
            Current.ApplicationInstance.CompleteRequest()

        End If
    End Sub

    Protected Sub LoadPageData()

        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType.Name, "LoadPageData", String.Empty)

        'Get the user information
        Dim userLogin As New MinoLix.Web.BusinessObjects.UserLogin
        ' Passes the authenticated name with a Success status so the presenter treats it as an
        ' existing, logged-in user.
        userLogin.LoginName = User.Identity.Name
        userLogin.LoginStatus = MinoLix.Web.BusinessObjects.UserLogin.Status.Success
        Me.membershipPresenter.GetExistingUserInformation(userLogin)

        Dim stepValues = New Step3Values()
        stepValues.CartID = Me.CartID
        stepValues.UserID = Me.UserID
        stepValues.SubmissionID = Me.SubmissionID
        stepValues.CreateUser = User.Identity.Name

        ' Only stepValues varies between calls; the online method and the remaining arguments are
        ' fixed here.
        Me.receiptPresenter.GetSubmissionData(stepValues, AppGlobal.SubmissionMethod.OnLine, False, 1, 0, String.Empty)

    End Sub

    Protected Sub DisplayUserInfo(ByVal submissionInfo As SubmissionInformation)

        ' This is a substring test on the lower-cased type, so values such as "Fax" or "Mail-in"
        ' both match and send the user to the mail/fax receipt instead.
        If (submissionInfo.DocumentSubmitMethodType.ToLower.Contains("mail") OrElse submissionInfo.DocumentSubmitMethodType.ToLower.Contains("fax")) Then
            Current.Response.Redirect("~/Obsalia/User/MailFaxReceipt.aspx", False)
            Current.ApplicationInstance.CompleteRequest()
        Else

            ' Each user-supplied value is HTML-encoded before it goes into a label, so the literal
            ' <br /> tags are the only markup the labels render.
            lblSubmissionType.Text = Server.HtmlEncode(submissionInfo.DocumentSubmitMethodType)

            Me.lblEmailAddress.Text = Server.HtmlEncode(submissionInfo.Email)

            Dim sb As New Text.StringBuilder

            sb.Append(Server.HtmlEncode(submissionInfo.FirstName)).Append(" ").Append(Server.HtmlEncode(submissionInfo.LastName)).Append("<br />")
            sb.Append(Server.HtmlEncode(submissionInfo.Address)).Append(" ").Append("<br />")
            sb.Append(Server.HtmlEncode(submissionInfo.City)).Append(", ").Append(Server.HtmlEncode(submissionInfo.StProv)).Append(" ").Append(Server.HtmlEncode(submissionInfo.PostalCode)).Append("<br />")
            sb.Append(Server.HtmlEncode(submissionInfo.Phone))

            Me.lblUserInfo.Text = sb.ToString()

            sb = New Text.StringBuilder()
            ' The year is converted to text with CStr before it is encoded and appended.
            sb.Append(Server.HtmlEncode(CStr(submissionInfo.VehicleYear))).Append(" ").Append(Server.HtmlEncode(submissionInfo.VehicleMake)).Append(" ").Append(Server.HtmlEncode(submissionInfo.VehicleModel)).Append("<br />")
            sb.Append(Server.HtmlEncode(submissionInfo.TireModel)).Append(" ").Append(Server.HtmlEncode(submissionInfo.TireSize)).Append("<br />")

            Me.lblVehicleTireInfo.Text = sb.ToString()

            ' The promotion is matched as the string "55". For that promotion the soccer table is
            ' shown even when both values are empty, with blank captions in that case.
            If submissionInfo.ObsaliaPromotionNumber = "55" Then
                If (Not String.IsNullOrEmpty(submissionInfo.SoccerLeagueName) Or Not String.IsNullOrEmpty(submissionInfo.SoccerRebateCode)) Then
                    ' Clearing the display style removes any inline display value, so the table is
                    ' rendered visibly.
                    tblSoccer.Style("display") = String.Empty
                    lblSoccerInfo.Text = "Soccer League Name: " & Server.HtmlEncode(submissionInfo.SoccerLeagueName) & "<br />Rebate Code: " & Server.HtmlEncode(submissionInfo.SoccerRebateCode)
                Else
                    tblSoccer.Visible = True
                    tblSoccer.Style("display") = String.Empty
                    lblSoccerInfo.Text = "Soccer League Name: " & "<br />Rebate Code: "
                End If
            Else
                tblSoccer.Visible = False
                tblSoccer.Style("display") = String.Empty
            End If

            ' The submission id is shown on the page and also stored in the session under
            ' "upccode" for later requests in the same session.
            Me.lblBarCode.Text = "Submission ID: " & submissionInfo.SubmissionID.ToString

            Session("upccode") = submissionInfo.SubmissionID.ToString
        End If

    End Sub

    Protected Sub btnTrackAd_Click(sender As Object, e As ImageClickEventArgs)
        ' Records a banner click, then goes to the external review site if the presenter flagged
        ' the impression as tracked, or to the error page otherwise.
        impressionPresenter.AddAdImpression(1S, Me.Profile.UserName, Current.Request.Url.AbsoluteUri, "ObsaliaReview256x163.jpg", 0, 1)
        If _isBannerTracked Then
            Current.Response.Redirect("http://www.tirebrand.example/tirereviews", False)
        Else
            Current.Response.Redirect("~/Errors/Default.aspx", False)
        End If
    End Sub

End Class

' Renders a mail/fax submission receipt for a signed-in user and acts as the view for a membership
' presenter and a receipt presenter. On the first load, LoadPageData builds a login record from
' the current identity and asks the membership presenter for user details. It then passes the
' cart, user and submission IDs to the receipt presenter. Receipt data reaches the labels when
' SubmissionInfo is set, which calls DisplayUserInfo. The three IDs are mirrored into ViewState so
' postbacks can read them back, and unauthenticated requests are redirected to the login page
' instead of loading any data.
Imports MinoLix.Web.BusinessObjects
Imports MinoLix.Web.Views
Imports MinoLix.Web.Presenters
Imports System.Configuration
Imports System.Web

''' <summary>
''' Page class that implements both view interfaces, so the two presenters created in Init can read
''' and write its properties.
''' </summary>
Public Class mobile_Obsalia_user_mailfaxreceipt
    Inherits MinoLix.Web.UI.BasePage
    Implements IMembershipView, IReceiptView

    Protected WithEvents lnkPrintPage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblBarCode As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblFaxNumber As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPoBox As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblObsaliaPromoNumber As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblFName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblLName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblAddress As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblCity As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblState As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblZipcode As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPhone As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblVehicleYear As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblVehicleMake As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblVehicleModel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTireModel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTireSize As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblSoccerInfo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents trSoccer1 As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents trSoccer2 As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents lblSubmissionType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents imgBarCode As Global.System.Web.UI.WebControls.Image
    Protected WithEvents trSurvey1 As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents btnSurvey As Global.System.Web.UI.WebControls.Button
    Protected WithEvents trSurvey2 As Global.System.Web.UI.HtmlControls.HtmlTableRow

    Private _isExistingUser As Boolean
    Private _userID As String
    Private _cartID As Integer
    Private _submissionID As Integer
    Private membershipPresenter As MembershipPresenter
    Private receiptPresenter As ReceiptPresenter
    Private _uploadRootDirectory As String = "~/Upload/Obsalia/"

    ''' <summary>
    ''' Casts the request's profile to ProfileCommon so CartID and SubmissionID can be read as typed
    ''' members.
    ''' </summary>
    Protected ReadOnly Property Profile() As ProfileCommon
        Get
            Return CType(Context.Profile, ProfileCommon)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As HttpApplication
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

    Protected Sub Obsalia_User_MailFaxReceipt_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error

    End Sub

    ''' <summary>
    ''' Both presenters are built in Init so they already exist when Load calls LoadPageData.
    ''' </summary>
    Protected Sub Obsalia_User_MailFaxReceipt_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Me.membershipPresenter = New MembershipPresenter(Me)
        Me.receiptPresenter = New ReceiptPresenter(Me)
    End Sub

    Protected Sub Obsalia_User_MailFaxReceipt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The decoded site name is joined directly to the fixed text, so any space between them
        ' has to come from the setting itself.
        Page.Title = Server.UrlDecode(ConfigurationManager.AppSettings("WebSiteName")) & "Mail/Fax Submission Receipt"

        If Request.IsAuthenticated Then

            'Make the print link a javascript link to quick print the page. For
            'some reason, the anchor tag to print the page would not print the page in FX, so
            'I couldn't keep it as an <a> tag.
            Me.lnkPrintPage.Attributes.Add("onclick", "window.print(); return false;")

            ' A cart ID of zero or less is stored as 0, which the CartID getter treats as not yet
            ' loaded.
            If Profile.CartID > 0 Then
                Me.CartID = Integer.Parse(Profile.CartID)
            Else
                Me.CartID = 0
            End If
            'parameter will be either 0 or 1
            'when the parameter is 1 it means that is comming from the registered page, already done the survey
            Dim parameter As Integer
            ' Only a numeric token equal to 1 hides the survey rows: "?token=1" hides them, while
            ' a missing token or "?token=abc" fails or mismatches and leaves them shown.
            If Integer.TryParse(Request.QueryString("token"), parameter) AndAlso parameter = 1 Then
                Me.trSurvey1.Style("display") = "none"
                Me.trSurvey2.Style("display") = "none"
            End If

            If Profile.SubmissionID > 0 Then
                Me.SubmissionID = Integer.Parse(Profile.SubmissionID)
            Else
                Me.SubmissionID = 0
            End If

            ' Data is fetched only on the first request; on postbacks the labels keep the values
            ' restored from view state.
            If Page.IsPostBack Then

            Else
                Me.LoadPageData()
            End If
        Else
            ' Passing False stops Redirect from ending the thread, and CompleteRequest skips the
            ' rest of the pipeline, but the rest of this handler still runs, including the fax
            ' number assignment below.
            HttpContext.Current.Response.Redirect("~/Obsalia/Login.aspx", False)
            HttpContext.Current.ApplicationInstance.CompleteRequest()
        End If
        ' Runs for every request, authenticated or not, because it sits outside the If block.
        Me.lblFaxNumber.Text = ConfigurationManager.AppSettings("FaxNumber")
    End Sub


    Protected Sub btnSurvey_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Response.Redirect("~/survey1.aspx")
    End Sub

    ''' <summary>
    ''' The value is only stored; nothing in this page reads it.
    ''' </summary>
    Public WriteOnly Property IsExistingUser() As Boolean Implements MinoLix.Web.Views.IMembershipView.IsExistingUser

        Set(ByVal value As Boolean)
            _isExistingUser = value
        End Set

    End Property

    Public WriteOnly Property LoginResult() As MinoLix.Web.BusinessObjects.UserLogin Implements MinoLix.Web.Views.IMembershipView.LoginResult

        Set(ByVal value As MinoLix.Web.BusinessObjects.UserLogin)

        End Set
    End Property

    ''' <summary>
    ''' A null value leaves UserID as it was; otherwise the ID is copied, which writes it to
    ''' ViewState as well.
    ''' </summary>
    Public WriteOnly Property LoginUserInformation() As MinoLix.Web.BusinessObjects.UserInformation Implements MinoLix.Web.Views.IMembershipView.LoginUserInformation

        Set(ByVal value As MinoLix.Web.BusinessObjects.UserInformation)
            If value IsNot Nothing Then
                Me.UserID = value.UserID
            End If

        End Set

    End Property

    ''' <summary>
    ''' Setting this property refreshes every receipt label at once through DisplayUserInfo.
    ''' </summary>
    Public WriteOnly Property SubmissionInfo() As MinoLix.Web.BusinessObjects.SubmissionInformation Implements MinoLix.Web.Views.IReceiptView.SubmissionInfo

        Set(ByVal value As MinoLix.Web.BusinessObjects.SubmissionInformation)
            Me.DisplayUserInfo(value)
        End Set

    End Property

    ''' <summary>
    ''' An empty or Nothing field falls back to ViewState, so the ID set on the first request is
    ''' still available after a postback. The setter writes both places to keep them equal.
    ''' </summary>
    Public Property UserID() As String Implements MinoLix.Web.Views.IMembershipView.UserID

        Get
            If _userID = "" Then
                _userID = CStr(ViewState("UserID"))
            End If
            Return _userID
        End Get
        Set(ByVal value As String)
            _userID = value
            ViewState("UserID") = value
        End Set

    End Property

    ''' <summary>
    ''' Zero counts as not loaded, so the getter reads ViewState. CInt of a missing entry gives 0,
    ''' so with nothing stored the result stays 0.
    ''' </summary>
    Public Property CartID() As Integer Implements MinoLix.Web.Views.IReceiptView.CartID

        Get

            If _cartID = 0 Then
                _cartID = CInt(ViewState("CartID"))
            End If
            Return _cartID

        End Get

        Set(ByVal value As Integer)

            _cartID = value
            ViewState("CartID") = value

        End Set

    End Property

    ''' <summary>
    ''' Works like CartID: a zero field is refilled from ViewState, and the setter writes both
    ''' places.
    ''' </summary>
    Public Property SubmissionID() As Integer Implements MinoLix.Web.Views.IReceiptView.SubmissionID

        Get
            If _submissionID = 0 Then
                _submissionID = CInt(ViewState("SubmissionID"))
            End If
            Return _submissionID
        End Get

        Set(ByVal value As Integer)

            _submissionID = value
            ViewState("SubmissionID") = value

        End Set

    End Property

    ''' <summary>
    ''' The membership call comes first so that LoginUserInformation can fill UserID before the ID
    ''' is copied into the submission request.
    ''' </summary>
    Protected Sub LoadPageData()
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType().Name, "LoadPageData", String.Empty)
        Dim loginResult As New MinoLix.Web.BusinessObjects.UserLogin()
        loginResult.LoginName = User.Identity.Name
        loginResult.LoginStatus = MinoLix.Web.BusinessObjects.UserLogin.Status.Login
        Me.membershipPresenter.GetExistingUserInformation(loginResult)
        Dim step3Result As New MinoLix.Web.BusinessObjects.Step3Values()
        step3Result.CartID = Me.CartID
        step3Result.UserID = Me.UserID
        step3Result.SubmissionID = Me.SubmissionID
        step3Result.CreateUser = User.Identity.Name
        ' Requests the submission data as a mail submission; the remaining arguments are fixed
        ' values for this page.
        Me.receiptPresenter.GetSubmissionData(step3Result, AppGlobal.SubmissionMethod.Mail, False, 1, 0, String.Empty)

    End Sub

    ''' <summary>
    ''' Each value is HTML-encoded before it goes into a Label, because a Label writes its Text to
    ''' the page unencoded.
    ''' </summary>
    Protected Sub DisplayUserInfo(ByVal submissionInfo As MinoLix.Web.BusinessObjects.SubmissionInformation)

        Me.lblFName.Text = HttpUtility.HtmlEncode(submissionInfo.FirstName)
        Me.lblLName.Text = HttpUtility.HtmlEncode(submissionInfo.LastName)
        Me.lblAddress.Text = HttpUtility.HtmlEncode(submissionInfo.Address)
        Me.lblCity.Text = HttpUtility.HtmlEncode(submissionInfo.City)
        Me.lblState.Text = HttpUtility.HtmlEncode(submissionInfo.StProv)
        Me.lblZipcode.Text = HttpUtility.HtmlEncode(submissionInfo.PostalCode)
        Me.lblPhone.Text = HttpUtility.HtmlEncode(submissionInfo.Phone)
        Me.lblPoBox.Text = HttpUtility.HtmlEncode(submissionInfo.POBox)
        Me.lblVehicleYear.Text = HttpUtility.HtmlEncode(submissionInfo.VehicleYear)
        Me.lblVehicleMake.Text = HttpUtility.HtmlEncode(submissionInfo.VehicleMake)
        Me.lblVehicleModel.Text = HttpUtility.HtmlEncode(submissionInfo.VehicleModel)
        Me.lblTireModel.Text = HttpUtility.HtmlEncode(submissionInfo.TireModel)
        Me.lblTireSize.Text = HttpUtility.HtmlEncode(submissionInfo.TireSize)
        Me.lblSubmissionType.Text = HttpUtility.HtmlEncode(submissionInfo.DocumentSubmitMethodType)
        Me.lblObsaliaPromoNumber.Text = HttpUtility.HtmlEncode(submissionInfo.ObsaliaPromotionNumber)

        ' Only promotion number "55" shows the soccer rows. If both the league name and the rebate
        ' code are empty, the rows still appear, with blank values after the captions.
        If submissionInfo.ObsaliaPromotionNumber = "55" Then
            If Not String.IsNullOrEmpty(submissionInfo.SoccerLeagueName) Or Not String.IsNullOrEmpty(submissionInfo.SoccerRebateCode) Then
                trSoccer1.Style("display") = String.Empty
                trSoccer2.Style("display") = String.Empty
                ' The "<br />" stays raw markup to break the line, while the two user values
                ' around it are encoded.
                lblSoccerInfo.Text = "Soccer League Name: " & HttpUtility.HtmlEncode(submissionInfo.SoccerLeagueName) & "<br />Rebate Code: " & HttpUtility.HtmlEncode(submissionInfo.SoccerRebateCode)
            Else
                Me.trSoccer1.Visible = True
                Me.trSoccer2.Visible = True
                trSoccer1.Style("display") = String.Empty
                trSoccer2.Style("display") = String.Empty
                lblSoccerInfo.Text = "Soccer League Name: <br />Rebate Code: "
            End If
        Else
            ' Setting Visible to False leaves both rows out of the rendered page, whatever their
            ' display style is.
            Me.trSoccer1.Visible = False
            Me.trSoccer2.Visible = False
            trSoccer1.Style("display") = String.Empty
            trSoccer2.Style("display") = String.Empty
        End If

        ' The submission ID is also kept in session state under "upccode", so it lasts beyond this
        ' page's view state.
        lblBarCode.Text = "Submission ID: " & submissionInfo.SubmissionID.ToString

        Me.Session("upccode") = submissionInfo.SubmissionID.ToString

    End Sub

End Class

' Runs the first step of a survey on a mobile page, using two presenters built in Init with the
' page as their view, so the write-only view properties below are where their results come in. On
' the first authenticated GET, Load looks up the user and promotions and asks for the survey
' questions. Those questions are bound into six dropdowns, and earlier answers are restored from a
' cookie or from session. Clicking Next stores the answers in the same store and goes on to the
' next page. Cart, user and identifier values are kept in ViewState so they survive postbacks.
Imports System.Configuration
Imports System.Web
Imports System.Web.UI.WebControls
Imports MinoLix.Web
Imports MinoLix.Web.Views
Imports MinoLix.Web.Presenters
Imports MinoLix.Web.BusinessObjects

''' <summary>
''' Code-behind page that acts as the view for both membership and step-1 presenters; it needs
''' session state for browsers that do not report cookie support.
''' </summary>
Public Class mobile_CydeTec_user_survey1
    Inherits MinoLix.Web.UI.BasePage
    Implements System.Web.SessionState.IRequiresSessionState
    Implements IMembershipView
    Implements IStep1View

#Region "Controls"
    Protected WithEvents lblHowManyVehicles As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddlHowManyVehicles As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblAge As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddlAge As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblHowManyYears As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddlHowManyYears As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblHowManyTires As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddlHowManyTires As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblWhatTireBrand As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddlWhatTireBrand As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblHowDidYouHear As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddlHowDidYouHear As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btnNext As Global.System.Web.UI.WebControls.Button
    Protected WithEvents upSurvey As Global.System.Web.UI.UpdatePanel
    Protected WithEvents uprStep1 As Global.System.Web.UI.UpdateProgress
    ''' <summary>
    ''' Shows the message box when Next is clicked while validation fails.
    ''' </summary>
    Protected WithEvents ModalPopup As Global.GenericPopupMobile
#End Region

#Region "Fields"
    ''' <summary>
    ''' Starts at -1 and changes only when the SaveCartID setter receives a value.
    ''' </summary>
    Private _saveCartID As Integer = -1
    Private _isExistingUser As Boolean
    Private _userID As String
    Private _cartID As Integer
    Private _uniqueIdentifierID As Integer
    ''' <summary>
    ''' Written and read through Step1ValidationResult; the getter refreshes it from ViewState on
    ''' every read.
    ''' </summary>
    Private _step1ValidationResult As Integer
    Private membershipPresenter As MembershipPresenter
    Private step1Presenter As Step1Presenter
#End Region

#Region "Events"
    Protected Sub Step1_Error(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Error

    End Sub

    ''' <summary>
    ''' Creates the presenters in Init so they exist before Load calls LoadUserData,
    ''' LoadPromotionData and LoadSurveyData.
    ''' </summary>
    Protected Sub Step1_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Me.membershipPresenter = New MembershipPresenter(Me)
        Me.step1Presenter = New Step1Presenter(Me)
    End Sub

    Protected Sub Step1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The URL-decoded setting is joined directly to the suffix with no separator, so any
        ' spacing must be part of the setting itself.
        Page.Title = Server.UrlDecode(ConfigurationManager.AppSettings("CydeTecWebSiteName")) + "Redemption Step 1"

        ' CartID is reset on every request, postbacks included, so the profile value replaces
        ' whatever ViewState held.
        If Request.IsAuthenticated Then
            ' Any value that is not positive becomes 0; for example, a profile CartID of -3 gives
            ' CartID 0.
            If Profile.CartID > 0 Then
                Me.CartID = Profile.CartID
            Else
                Me.CartID = 0
            End If

            ' Runs on the first GET only; on postbacks the dropdown items and selections come back
            ' from ViewState instead of being bound again.
            If Not Page.IsPostBack Then
                Me.LoadUserData()
                Me.LoadPromotionData()
                ' Nothing stands for the type's default value, so the survey questions load only
                ' when a promotion has been set (for a number, when it is not 0).
                If Profile.PromotionID <> Nothing Then
                    Me.LoadSurveyData(Profile.PromotionID)
                End If
            End If
        Else
            ' Anonymous visitors get promotions but no survey questions, so their dropdowns keep
            ' whatever items the markup defines.
            If Not Page.IsPostBack Then
                Me.CartID = 0
                Me.UniqueIdentifierID = -1
                Me.LoadPromotionData()
            End If
        End If

        ' Index 0 is the blank placeholder that DisplaySurveyConfigurables inserts, so any real
        ' answer gets selectedCSS. For example, SelectedIndex 0 gives "baseControl requiredCSS".
        ' This runs after LoadSurveyData, so restored answers already show as selected on first
        ' render.
        ddlAge.CssClass = IIf(ddlAge.SelectedIndex > 0, "baseControl selectedCSS", "baseControl requiredCSS")
        ddlHowDidYouHear.CssClass = IIf(ddlHowDidYouHear.SelectedIndex > 0, "baseControl selectedCSS", "baseControl requiredCSS")
        ddlHowManyTires.CssClass = IIf(ddlHowManyTires.SelectedIndex > 0, "baseControl selectedCSS", "baseControl requiredCSS")
        ddlHowManyVehicles.CssClass = IIf(ddlHowManyVehicles.SelectedIndex > 0, "baseControl selectedCSS", "baseControl requiredCSS")
        ddlHowManyYears.CssClass = IIf(ddlHowManyYears.SelectedIndex > 0, "baseControl selectedCSS", "baseControl requiredCSS")
        ddlWhatTireBrand.CssClass = IIf(ddlWhatTireBrand.SelectedIndex > 0, "baseControl selectedCSS", "baseControl requiredCSS")
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so the click must be attached from outside this class.
    ''' </summary>
    Protected Sub btnBack_Click(ByVal sender As Object, ByVal e As EventArgs)
        Response.Redirect("rewardstatus.aspx")
    End Sub

    ''' <summary>
    ''' Has no Handles clause either; Page.Validate runs every validator on the page before IsValid
    ''' is checked.
    ''' </summary>
    Protected Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs)
        Page.Validate()

        If Page.IsValid Then
            ' Answers must be saved before the redirect, because survey2.aspx can see them only
            ' through the cookie or session.
            Me.SavePageData()
            Response.Redirect("survey2.aspx")
            HttpContext.Current.ApplicationInstance.CompleteRequest()
        Else
            ' When validation fails, an error email goes out and an OK-only popup appears; the
            ' page re-renders with the user's current selections.
            Dim ex As New Exception("An error occurred while attempting to save the user profile information. The user profile does not exist.")
            Diagnostics.CurrentContext.SendErrorEmail(ex)

            Me.ModalPopup.ShowPopup(GenericPopupMobile.PopUpButton.OkOnly, _
                                    GenericPopupMobile.PopUpIcon.Information, _
                                    "Save User Profile", _
                                    "An error occurred while attempting to save the user profile information.", _
                                    String.Empty, _
                                    String.Empty)
        End If
    End Sub
#End Region

#Region "IMembershipView Members"
    Public WriteOnly Property IsExistingUser() As Boolean Implements IMembershipView.IsExistingUser
        Set(ByVal value As Boolean)
            _isExistingUser = value
        End Set
    End Property

    Public WriteOnly Property LoginResult() As UserLogin Implements IMembershipView.LoginResult
        Set(ByVal value As UserLogin)
        End Set
    End Property

    ''' <summary>
    ''' A null result leaves UserID unchanged, so a value held in ViewState still applies.
    ''' </summary>
    Public WriteOnly Property LoginUserInformation() As UserInformation Implements IMembershipView.LoginUserInformation
        Set(ByVal value As UserInformation)
            If value IsNot Nothing Then
                Me.UserID = value.UserID
            End If
        End Set
    End Property

    ''' <summary>
    ''' The presenter's login UID is stored as UniqueIdentifierID, which is also persisted in
    ''' ViewState.
    ''' </summary>
    Public WriteOnly Property LoginUserUID() As Integer Implements IMembershipView.LoginUserUID
        Set(ByVal value As Integer)
            Me.UniqueIdentifierID = value
        End Set
    End Property

    Public WriteOnly Property Promotions() As System.Collections.Generic.List(Of Promotion) Implements IMembershipView.Promotions
        Set(ByVal value As System.Collections.Generic.List(Of Promotion))
        End Set
    End Property
#End Region

#Region "IStep1View Members"
    Public WriteOnly Property SaveCartID() As Integer Implements IStep1View.SaveCartID
        Set(ByVal value As Integer)
            ' Keeps the presenter's cart id in the private field and also makes it the page's
            ' current CartID, which is persisted in ViewState.
            Me._saveCartID = value
            Me.CartID = value
        End Set
    End Property

    Public WriteOnly Property SavedData() As Step1Values Implements IStep1View.SavedData
        Set(ByVal value As Step1Values)
        End Set
    End Property

    Public WriteOnly Property SurveyConfigurables() As System.Collections.Generic.List(Of SurveyQuestion) Implements IStep1View.SurveyConfigurables
        Set(ByVal value As System.Collections.Generic.List(Of SurveyQuestion))
            ' Receiving the question list rebuilds the six survey dropdowns straight away.
            Me.DisplaySurveyConfigurables(value)
        End Set
    End Property

    Public WriteOnly Property ValidateData() As BusinessObjects.Step1ValidationItems Implements IStep1View.ValidateData
        Set(ByVal value As BusinessObjects.Step1ValidationItems)
            ' Only the Valid value of the validation result is kept, through Step1ValidationResult
            ' in ViewState.
            Me.LoadValidatedData(value)
        End Set
    End Property

    Public WriteOnly Property VehicleMakes() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep1View.VehicleMakes
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.GenericListItem))
        End Set
    End Property

    Public WriteOnly Property VehicleModels() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep1View.VehicleModels
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.GenericListItem))
        End Set
    End Property

    Public WriteOnly Property VehicleYears() As System.Collections.Generic.List(Of BusinessObjects.GenericListItem) Implements IStep1View.VehicleYears
        Set(ByVal value As System.Collections.Generic.List(Of BusinessObjects.GenericListItem))
        End Set
    End Property
#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns the request's profile typed as ProfileCommon, which is where CartID and PromotionID
    ''' come from in Load.
    ''' </summary>
    Protected ReadOnly Property Profile() As ProfileCommon
        Get
            Return Me.Context.Profile
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As System.Web.HttpApplication
        Get
            Return Me.Context.ApplicationInstance
        End Get
    End Property

    Public Property UserID() As String Implements IStep1View.UserID
        Get
            ' In VB, Nothing equals "", so a new page instance whose field is unset falls back to
            ' the value saved in ViewState.
            If Me._userID = "" Then
                Me._userID = Me.ViewState("UserID")
            End If
            Return Me._userID
        End Get
        Set(ByVal value As String)
            Me._userID = value
            Me.ViewState("UserID") = value
        End Set
    End Property

    Public Property CartID() As Integer Implements IStep1View.CartID
        Get
            ' Nothing is 0 for an Integer, so a cart id of 0 is read from ViewState again on every
            ' get; a missing ViewState entry converts to 0.
            If Me._cartID = Nothing Then
                Me._cartID = Me.ViewState("CartID")
            End If
            Return Me._cartID
        End Get
        Set(ByVal value As Integer)
            Me._cartID = value
            Me.ViewState("CartID") = value
        End Set
    End Property

    Public Property UniqueIdentifierID() As Integer Implements IStep1View.UniqueIdentifierID
        Get
            ' The same lazy read as CartID; -1, the anonymous value, is non-zero and is cached
            ' after the first read.
            If Me._uniqueIdentifierID = Nothing Then
                Me._uniqueIdentifierID = Me.ViewState("UniqueIdentifierID")
            End If
            Return Me._uniqueIdentifierID
        End Get
        Set(ByVal value As Integer)
            Me._uniqueIdentifierID = value
            Me.ViewState("UniqueIdentifierID") = value
        End Set
    End Property

    Public Property Step1ValidationResult() As Integer
        Get
            ' Unlike the properties above, this reads ViewState on every get, so the field never
            ' serves as a cache.
            Me._step1ValidationResult = Me.ViewState("Step1ValidationResult")
            Return Me._step1ValidationResult
        End Get
        Set(ByVal value As Integer)
            Me._step1ValidationResult = value
            Me.ViewState("Step1ValidationResult") = value
        End Set
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' Traces the call, then looks up an active user for the signed-in identity name. The second
    ''' call reads Me.UserID, so it relies on the first call having filled it through the
    ''' LoginUserInformation setter.
    ''' </summary>
    Protected Sub LoadUserData()
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType().Name, "LoadUserData", String.Empty)
        Dim user As New BusinessObjects.UserLogin
        user.LoginName = Page.User.Identity.Name
        user.LoginStatus = UserLogin.Status.Active
        Me.membershipPresenter.GetExistingUserInformation(user)
        Me.step1Presenter.GetUniqueIdentifierID(Me.UserID)
    End Sub

    Protected Sub LoadPromotionData()
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType().Name, "LoadPromotionData", String.Empty)
        ' Asks only for tire promotions of the MiddleTire class.
        Me.step1Presenter.GetPromotions(PromotionType.Tire, PromotionCommClassType.MiddleTire)
    End Sub

    ''' <summary>
    ''' Records the year in the trace, for example "yearID=12", before asking the presenter for
    ''' makes.
    ''' </summary>
    Protected Sub LoadVehicleMakeData(ByVal yearID As Integer)
        Dim dataLoadingContext As String = String.Empty

        dataLoadingContext = "yearID=" + yearID.ToString()

        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType().Name, "LoadVehicleMakeData", dataLoadingContext)

        Me.step1Presenter.GetVehicleMakes(-1, yearID)
    End Sub

    ''' <summary>
    ''' Builds a semicolon-separated trace context, for example "promotionID=5;makeID=3;yearID=12",
    ''' before asking for models.
    ''' </summary>
    Protected Sub LoadVehicleModelData(ByVal promotionID As Integer, ByVal makeID As Integer, ByVal yearID As Integer)
        Dim dataLoadingContext As String = String.Empty

        dataLoadingContext = "promotionID=" + promotionID.ToString()
        dataLoadingContext = dataLoadingContext + ";makeID=" + makeID.ToString()
        dataLoadingContext = dataLoadingContext + ";yearID=" + yearID.ToString()

        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType().Name, "LoadVehicleModelData", dataLoadingContext)

        Me.step1Presenter.GetVehicleModels(promotionID, makeID, yearID)
    End Sub

    ''' <summary>
    ''' Must bind the questions before restoring answers, because FindByValue can only match items
    ''' that are already in each dropdown.
    ''' </summary>
    Protected Sub LoadSurveyData(ByVal promotionID As Integer)
        Dim dataLoadingContext As String = String.Empty

        dataLoadingContext = "promotionID=" + promotionID.ToString()

        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType().Name, "LoadSurveyData", dataLoadingContext)

        ' If this does not deliver questions through SurveyConfigurables, the dropdowns keep their
        ' current items and most restored values fall back to "-1".
        Me.step1Presenter.GetSurveyConfigurables(promotionID)

        'restore values from cookie if they exist
        ' This capability check must match the one in SavePageData, so answers are read from the
        ' same store they were written to.
        If Request.Browser.Cookies Then
            Dim cookie As HttpCookie = Request.Cookies("survey")
            If Not cookie Is Nothing Then
                ' A missing key, or a stored value no longer among the bound answers, falls back
                ' to "-1", the blank placeholder's value.
                ddlHowManyVehicles.SelectedValue = IIf(ddlHowManyVehicles.Items.FindByValue(cookie("vehicles")) Is Nothing, "-1", cookie("vehicles"))
                ddlAge.SelectedValue = IIf(ddlAge.Items.FindByValue(cookie("age")) Is Nothing, "-1", cookie("age"))
                ddlHowManyYears.SelectedValue = IIf(ddlHowManyYears.Items.FindByValue(cookie("years")) Is Nothing, "-1", cookie("years"))
                ddlHowManyTires.SelectedValue = IIf(ddlHowManyTires.Items.FindByValue(cookie("tires")) Is Nothing, "-1", cookie("tires"))
                ddlWhatTireBrand.SelectedValue = IIf(ddlWhatTireBrand.Items.FindByValue(cookie("brand")) Is Nothing, "-1", cookie("brand"))
                ddlHowDidYouHear.SelectedValue = IIf(ddlHowDidYouHear.Items.FindByValue(cookie("hear")) Is Nothing, "-1", cookie("hear"))

            End If
        Else
            ' Session answers are looked up with the same fallback: a stored value with no
            ' matching item selects "-1".
            ddlHowManyVehicles.SelectedValue = IIf(ddlHowManyVehicles.Items.FindByValue(Session("vehicles")) Is Nothing, "-1", Session("vehicles"))
            ddlAge.SelectedValue = IIf(ddlAge.Items.FindByValue(Session("age")) Is Nothing, "-1", Session("age"))
            ddlHowManyYears.SelectedValue = IIf(ddlHowManyYears.Items.FindByValue(Session("years")) Is Nothing, "-1", Session("years"))
            ddlHowManyTires.SelectedValue = IIf(ddlHowManyTires.Items.FindByValue(Session("tires")) Is Nothing, "-1", Session("tires"))
            ddlWhatTireBrand.SelectedValue = IIf(ddlWhatTireBrand.Items.FindByValue(Session("brand")) Is Nothing, "-1", Session("brand"))
            ddlHowDidYouHear.SelectedValue = IIf(ddlHowDidYouHear.Items.FindByValue(Session("hear")) Is Nothing, "-1", Session("hear"))
        End If


    End Sub

    ''' <summary>
    ''' Traces the call, then saves the six current selections to whichever store LoadSurveyData
    ''' reads. A blank choice is saved as "-1".
    ''' </summary>
    Protected Sub SavePageData()
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType().Name, "SavePageData", String.Empty)
        ' This is the cookie support reported for the browser type, not proof that this client
        ' accepts cookies.
        If Request.Browser.Cookies Then
            Dim cookie As HttpCookie

            ' The cookie lives 30 days from each save and has Secure set, so the browser sends
            ' it only over HTTPS.
            If Request.Cookies("survey") Is Nothing Then
                ' On the first save, a new cookie holds one subkey per question.
                cookie = New HttpCookie("survey")
                cookie.Expires = DateTime.Now.AddDays(30)
                cookie.Secure = True
                cookie.Values.Add("vehicles", ddlHowManyVehicles.SelectedValue)
                cookie.Values.Add("age", ddlAge.SelectedValue)
                cookie.Values.Add("years", ddlHowManyYears.SelectedValue)
                cookie.Values.Add("tires", ddlHowManyTires.SelectedValue)
                cookie.Values.Add("brand", ddlWhatTireBrand.SelectedValue)
                cookie.Values.Add("hear", ddlHowDidYouHear.SelectedValue)
                Response.Cookies.Add(cookie)
            Else
                ' Later saves change the incoming cookie's subkeys and send it back with Set, so
                ' the response carries one "survey" cookie rather than a second copy.
                cookie = Request.Cookies("survey")
                cookie.Expires = DateTime.Now.AddDays(30)
                cookie.Secure = True
                cookie.Values.Set("vehicles", ddlHowManyVehicles.SelectedValue)
                cookie.Values.Set("age", ddlAge.SelectedValue)
                cookie.Values.Set("years", ddlHowManyYears.SelectedValue)
                cookie.Values.Set("tires", ddlHowManyTires.SelectedValue)
                cookie.Values.Set("brand", ddlWhatTireBrand.SelectedValue)
                cookie.Values.Set("hear", ddlHowDidYouHear.SelectedValue)
                Response.Cookies.Set(cookie)
            End If
        Else
            ' These keys match the ones LoadSurveyData reads in its session branch.
            Session("vehicles") = ddlHowManyVehicles.SelectedValue
            Session("age") = ddlAge.SelectedValue
            Session("years") = ddlHowManyYears.SelectedValue
            Session("tires") = ddlHowManyTires.SelectedValue
            Session("brand") = ddlWhatTireBrand.SelectedValue
            Session("hear") = ddlHowDidYouHear.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Reloads promotions, then asks the presenter for the step-1 values saved under the current
    ''' CartID.
    ''' </summary>
    Protected Sub LoadSavedData()
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType().Name, "LoadSavedData", String.Empty)
        Me.LoadPromotionData()
        Me.step1Presenter.LoadSavedData(Me.CartID)
    End Sub

    ''' <summary>
    ''' Expects a non-null result; only its Valid member is kept.
    ''' </summary>
    Protected Sub LoadValidatedData(ByVal dataReturn As Step1ValidationItems)
        Me.Step1ValidationResult = dataReturn.Valid
    End Sub

    ''' <summary>
    ''' Question numbers 6 to 11 each map to one dropdown. SingleOrDefault throws if two questions
    ''' share a number. A number that is missing leaves that label and dropdown as they were.
    ''' </summary>
    Protected Sub DisplaySurveyConfigurables(ByVal configurables As System.Collections.Generic.List(Of SurveyQuestion))
        Dim dataLoadingContext As String = String.Empty

        dataLoadingContext = "configurables=" + configurables.ToString()

        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType().Name, "DisplaySurveyConfigurables", dataLoadingContext)

        Dim howManyVehicles As SurveyQuestion = configurables.Where(Function(x) x.Number = 6).SingleOrDefault()
        If Not howManyVehicles Is Nothing Then
            Me.DisplaySurveyQuestionDropDown(howManyVehicles, Me.lblHowManyVehicles, Me.ddlHowManyVehicles)
            ' The placeholder is inserted after binding, because binding replaces the list. For
            ' example, answers "1" and "2" give the items "-1" (blank), "1", "2".
            Me.ddlHowManyVehicles.Items.Insert(0, New ListItem("", "-1"))
        End If

        Dim age As SurveyQuestion = configurables.Where(Function(x) x.Number = 7).SingleOrDefault()
        If Not age Is Nothing Then
            Me.DisplaySurveyQuestionDropDown(age, Me.lblAge, Me.ddlAge)
            Me.ddlAge.Items.Insert(0, New ListItem("", "-1"))
        End If

        Dim howLong As SurveyQuestion = configurables.Where(Function(x) x.Number = 8).SingleOrDefault()
        If Not howLong Is Nothing Then
            Me.DisplaySurveyQuestionDropDown(howLong, Me.lblHowManyYears, Me.ddlHowManyYears)
            Me.ddlHowManyYears.Items.Insert(0, New ListItem("", "-1"))
        End If

        Dim howManyTires As SurveyQuestion = configurables.Where(Function(x) x.Number = 9).SingleOrDefault()
        If Not howManyTires Is Nothing Then
            Me.DisplaySurveyQuestionDropDown(howManyTires, Me.lblHowManyTires, Me.ddlHowManyTires)
            Me.ddlHowManyTires.Items.Insert(0, New ListItem("", "-1"))
        End If

        Dim whatTireBrand As SurveyQuestion = configurables.Where(Function(x) x.Number = 10).SingleOrDefault()
        If Not whatTireBrand Is Nothing Then
            Me.DisplaySurveyQuestionDropDown(whatTireBrand, Me.lblWhatTireBrand, Me.ddlWhatTireBrand)
            Me.ddlWhatTireBrand.Items.Insert(0, New ListItem("", "-1"))
        End If

        Dim howDidYouHear As SurveyQuestion = configurables.Where(Function(x) x.Number = 11).SingleOrDefault()
        If Not howDidYouHear Is Nothing Then
            Me.DisplaySurveyQuestionDropDown(howDidYouHear, Me.lblHowDidYouHear, Me.ddlHowDidYouHear)
            Me.ddlHowDidYouHear.Items.Insert(0, New ListItem("", "-1"))
        End If
    End Sub

    ''' <summary>
    ''' Each answer object must expose Value and Text properties for the binding. Items are cleared
    ''' first, so each call replaces the list rather than adding to it.
    ''' </summary>
    Protected Sub DisplaySurveyQuestionDropDown(ByVal question As SurveyQuestion, ByVal lbl As Label, ByVal ddl As DropDownList)
        lbl.Text = question.Text

        ddl.Items.Clear()
        ddl.DataSource = question.Answers
        ddl.DataValueField = "Value"
        ddl.DataTextField = "Text"
        ddl.DataBind()
        ' Clears any selection left over from before the bind.
        ddl.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Works like the dropdown version but for a checkbox list, and it does not reset the selection
    ''' after binding.
    ''' </summary>
    Protected Sub DisplaySurveyQuestionCheckBoxes(ByVal question As SurveyQuestion, ByVal lbl As Label, ByVal cbl As CheckBoxList)
        lbl.Text = question.Text

        cbl.Items.Clear()
        cbl.DataSource = question.Answers
        cbl.DataValueField = "Value"
        cbl.DataTextField = "Text"
        cbl.DataBind()
    End Sub
#End Region

End Class

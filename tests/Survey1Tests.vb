''' <summary>
''' Drives survey1.aspx end to end over HTTP through the Site module's helpers. Each test fetches
''' the page, optionally with a forms cookie from SignIn, then builds postbacks from the returned
''' hidden fields. It checks redirects, cookies, selected options, view state and error mail. The
''' client neither follows redirects nor stores cookies, so tests carry cookies forward by hand and
''' read Location headers directly. All tests share the running site and its data, so their
''' expectations depend on which test users have promotions, active logins and survey answers.
''' </summary>
Public Class Survey1Tests
    ''' <summary>
    ''' Captures the class of each survey drop-down. requiredCSS marks an unanswered list and
    ''' selectedCSS an answered one, as the popup test shows.
    ''' </summary>
    Private Const Selects As String = "<select name=""ddl\w+"" id=""ddl\w+"" class=""([^""]*)"""
    ''' <summary>
    ''' Captures each selected option value in page order, so six matches map onto the six
    ''' questions.
    ''' </summary>
    Private Const Selected As String = "<option selected=""selected"" value=""([^""]*)"""

    <Fact>
    Public Sub AnonymousVisitGetsTitleAndRequiredDropDowns()
        Dim page = Html(Send("survey1.aspx", ""))
        Assert.Contains("CydeTec Mobile Redemption Step 1", Matches(page, "<title>\s*([^<]*?)\s*</title>")(0))
        Assert.Equal(Enumerable.Repeat("baseControl requiredCSS", 6), Matches(page, Selects))
    End Sub

    <Fact>
    Public Sub BackRedirectsToRewardStatus()
        Dim page = Html(Send("survey1.aspx", ""))
        Dim response = Send("survey1.aspx", "", PostBack(page, "btnBack", "Back"))
        Assert.Equal("/rewardstatus.aspx", response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub SignedInVisitShowsThePromotionsQuestionsBehindABlankItem()
        Dim page = Html(Send("survey1.aspx", SignIn("alice")))
        Assert.Equal({"How many vehicles do you own?", "What is your age?", "How many years have you driven?", "How many tires did you buy?", "What tire brand did you buy?", "How did you hear of us?"}, Matches(page, "<label id=""lbl\w+"" for=""ddl\w+"">([^<]*)</label>"))
        ' Cutting the page at the age list limits the matches to its options. The first of them is
        ' the blank -1 item placed before the answers.
        Assert.Equal({"-1", "18", "30", "50"}, Matches(page.Substring(page.IndexOf("id=""ddlAge""")), "<option (?:selected=""selected"" )?value=""([^""]*)""").Take(4))
        Assert.Contains("UserID", ViewState(page))
    End Sub

    <Fact>
    Public Sub SurveyCookiePutsSavedAnswersBack()
        ' The survey cookie carries all six answers in one value, as name=value pairs joined by &.
        Dim page = Html(Send("survey1.aspx", SignIn("alice") + "; survey=vehicles=2&age=30&years=5&tires=4&brand=B&hear=radio"))
        Assert.Equal({"2", "30", "5", "4", "B", "radio"}, Matches(page, Selected))
    End Sub

    <Fact>
    Public Sub WithoutCookieSupportAnswersAreKeptInSession()
        Dim auth = SignIn("alice")
        ' The user agent "test" makes the site treat the client as cookieless. The session cookie
        ' from this first response is then sent back by hand.
        Dim first = Send("survey1.aspx", auth, userAgent:="test")
        Dim session = auth + "; " + first.Headers.GetValues("Set-Cookie").First().Split(";"c)(0)
        Dim response = Send("survey1.aspx", session, PressNext(Html(first), "2", "30", "5", "4", "B", "radio"), "test")
        Assert.Equal("/survey2.aspx", response.Headers.Location.OriginalString)
        ' On this path no survey cookie may be set, because the answers must live only in session.
        Assert.DoesNotContain("survey=", response.Headers.ToString())
        Assert.Equal({"2", "30", "5", "4", "B", "radio"}, Matches(Html(Send("survey1.aspx", session, userAgent:="test")), Selected))
    End Sub

    <Fact>
    Public Sub UserWithoutPromotionGetsNoQuestions()
        Dim page = Html(Send("survey1.aspx", SignIn("bob")))
        Assert.DoesNotContain("<option", page)
        Assert.Contains("UserID", ViewState(page))
    End Sub

    <Fact>
    Public Sub InactiveUserGetsNoUserID()
        Dim page = Html(Send("survey1.aspx", SignIn("carol")))
        Assert.Contains("What is your age?", page)
        Assert.DoesNotContain("UserID", ViewState(page))
    End Sub

    <Fact>
    Public Sub NextStoresTheAnswersInTheSurveyCookieAndRedirects()
        Dim auth = SignIn("alice")
        Dim page = Html(Send("survey1.aspx", auth))
        Dim response = Send("survey1.aspx", auth, PressNext(page, "2", "30", "5", "4", "B", "radio"))
        Assert.Equal("/survey2.aspx", response.Headers.Location.OriginalString)
        Dim cookie = response.Headers.GetValues("Set-Cookie").Single(Function(c) c.StartsWith("survey="))
        Assert.StartsWith("survey=vehicles=2&age=30&years=5&tires=4&brand=B&hear=radio;", cookie)
        Assert.Contains("secure", cookie)
        ' The expiry is expected 30 days ahead and is compared by day, in invariant format.
        Assert.Contains(DateTime.UtcNow.AddDays(30).ToString("dd MMM yyyy", Globalization.CultureInfo.InvariantCulture), cookie)
    End Sub

    <Fact>
    Public Sub NextWithABlankAnswerMailsTheErrorAndShowsThePopup()
        Dim auth = SignIn("alice")
        Dim page = Html(Send("survey1.aspx", auth))
        ' Error mail is counted as files in the pickup folder, so exactly one new file proves
        ' exactly one mail was sent.
        Dim mails = IO.Directory.GetFiles(MailFolder).Length
        page = Html(Send("survey1.aspx", auth, PressNext(page, "2", "30", "5", "4", "B", "-1")))
        Assert.Equal(mails + 1, IO.Directory.GetFiles(MailFolder).Length)
        Assert.Contains("<span id=""ModalPopup_lblTitle"">Save User Profile</span>", page)
        ' Only the sixth answer, -1, is blank, so only the last list keeps requiredCSS.
        Assert.Equal(Enumerable.Repeat("baseControl selectedCSS", 5).Concat({"baseControl requiredCSS"}), Matches(page, Selects))
        ' Posting the popup's OK button under its UniqueID hides the panel, and a hidden panel is
        ' not rendered, so its id disappears from the markup.
        page = Html(Send("survey1.aspx", auth, PostBack(page, "ModalPopup$btnOK", "OK")))
        Assert.DoesNotContain("ModalPopup_pnlPopup", page)
    End Sub
End Class

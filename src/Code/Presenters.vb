Imports System.Configuration
Imports System.Data
Imports System.Data.Common
Imports MinoLix.Web.BusinessObjects
Imports MinoLix.Web.Views

Namespace MinoLix.Web.Presenters

    ''' <summary>
    ''' Runs a parameterized query (@p0, @p1, ...) on the site's database.
    ''' </summary>
    Friend Module Database
        ''' <summary>
        ''' Each call opens its own connection from the SiteDB connection string, with the provider
        ''' that setting names, and disposes it before returning. The table is fully loaded first,
        ''' so its rows stay readable after the connection is gone.
        ''' </summary>
        Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim setting = ConfigurationManager.ConnectionStrings("SiteDB")
            Using connection = DbProviderFactories.GetFactory(setting.ProviderName).CreateConnection()
                connection.ConnectionString = setting.ConnectionString
                connection.Open()
                Using command = connection.CreateCommand()
                    command.CommandText = sql
                    ' Parameters are named by position: values(0) binds @p0 and values(1) binds
                    ' @p1, so each SQL string must number its placeholders to match its argument
                    ' order.
                    For i = 0 To values.Length - 1
                        Dim parameter = command.CreateParameter()
                        parameter.ParameterName = "@p" & i
                        ' A Nothing argument is sent as DBNull.Value, which is SQL NULL.
                        parameter.Value = If(values(i), DBNull.Value)
                        command.Parameters.Add(parameter)
                    Next
                    Dim table As New DataTable()
                    table.Load(command.ExecuteReader())
                    Return table
                End Using
            End Using
        End Function

        ''' <summary>
        ''' The first two columns of each row as Value and Text.
        ''' </summary>
        Function ListItems(ByVal table As DataTable) As List(Of GenericListItem)
            ' The query must select the value column first and the display column second, as
            ' GetVehicleMakes and GetVehicleModels do.
            Return table.Rows.Cast(Of DataRow)().Select(Function(row) New GenericListItem With {.Value = row(0), .Text = row(1)}).ToList()
        End Function
    End Module

    ''' <summary>
    ''' Answers membership lookups by writing results into the view's write-only properties instead
    ''' of returning them.
    ''' </summary>
    Public Class MembershipPresenter
        Private ReadOnly view As IMembershipView

        Public Sub New(ByVal view As IMembershipView)
            Me.view = view
        End Sub

        Public Sub GetExistingUserInformation(ByVal user As UserLogin)
            ' A user matches only if both the login name and the status agree, so a login with
            ' another status finds no row. The enum is sent as its Integer value.
            Dim rows = Query("SELECT UserID FROM Users WHERE LoginName = @p0 AND Status = @p1", user.LoginName, CInt(user.LoginStatus)).Rows
            Me.view.IsExistingUser = rows.Count > 0
            ' With no match the view gets False and Nothing. With several matches, the UserID of
            ' the first row is used.
            Me.view.LoginUserInformation = If(rows.Count > 0, New UserInformation With {.UserID = rows(0)("UserID")}, Nothing)
        End Sub
    End Class

    ''' <summary>
    ''' Each Get method runs one query and pushes its result into the matching IStep1View property.
    ''' Nothing is cached between calls.
    ''' </summary>
    Public Class Step1Presenter
        Private ReadOnly view As IStep1View

        Public Sub New(ByVal view As IStep1View)
            Me.view = view
        End Sub

        ''' <summary>
        ''' Promotions belong to IMembershipView, so they reach only a view that implements it too.
        ''' </summary>
        Public Sub GetPromotions(ByVal type As PromotionType, ByVal commClass As PromotionCommClassType)
            ' The enums are sent as their Integer values, so Tire and MiddleTire are both sent as
            ' 1.
            Dim table = Query("SELECT PromotionID, Name FROM Promotions WHERE PromotionType = @p0 AND CommClass = @p1 ORDER BY PromotionID", CInt(type), CInt(commClass))
            ' If the view implements only IStep1View, the query still runs and its result is
            ' dropped.
            Dim membershipView = TryCast(Me.view, IMembershipView)
            If membershipView IsNot Nothing Then
                membershipView.Promotions = table.Rows.Cast(Of DataRow)().Select(Function(row) New Promotion With {.PromotionID = row("PromotionID"), .Name = row("Name")}).ToList()
            End If
        End Sub

        Public Sub GetUniqueIdentifierID(ByVal userID As String)
            Dim rows = Query("SELECT UniqueIdentifierID FROM Users WHERE UserID = @p0", userID).Rows
            ' When no user matches, UniqueIdentifierID keeps whatever value the view already had.
            If rows.Count > 0 Then
                Me.view.UniqueIdentifierID = rows(0)("UniqueIdentifierID")
            End If
        End Sub

        ''' <summary>
        ''' The questions of the promotion in number order, each with its answers in order.
        ''' </summary>
        Public Sub GetSurveyConfigurables(ByVal promotionID As Integer)
            ' Rows come sorted by question number, so all answers of one question are adjacent,
            ' and the grouping loop below depends on that. A question with no answers has no row
            ' in the inner join and is left out.
            Dim table = Query("SELECT q.Number, q.Text, a.Value, a.Text AS AnswerText FROM SurveyQuestions q JOIN SurveyAnswers a ON a.QuestionID = q.QuestionID WHERE q.PromotionID = @p0 ORDER BY q.Number, a.AnswerID", promotionID)
            Dim questions As New List(Of SurveyQuestion)
            For Each row As DataRow In table.Rows
                ' A new question starts whenever the number changes. For example, rows numbered 1,
                ' 1, 2 give two questions, and the first of them has two answers.
                If questions.Count = 0 OrElse questions.Last().Number <> row("Number") Then
                    questions.Add(New SurveyQuestion With {.Number = row("Number"), .Text = row("Text")})
                End If
                questions.Last().Answers.Add(New GenericListItem With {.Value = row("Value"), .Text = row("AnswerText")})
            Next
            ' With no rows, the view gets an empty list rather than Nothing.
            Me.view.SurveyConfigurables = questions
        End Sub

        ''' <summary>
        ''' A promotionID of -1 takes the makes of every promotion.
        ''' </summary>
        Public Sub GetVehicleMakes(ByVal promotionID As Integer, ByVal yearID As Integer)
            ' @p0 appears twice and both uses bind promotionID. With -1 the first test holds for
            ' every row. DISTINCT keeps each make once even when several models or promotions use
            ' it.
            Me.view.VehicleMakes = ListItems(Query("SELECT DISTINCT k.MakeID, k.Name FROM VehicleMakes k JOIN VehicleModels m ON m.MakeID = k.MakeID WHERE m.YearID = @p1 AND (@p0 = -1 OR m.PromotionID = @p0) ORDER BY k.Name", promotionID, yearID))
        End Sub

        Public Sub GetVehicleModels(ByVal promotionID As Integer, ByVal makeID As Integer, ByVal yearID As Integer)
            ' The -1 rule is the same as in GetVehicleMakes. Here @p1 is the make and @p2 is the
            ' year, following the argument order.
            Me.view.VehicleModels = ListItems(Query("SELECT ModelID, Name FROM VehicleModels WHERE MakeID = @p1 AND YearID = @p2 AND (@p0 = -1 OR PromotionID = @p0) ORDER BY Name", promotionID, makeID, yearID))
        End Sub

        Public Sub LoadSavedData(ByVal cartID As Integer)
            Dim rows = Query("SELECT CartID, UserID, PromotionID FROM Carts WHERE CartID = @p0", cartID).Rows
            ' When the cart is not found, SavedData is set to Nothing.
            Me.view.SavedData = If(rows.Count > 0, New Step1Values With {.CartID = rows(0)("CartID"), .UserID = rows(0)("UserID"), .PromotionID = rows(0)("PromotionID")}, Nothing)
        End Sub
    End Class

End Namespace

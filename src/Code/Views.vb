Imports MinoLix.Web.BusinessObjects

Namespace MinoLix.Web.Views

    ''' <summary>
    ''' MembershipPresenter writes IsExistingUser and LoginUserInformation here. Step1Presenter
    ''' writes Promotions when its view also implements this interface.
    ''' </summary>
    Public Interface IMembershipView
        WriteOnly Property IsExistingUser As Boolean
        WriteOnly Property LoginResult As UserLogin
        WriteOnly Property LoginUserInformation As UserInformation
        WriteOnly Property LoginUserUID As Integer
        WriteOnly Property Promotions As List(Of Promotion)
    End Interface

    ''' <summary>
    ''' Step1Presenter writes SavedData, SurveyConfigurables, VehicleMakes, VehicleModels and
    ''' UniqueIdentifierID.
    ''' </summary>
    Public Interface IStep1View
        WriteOnly Property SaveCartID As Integer
        WriteOnly Property SavedData As Step1Values
        WriteOnly Property SurveyConfigurables As List(Of SurveyQuestion)
        WriteOnly Property ValidateData As Step1ValidationItems
        WriteOnly Property VehicleMakes As List(Of GenericListItem)
        WriteOnly Property VehicleModels As List(Of GenericListItem)
        WriteOnly Property VehicleYears As List(Of GenericListItem)
        ''' <summary>
        ''' These three read-write properties are the only ones a presenter can read back from the
        ''' page.
        ''' </summary>
        Property UserID As String
        Property CartID As Integer
        Property UniqueIdentifierID As Integer
    End Interface

End Namespace

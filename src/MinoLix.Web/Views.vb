Imports MinoLix.Web.BusinessObjects

Namespace MinoLix.Web.Views

    ''' <summary>
    ''' Every property is write-only: presenters push results into the view and never read them
    ''' back, so the view must keep what it needs.
    ''' </summary>
    Public Interface IMembershipView
        WriteOnly Property IsExistingUser() As Boolean
        WriteOnly Property LoginResult() As UserLogin
        WriteOnly Property LoginUserInformation() As UserInformation
        WriteOnly Property GetTermsAndConditions() As WebsiteInformation
        WriteOnly Property LoginUserUID() As Integer
    End Interface

    Public Interface IStep3View
        Inherits IMembershipView
        WriteOnly Property SaveCartID() As Integer
        WriteOnly Property SavedData() As Step3Values
        WriteOnly Property SubmissionResult() As SubmissionInformation
        ''' <summary>
        ''' This is the only member that presenters can read as well as set.
        ''' </summary>
        Property SoccerLeagueDetails() As SoccerLeague
    End Interface

End Namespace

Namespace MinoLix.Web.Views

    ''' <summary>A view that MembershipPresenter hands the signed-in user to.</summary>
    Public Interface IMembershipView
        WriteOnly Property LoginUserInformation As BusinessObjects.UserInformation
        WriteOnly Property LoginResult As BusinessObjects.UserLogin
        WriteOnly Property IsExistingUser As Boolean
    End Interface

    ''' <summary>A view that shows the submission that its IDs select.</summary>
    Public Interface IReceiptView
        WriteOnly Property SubmissionInfo As BusinessObjects.SubmissionInformation
        Property UserID As String
        Property CartID As Integer
        Property SubmissionID As Integer
    End Interface

    ''' <summary>A view that learns whether its ad impression was recorded.</summary>
    Public Interface IReceiptViewImpression
        WriteOnly Property AdImpression As Boolean
    End Interface

End Namespace

Imports MinoLix.Web.BusinessObjects

Namespace MinoLix.Web.Views

    ''' <summary>
    ''' A view that the membership presenter tells about the signed-in user.
    ''' </summary>
    Public Interface IMembershipView
        WriteOnly Property IsExistingUser() As Boolean
        WriteOnly Property LoginResult() As UserLogin
        WriteOnly Property LoginUserInformation() As UserInformation
        Property UserID() As String
    End Interface

    ''' <summary>
    ''' A view that shows the receipt of one submission.
    ''' </summary>
    Public Interface IReceiptView
        WriteOnly Property SubmissionInfo() As SubmissionInformation
        Property CartID() As Integer
        Property SubmissionID() As Integer
    End Interface

End Namespace

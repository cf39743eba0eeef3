Namespace MinoLix.Web.BusinessObjects

    ''' <summary>
    ''' The signed-in user's profile: the cart and submission of the latest claim, kept as text. web.config's
    ''' profile inherits it: Mono's ASP.NET then makes the global ProfileCommon from it, so it can't be global too.
    ''' </summary>
    Public Class ProfileCommon
        Inherits System.Web.Profile.ProfileBase

        Public ReadOnly Property CartID() As String
            Get
                Return CStr(GetPropertyValue("CartID"))
            End Get
        End Property

        Public ReadOnly Property SubmissionID() As String
            Get
                Return CStr(GetPropertyValue("SubmissionID"))
            End Get
        End Property

    End Class

End Namespace

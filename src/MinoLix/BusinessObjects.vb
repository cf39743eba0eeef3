Namespace MinoLix.Web.BusinessObjects

    Public Class UserLogin
        Public Enum Status
            Login
        End Enum

        Public Property LoginName() As String
        Public Property LoginStatus() As Status
    End Class

    Public Class UserInformation
        Public Property UserID() As String
    End Class

    ''' <summary>
    ''' The IDs that name a submission: its cart, its user and its own ID.
    ''' </summary>
    Public Class Step3Values
        Public Property CartID() As Integer
        Public Property UserID() As String
        Public Property SubmissionID() As Integer
        Public Property CreateUser() As String
    End Class

    ''' <summary>
    ''' A rebate submission as the receipt shows it; each property is a column of the Submissions table.
    ''' </summary>
    Public Class SubmissionInformation
        Public Property SubmissionID() As Integer
        Public Property FirstName() As String
        Public Property LastName() As String
        Public Property Address() As String
        Public Property City() As String
        Public Property StProv() As String
        Public Property PostalCode() As String
        Public Property Phone() As String
        Public Property POBox() As String
        Public Property VehicleYear() As String
        Public Property VehicleMake() As String
        Public Property VehicleModel() As String
        Public Property TireModel() As String
        Public Property TireSize() As String
        Public Property DocumentSubmitMethodType() As String
        Public Property ObsaliaPromotionNumber() As String
        Public Property SoccerLeagueName() As String
        Public Property SoccerRebateCode() As String
    End Class

End Namespace

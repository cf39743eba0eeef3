Imports System.Configuration
Imports MinoLix.Web.BusinessObjects
Imports MinoLix.Web.Views

Namespace MinoLix.Web.Presenters

    ''' <summary>
    ''' Tells a membership view whether the signed-in user exists, and who that user is.
    ''' </summary>
    Public Class MembershipPresenter
        Private view As IMembershipView

        Public Sub New(ByVal view As IMembershipView)
            Me.view = view
        End Sub

        Public Sub GetExistingUserInformation(ByVal loginResult As UserLogin)
            Using reader = Database.Read("SELECT UserID FROM Users WHERE LoginName = ?", loginResult.LoginName)
                Dim found = reader.Read()
                Me.view.IsExistingUser = found
                If found Then
                    Me.view.LoginUserInformation = New UserInformation With {.UserID = reader("UserID").ToString()}
                End If
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' Loads a submission for a receipt view.
    ''' </summary>
    Public Class ReceiptPresenter
        Private view As IReceiptView

        Public Sub New(ByVal view As IReceiptView)
            Me.view = view
        End Sub

        ''' <summary>
        ''' Hands the view the submission that the cart, user and submission IDs and the method's name point at.
        ''' </summary>
        Public Sub GetSubmissionData(ByVal values As Step3Values, ByVal method As AppGlobal.SubmissionMethod, ByVal flag As Boolean, ByVal number1 As Integer, ByVal number2 As Integer, ByVal text As String)
            Using reader = Database.Read("SELECT * FROM Submissions WHERE SubmissionID = ? AND CartID = ? AND UserID = ? AND SubmissionMethod = ?",
                                        values.SubmissionID, values.CartID, values.UserID, method.ToString())
                If reader.Read() Then
                    Dim info As New SubmissionInformation()
                    For i = 0 To reader.FieldCount - 1
                        Dim field = GetType(SubmissionInformation).GetProperty(reader.GetName(i))
                        If field IsNot Nothing AndAlso Not reader.IsDBNull(i) Then
                            field.SetValue(info, Convert.ChangeType(reader(i), field.PropertyType))
                        End If
                    Next
                    Me.view.SubmissionInfo = info
                End If
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' The site's database, named by the "Site" connection string and opened through its provider.
    ''' </summary>
    Friend Module Database

        ''' <summary>
        ''' Runs a query whose ? placeholders take the values in order; closing the reader closes the connection.
        ''' </summary>
        Function Read(ByVal sql As String, ByVal ParamArray values() As Object) As DbDataReader
            Dim settings = ConfigurationManager.ConnectionStrings("Site")
            Dim connection = DbProviderFactories.GetFactory(settings.ProviderName).CreateConnection()
            connection.ConnectionString = settings.ConnectionString
            connection.Open()
            Dim command = connection.CreateCommand()
            command.CommandText = sql
            For Each value In values
                Dim parameter = command.CreateParameter()
                parameter.Value = value
                command.Parameters.Add(parameter)
            Next
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

    End Module

End Namespace

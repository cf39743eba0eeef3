Public Class AppGlobal

    ''' <summary>
    ''' How a rebate claim was sent.
    ''' </summary>
    Public Enum SubmissionMethod
        Mail
    End Enum

End Class

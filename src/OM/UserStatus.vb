Namespace OM

    ''' <summary>
    ''' One row of a user's status history, as the presence server records it.
    ''' </summary>
    Public Class UserStatus
        Public Property StatusDate As DateTime
        Public Property Status As String
    End Class

End Namespace

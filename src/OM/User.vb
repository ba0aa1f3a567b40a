Namespace OM

    Public Enum Gender
        Male
        Female
    End Enum

    ''' <summary>
    ''' A user of the site. The password is written by CreateUser and ChangePassword only, and is
    ''' not read back.
    ''' </summary>
    Public Class User
        Public Property UserKey As String
        Public Property UserName As String
        Public Property Password As String
        Public Property Email As String
        Public Property DisplayName As String
        Public Property GroupName As String
        Public Property Gender As Gender
        Public Property Phone As String
        Public Property IsManager As Boolean
    End Class

End Namespace

Namespace OM

    Public Enum FilterGroupType
        Grand
        Deny
        None
    End Enum

    ''' <summary>
    ''' A group of users, with the keys of the groups its filter grants or denies.
    ''' </summary>
    Public Class Group
        Public Property GroupKey As String
        Public Property GroupName As String
        Public Property FilterGroupType As FilterGroupType
        Public Property RestrictionGroupKeys As String()
    End Class

End Namespace

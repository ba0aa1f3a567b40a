Namespace OM

    ''' <summary>
    ''' The site's back end over the SQLite database of the "lspro" connection string. Login and the
    ''' role checks of a token's own user take any token; every other call throws on a token that no
    ''' signed-in user holds.
    ''' </summary>
    Public Class LSPro

        ''' <summary>
        ''' Only these columns are read, and ToUsers maps exactly them, so a User read back never
        ''' carries the password, photo or token, and User.Password stays Nothing.
        ''' </summary>
        Private Const UserSelect As String = "SELECT UserKey, UserName, Email, DisplayName, GroupName, Gender, Phone, IsManager FROM Users"

        ''' <summary>
        ''' Stores a new token with the user and returns it, or Nothing for a wrong name or password.
        ''' </summary>
        Public Shared Function Login(ByVal userName As String, ByVal password As String) As String
            ' Name and password must both match in one row; no match gives an empty collection and
            ' so Nothing, and if several rows match, only the first one's key gets the token.
            Dim rows = Query("SELECT UserKey FROM Users WHERE UserName = @p0 AND Password = @p1", userName, password)
            If rows.Count = 0 Then Return Nothing
            ' The "N" format gives 32 hex digits without hyphens, which is the value kept in the
            ' session and matched by CheckToken.
            Dim token = Guid.NewGuid().ToString("N")
            ' Writing the token over the user's old one means any earlier session of the same user
            ' stops passing CheckToken and the role checks.
            Query("UPDATE Users SET AccessToken = @p0 WHERE UserKey = @p1", token, rows(0)("UserKey"))
            Return token
        End Function

        ''' <summary>
        ''' This role check does not call CheckToken, so a token that no user holds returns False
        ''' instead of throwing; the session checks rely on that.
        ''' </summary>
        Public Shared Function IsAdminUser(ByVal token As String) As Boolean
            Return Query("SELECT 1 FROM Users WHERE AccessToken = @p0 AND IsAdmin = 1", token).Count > 0
        End Function

        Public Shared Function IsManagerUser(ByVal token As String) As Boolean
            Return Query("SELECT 1 FROM Users WHERE AccessToken = @p0 AND IsManager = 1", token).Count > 0
        End Function

        ''' <summary>
        ''' This overload first checks the caller's token, which throws if it is invalid, and only
        ''' then asks whether the user with the given key is an admin.
        ''' </summary>
        Public Shared Function IsAdminUser(ByVal token As String, ByVal userKey As String) As Boolean
            CheckToken(token)
            Return Query("SELECT 1 FROM Users WHERE UserKey = @p0 AND IsAdmin = 1", userKey).Count > 0
        End Function

#Region "Users"

        Public Shared Function GetAllUsers(ByVal token As String) As User()
            CheckToken(token)
            Return ToUsers(Query(UserSelect & " ORDER BY DisplayName"))
        End Function

        ''' <summary>
        ''' Returns Nothing for an empty or unknown key.
        ''' </summary>
        Public Shared Function GetUser(ByVal token As String, ByVal userKey As String) As User
            CheckToken(token)
            ' The key is bound as a parameter, so an unknown key gives no rows and FirstOrDefault
            ' returns Nothing.
            Return ToUsers(Query(UserSelect & " WHERE UserKey = @p0", userKey)).FirstOrDefault()
        End Function

        Public Shared Function CreateUser(ByVal token As String, ByVal userName As String, ByVal password As String, ByVal email As String, ByVal isManager As Boolean, ByVal groupName As String, ByVal displayName As String, ByVal gender As Gender, ByVal phone As String) As User
            CheckToken(token)
            ' The enum and Boolean are stored as numbers: Gender.Male is 0, Female is 1, and a
            ' checked manager box is 1, as the tests read back. rows(0)(0) is the new rowid from
            ' the SELECT, handed to GetUser, so the caller gets the stored row with its key as
            ' text.
            Dim rows = Query("INSERT INTO Users (UserName, Password, Email, IsManager, GroupName, DisplayName, Gender, Phone) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7); SELECT last_insert_rowid()",
                             userName, password, email, isManager, groupName, displayName, gender, phone)
            Return GetUser(token, rows(0)(0))
        End Function

        ''' <summary>
        ''' Saves the profile fields; the password is changed by ChangePassword alone.
        ''' </summary>
        Public Shared Sub UpdateUser(ByVal token As String, ByVal userKey As String, ByVal user As User)
            CheckToken(token)
            ' @p0 is the key and the fields follow in order; user.UserKey and user.Password are
            ' ignored, and an unknown key updates nothing without error.
            Query("UPDATE Users SET UserName = @p1, Email = @p2, IsManager = @p3, GroupName = @p4, DisplayName = @p5, Gender = @p6, Phone = @p7 WHERE UserKey = @p0",
                  userKey, user.UserName, user.Email, user.IsManager, user.GroupName, user.DisplayName, user.Gender, user.Phone)
        End Sub

        Public Shared Sub ChangePassword(ByVal token As String, ByVal userKey As String, ByVal password As String)
            CheckToken(token)
            Query("UPDATE Users SET Password = @p1 WHERE UserKey = @p0", userKey, password)
        End Sub

        Public Shared Sub SetUserPhoto(ByVal token As String, ByVal userKey As String, ByVal photo As Byte())
            CheckToken(token)
            Query("UPDATE Users SET Photo = @p1 WHERE UserKey = @p0", userKey, photo)
        End Sub

        Public Shared Sub DeleteUser(ByVal token As String, ByVal userKey As String)
            CheckToken(token)
            Query("DELETE FROM Users WHERE UserKey = @p0", userKey)
        End Sub

        ''' <summary>
        ''' The user's status rows, newest first.
        ''' </summary>
        Public Shared Function GetUserStatusHistory(ByVal token As String, ByVal userKey As String) As UserStatus()
            CheckToken(token)
            ' Newest first comes from the SQL ORDER BY alone; the status page's day shading
            ' assumes this order.
            Return Query("SELECT StatusDate, Status FROM StatusHistory WHERE UserKey = @p0 ORDER BY StatusDate DESC", userKey).Cast(Of DataRow) _
                .Select(Function(r) New UserStatus With {.StatusDate = r("StatusDate"), .Status = r("Status")}).ToArray()
        End Function

#End Region

#Region "Groups"

        Public Shared Function GetAllGroups(ByVal token As String) As Group()
            CheckToken(token)
            ' SELECT * is read by ToGroups, which needs the GroupKey, GroupName, FilterGroupType
            ' and RestrictionGroupKeys columns.
            Return ToGroups(Query("SELECT * FROM Groups ORDER BY GroupName"))
        End Function

        Public Shared Function GetGroup(ByVal token As String, ByVal groupKey As String) As Group
            CheckToken(token)
            Return ToGroups(Query("SELECT * FROM Groups WHERE GroupKey = @p0", groupKey)).FirstOrDefault()
        End Function

        Public Shared Sub CreateGroup(ByVal token As String, ByVal groupName As String, ByVal filterGroupType As FilterGroupType, ByVal restrictionGroupKeys As String())
            CheckToken(token)
            ' The key list is stored as one comma-joined text, so {"3","5"} becomes "3,5". The
            ' type is stored as its number: Grand 0, Deny 1, None 2.
            Query("INSERT INTO Groups (GroupName, FilterGroupType, RestrictionGroupKeys) VALUES (@p0, @p1, @p2)",
                  groupName, filterGroupType, JoinKeys(restrictionGroupKeys))
        End Sub

        ''' <summary>
        ''' Users keep their group by name, so a renamed group is renamed on its users too.
        ''' </summary>
        Public Shared Sub UpdateGroup(ByVal token As String, ByVal groupKey As String, ByVal groupName As String, ByVal filterGroupType As FilterGroupType, ByVal restrictionGroupKeys As String())
            CheckToken(token)
            ' The Users update must run first, because its subquery reads the group's old name;
            ' after the Groups update it would find the new name and leave the users behind. Both
            ' statements share the same @p0 to @p3.
            Query("UPDATE Users SET GroupName = @p1 WHERE GroupName = (SELECT GroupName FROM Groups WHERE GroupKey = @p0);" &
                  "UPDATE Groups SET GroupName = @p1, FilterGroupType = @p2, RestrictionGroupKeys = @p3 WHERE GroupKey = @p0",
                  groupKey, groupName, filterGroupType, JoinKeys(restrictionGroupKeys))
        End Sub

#End Region

#Region "Helpers"

        Private Shared Sub CheckToken(ByVal token As String)
            ' Any call that reaches this check with a token matching no user's stored token throws
            ' before its own query runs.
            If Query("SELECT 1 FROM Users WHERE AccessToken = @p0", token).Count = 0 Then
                Throw New UnauthorizedAccessException("The access token is not valid.")
            End If
        End Sub

        Private Shared Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As DataRowCollection
            Using connection As New SqliteConnection(WebConfigurationManager.ConnectionStrings("lspro").ConnectionString),
                  command As New SqliteCommand(sql, connection)
                For i As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("@p" & i, values(i))
                Next
                connection.Open()
                Dim table As New DataTable
                ' The rows are copied into an in-memory table, so they outlive the connection.
                ' Statements that return nothing give an empty collection, which callers test
                ' through Count.
                table.Load(command.ExecuteReader())
                Return table.Rows
            End Using
        End Function

        ''' <summary>
        ''' The integer rowid becomes text through ToString; the other columns are assigned
        ''' late-bound, so Gender and IsManager come from their stored numbers.
        ''' </summary>
        Private Shared Function ToUsers(ByVal rows As DataRowCollection) As User()
            Return rows.Cast(Of DataRow).Select(Function(r) New User With {
                .UserKey = r("UserKey").ToString(), .UserName = r("UserName"), .Email = r("Email"), .DisplayName = r("DisplayName"),
                .GroupName = r("GroupName"), .Gender = r("Gender"), .Phone = r("Phone"), .IsManager = r("IsManager")}).ToArray()
        End Function

        Private Shared Function ToGroups(ByVal rows As DataRowCollection) As Group()
            Return rows.Cast(Of DataRow).Select(Function(r) New Group With {
                .GroupKey = r("GroupKey").ToString(), .GroupName = r("GroupName"), .FilterGroupType = r("FilterGroupType"),
                .RestrictionGroupKeys = r("RestrictionGroupKeys").ToString().Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)}).ToArray()
        End Function

        Private Shared Function JoinKeys(ByVal keys As String()) As String
            ' Nothing is stored as an empty string, not NULL, which ToGroups reads back as no
            ' keys.
            Return If(keys Is Nothing, "", String.Join(",", keys))
        End Function

#End Region

    End Class

End Namespace

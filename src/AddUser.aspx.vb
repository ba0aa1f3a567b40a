Imports System.IO
Imports System.Web
Imports System.Web.UI.WebControls

''' <summary>
''' Serves the add/edit dialog for a user account. It fills the group dropdown and, when a "userkey"
''' is given, the user's fields, then on a posted "save" action creates or updates the user.
''' SaveUser rejects non-image uploads before touching any data. It then saves the user record and,
''' when a photo is present, writes it to a temporary file, reads it back as bytes, stores it and
''' deletes the file. The admin/manager checkbox state set in LoadUser decides the manager flag sent
''' by SaveUser.
''' </summary>
Public Class AddUser
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Set only when an existing user is loaded on the first request.
    ''' </summary>
    Protected Gender As OM.Gender

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ValidateSession()

        If Not Page.IsPostBack Then
            ' The group list must be bound before LoadUser sets ddlGroup.SelectedValue to the
            ' user's group name.
            LoadGroup()
            LoadUser()
        End If
        If formaction.Value = "save" Then
            SaveUser()
        End If
        ' Reset so that a later postback does not save again unless the client sets "save" anew.
        formaction.Value = ""

    End Sub

    Private Sub LoadUser()
        Dim usr As OM.User = Nothing
        Dim userkey = Request("userkey")
        ' Defaults for a new user: the password box is editable and the password edit links are
        ' hidden.
        txtPassword.Enabled = True
        lnkEdit.Visible = False
        lnkPasswCancel.Visible = False
        rdoMale.Checked = False
        rdoFemale.Checked = False

        If Not String.IsNullOrEmpty(userkey) Then
            usr = OM.LSPro.GetUser(AccessToken, userkey)
            ' For an existing user the password box is locked until the client chooses to edit it.
            txtPassword.Enabled = False
            lnkEdit.Visible = True
            lnkPasswCancel.Visible = True
        End If

        ' If GetUser returns Nothing, the form stays blank as for a new user.
        If usr IsNot Nothing Then
            txtDisplayName.Text = usr.DisplayName
            txtEmail.Text = usr.Email
            ddlGroup.SelectedValue = usr.GroupName
            txtUserName.Text = usr.UserName
            txtPassword.Text = usr.Password
            txtPhone.Text = usr.Phone
            Me.Gender = usr.Gender
            If usr.Gender = OM.Gender.Female Then
                rdoFemale.Checked = True
            Else
                rdoMale.Checked = True
            End If
            If usr.IsManager Then
                chkRole.Text = "Manager"
                chkRole.Checked = True
            Else
                chkRole.Checked = False
            End If
            If OM.LSPro.IsAdminUser(AccessToken, usr.UserKey) Then
                chkRole.Text = "Administrator"
                chkRole.Checked = True
                ' An administrator's checkbox is disabled, and SaveUser reads a disabled checkbox
                ' as manager access granted.
                chkRole.Enabled = False
            End If
        End If
    End Sub

    Private Sub LoadGroup()
        ddlGroup.DataSource = OM.LSPro.GetAllGroups(AccessToken)
        ddlGroup.DataTextField = "GroupName"
        ' Both text and value are the group name, so users are matched to groups by name. The
        ' inserted placeholder has an empty value.
        ddlGroup.DataValueField = "GroupName"
        ddlGroup.DataBind()
        ddlGroup.Items.Insert(0, New ListItem("-- Select One --", ""))
    End Sub

    Private Sub SaveUser()
        If flePhoto.HasFile Then
            ' The comparison is case-insensitive: "Photo.PNG" gives ".png" and is accepted, while
            ' ".tiff" stops the save with nothing changed.
            Select Case Path.GetExtension(flePhoto.FileName).ToLower
                Case ".jpg", ".jpeg", ".png", ".gif", ".bmp"
                Case Else
                    lblError.Text = "Invalid File!"
                    Exit Sub
            End Select
        End If

        Dim userkey = Request("userkey")

        Try
            ' A user that GetUser cannot find is created instead of updated.
            Dim usr = OM.LSPro.GetUser(AccessToken, userkey)
            Dim genderinfo As OM.Gender = IIf(rdoFemale.Checked, OM.Gender.Female, OM.Gender.Male)
            ' True whenever the checkbox is disabled, which is the administrator case.
            Dim ismanageraccess As Boolean = IIf(chkRole.Enabled, chkRole.Checked, True)

            If usr Is Nothing Then
                usr = OM.LSPro.CreateUser(AccessToken, txtUserName.Text, txtPassword.Text, txtEmail.Text, ismanageraccess, ddlGroup.SelectedValue, txtDisplayName.Text, genderinfo, txtPhone.Text)
            Else
                usr.DisplayName = txtDisplayName.Text
                usr.Email = txtEmail.Text
                usr.Gender = genderinfo
                usr.GroupName = ddlGroup.SelectedValue
                usr.UserName = txtUserName.Text
                usr.Password = txtPassword.Text
                usr.Phone = txtPhone.Text
                usr.IsManager = ismanageraccess
                usr.UserKey = userkey
                OM.LSPro.UpdateUser(AccessToken, userkey, usr)

                ' The password is changed by a separate call only when the hidden field posts
                ' "true".
                If hdneditpassw.Value.ToLower = "true" Then
                    OM.LSPro.ChangePassword(AccessToken, userkey, txtPassword.Text)
                End If
            End If

            If flePhoto.HasFile Then
                'Save as temp file
                Dim savePath = Path.Combine(HttpContext.Current.Server.MapPath("."), "Files\Temp")
                lblError.Text = savePath
                If Not Directory.Exists(savePath) Then
                    Directory.CreateDirectory(savePath)
                End If
                ' GetFileName drops any client-side folder part, keeping the file directly inside
                ' Files\Temp.
                savePath = Path.Combine(savePath, Path.GetFileName(flePhoto.FileName))
                flePhoto.SaveAs(savePath)

                Try
                    'convert to bytes
                    Dim photo() As Byte = ConvertImageFiletoBytes(savePath)
                    ' If the conversion failed, Nothing is passed as the photo.
                    OM.LSPro.SetUserPhoto(AccessToken, usr.UserKey, photo)
                Finally
                    'delete file after uploaded to database, or when that failed
                    File.Delete(savePath)
                End Try
            End If

            ' Registered only after the user and photo steps have all finished without an
            ' exception.
            ClientScript.RegisterStartupScript(Me.GetType(), "closewindow", "<script>window.parent.CloseModel()</script>")

        Catch ex As Exception
            ' Any failure in creating, updating or uploading shows its message and leaves the
            ' dialog open.
            lblError.Text = ex.Message
        End Try
    End Sub

    Private Function ConvertImageFiletoBytes(ByVal ImageFilePath As String) As Byte()
        Dim _tempByte() As Byte = Nothing

        Try
            Dim _fileInfo As System.IO.FileInfo = New System.IO.FileInfo(ImageFilePath)
            Dim _NumBytes As Long = _fileInfo.Length
            Dim _FStream As System.IO.FileStream = New System.IO.FileStream(ImageFilePath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim _BinaryReader As System.IO.BinaryReader = New System.IO.BinaryReader(_FStream)
            ' Reads the whole file in one call. A length above Int32.MaxValue makes
            ' Convert.ToInt32 throw, and the catch turns that into a Nothing return.
            _tempByte = _BinaryReader.ReadBytes(Convert.ToInt32(_NumBytes))

            _FStream.Close()
            _FStream.Dispose()
            _BinaryReader.Close()

            Return _tempByte

        Catch ex As Exception
            ' Every read error gives Nothing instead of an exception, so callers must allow for a
            ' missing result.
            Return Nothing
        End Try

    End Function

    Public Sub ValidateSession()
        Dim ret As Boolean = False
        ' An admin or a manager token passes. A missing token or any other user gets a script
        ' sending the parent frame to Default.aspx.
        If Not String.IsNullOrEmpty(AccessToken) Then
            ret = OM.LSPro.IsAdminUser(AccessToken)
            If Not ret Then
                ret = OM.LSPro.IsManagerUser(AccessToken)
            End If
        End If
        If Not ret Then 'redirect if failed
            Dim sb As New Text.StringBuilder
            sb.AppendLine("<script>")
            sb.AppendLine("window.parent.document.location.href='Default.aspx';")
            sb.AppendLine("</script>")
            HttpContext.Current.Response.Write(sb.ToString)
            ' Ends the response, so Page_Load does no further work for a rejected session.
            HttpContext.Current.Response.End()
        End If

    End Sub


    Public Function AccessToken() As String
        ' Nothing when the session holds no token.
        Return HttpContext.Current.Session("AccessToken")
    End Function

End Class

' Provides a dialog for adding or editing a user account. The caller sets EditMode and User_ID,
' then shows the form. On Load in edit mode with a positive ID, the matching Erp_Users row is read
' and pushed into the text boxes through the property setters. OK validates the username and
' passwords and only then returns DialogResult.OK, after which the caller reads Username,
' FullName, Password and Description back through the getters. Setting EditMode also changes the
' title and locks or unlocks the username box, so it is set before the form is shown.
Namespace Dialogs
Friend Class UserEditForm
    ' temp var for custom Properties 
    Private mEditMode As Boolean = False
    ''' <summary>
    ''' -1 means no user is chosen; loadData and the Load handler treat any value of 0 or less as
    ''' nothing to load.
    ''' </summary>
    Private mUser_ID As Integer = -1


    Public Property EditMode() As Boolean
        Get
            Return mEditMode
        End Get
        Set(value As Boolean)
            mEditMode = value
            ' In edit mode the username is shown but cannot be typed over; only the add form lets
            ' it be entered.
            If mEditMode Then
                Me.Text = "Sửa tài khoản"
                Me.txt_Username.Enabled = False
            Else
                Me.Text = "Thêm tài khoản mới"
                Me.txt_Username.Enabled = True
            End If

        End Set
    End Property


    Public Property User_ID() As Integer
        Get
            Return mUser_ID
        End Get
        Set(value As Integer)
            mUser_ID = value
        End Set
    End Property

    ''' <summary>
    ''' Username
    ''' </summary>
    Public Property Username As String
        Get
            ' The getter trims and lowercases, so " Admin " comes back as "admin", which is the
            ' value isUserName checks on OK.
            Return txt_Username.Text.Trim.ToLower.Replace("[script]", "")
        End Get
        Set(ByVal value As String)
            txt_Username.Text = value.Trim.ToLower.Replace("[/script]", "")
        End Set
    End Property

    ''' <summary>
    ''' Họ tên
    ''' </summary>
    Public Property FullName As String
        Get
            Return txt_Fullname.Text.Trim.Replace("[script]", "")
        End Get
        Set(ByVal value As String)
            txt_Fullname.Text = value.Trim.Replace("[/script]", "")
        End Set
    End Property

    ''' <summary>
    ''' Mật khẩu nhập mới
    ''' </summary>
    Public Property Password As String
        Get
            Return txt_Password.Text
        End Get
        Set(ByVal value As String)
            txt_Password.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Nhập Lại Mật khẩu
    ''' </summary>
    Public Property RePass As String
        Get
            Return txt_RePassword.Text
        End Get
        Set(ByVal value As String)
            txt_RePassword.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Ghi chú
    ''' </summary>
    Public Property Description As String
        Get
            Return txt_GhiChu.Text.Replace("[script]", "")
        End Get
        Set(ByVal value As String)
            txt_GhiChu.Text = value.Replace("[/script]", "")
        End Set
    End Property


    ''' <summary>
    ''' Accepts only strings of 3 or more characters that are each a lowercase ASCII letter, digit
    ''' or underscore; "ab_1" passes, "ab" fails on length, and "a-b" fails on the '-'.
    ''' </summary>
    Private Function isUserName(ByVal str As String) As Boolean
        ' B1; Kiểm tra các giá trị đặc biệt 
        If str Is Nothing Then Return False
        If str = "" Then Return False
        If str.Length < 3 Then Return False
        If str.Contains("[script]") Then Return False

        ' kt all a->z, 0->9 
        Dim firstLetter As Integer = 97 ' a
        Dim lastLetter As Integer = 122 ' z
        Dim firstDigit As Integer = 48 ' 0
        Dim lastDigit As Integer = 57 ' 9

        Dim d As Integer
        For d = 0 To str.Length - 1
            ' kiểm tra xem ký tự là chữ cái hoặc số
            Dim isAlpha As Boolean = False
            ' The character's code is compared against ASCII ranges, 97-122 for a-z and 48-57 for
            ' 0-9, so uppercase or accented letters fall outside both.
            Dim KiTu As Integer = Convert.ToInt32(str(d)) ' thu chuyển thành integer
            If KiTu >= firstLetter And KiTu <= lastLetter Then ' a->z
                isAlpha = True
            ElseIf KiTu >= firstDigit And KiTu <= lastDigit Then  ' 0->9
                isAlpha = True
            ElseIf str(d) = "_" Then  ' _
                isAlpha = True
            End If

            ' kiem tra ket qua 
            If Not isAlpha Then
                Return False
            End If

        Next

        Return True
    End Function


    Private Function loadData() As Boolean

        Try
            ' With no valid ID there is no row to fetch, so the boxes are left as they are.
            If User_ID <= 0 Then Return False

            ' The query is parameterized by ID, and only the first returned row is used.
            Dim row() As DataRow = App.Core.AppUtilities.Database.GetDataRows("SELECT * FROM Erp_Users WHERE ID = ?", User_ID)
            If row Is Nothing Then Return False
            If row.Length > 0 Then
                With row(0)
                    Me.Username = MiraLio.Converts.ToStr(.Item("Username"), "")
                    Me.FullName = MiraLio.Converts.ToStr(.Item("FullName"), "")
                    Me.Description = MiraLio.Converts.ToStr(.Item("Description"), "")
                End With
                ' The current-password box is left empty after loading, so no earlier value stays
                ' in it.
                txt_CurPassword.Text = ""
            End If

            System.GC.SuppressFinalize(row)
            loadData = True
        Catch ex As Exception
            t.ErrorLogger.ShowError(ex, "Users->loadData()")
            Return False
        End Try

    End Function

    Private Sub UserEditForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Only edit mode loads existing data; in add mode the form opens with blank fields.
            If EditMode Then
                If User_ID > 0 Then
                    loadData()
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmd_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_OK.Click
        Try
            ' kiểm tra username
            If Not isUserName(Username) Then
                MsgBox("Tên đăng nhập chỉ chứa các ký tự (a->z) và (0->9)", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            If EditMode Then
                ' In edit mode a new password is optional. Leaving both boxes empty skips these
                ' checks, but typing in either box requires both to have at least 6 characters and
                ' to match.
                If Password <> "" Or RePass <> "" Then
                    ' Nếu có nhập thì kiểm tra password 
                    If Password.Length < 6 Or RePass.Length < 6 Then
                        MsgBox("Mật khẩu mới tối thiểu phải có 6 ký tự", MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    ' kiểm tra ký tự khớp nhau hay không
                    If Password <> RePass Then
                        MsgBox("Nhập lại mật khẩu mới bị sai, hãy nhập lại!", MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If
                End If
            Else

                ' In add mode a password must be entered and must match the re-entered value.
                If Password = "" Then
                    MsgBox("Mật khẩu mới chưa được nhập, phải có tối thiếu 6 ký tự", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If


                If Password <> RePass Then
                    MsgBox("Nhập lại mật khẩu mới bị sai, hãy nhập lại!", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            End If

            ' Setting DialogResult closes the modal form with OK. Each earlier Exit Sub leaves the
            ' form open so the user can correct the input.
            Me.DialogResult = DialogResult.OK

        Catch ex As Exception
            t.ErrorLogger.ShowError(ex, "Users->cmd_OK_Click()")
        End Try

    End Sub

    Private Sub txt_Username_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Username.TextChanged

    End Sub

    Private Sub cmd_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Cancel.Click
        ' Closes the form with Cancel, which tells the caller to ignore the entered values.
        DialogResult = DialogResult.Cancel
    End Sub
End Class
End Namespace

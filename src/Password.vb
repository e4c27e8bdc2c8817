' Lets the user change their account password from two text boxes. The button handler validates
' the entries. It then posts the account ID, the decrypted current password and the new password
' to the configured API with action 2. On result 1 it stores the encrypted new password under the
' ACode registry value and shows the main form. Registry, encryption, API and error handling all
' go through the form's own Main instance.
Imports System.Text.RegularExpressions
Imports System.Web.Script.Serialization

Public Class Password
    ''' <summary>
    ''' Created with this form, this is the Main instance that every helper call uses and that is
    ''' shown when the form closes.
    ''' </summary>
    Dim frmMain As New Main()

    Private Function ValidatePassword(ByVal strNewPassword As String, ByVal strConfirmPassword As String) As Boolean
        Try
            ' Because \S already covers \w and \d, any string of one or more non-whitespace
            ' characters matches: "a1!" passes, while "" and "ab c" fail.
            Dim passwordRegex As New Regex("^[\w\d\S]{1,}$")
            ' 新しいパスワードの検証
            If Not passwordRegex.IsMatch(strNewPassword) Then
                Return False
            End If
            ' 新しいパスワードと新しいパスワード（確認）の一致チェック
            If strNewPassword <> strConfirmPassword Then
                Return False
            End If

            ' If the regex throws, the Catch reports the error and the function falls through to
            ' its default False.
            Return True
        Catch ex As Exception
            'ErrorCatcher
            frmMain.ErrorCatcher(ex.ToString())
        End Try
    End Function

    Private Function IsValidPassword(ByVal strPassword As String) As Boolean
        ' Both lookaheads must hold, so the string needs at least one ASCII letter and one digit;
        ' with the length check, "abc1" passes and "abcd" fails.
        Dim passwordPattern As String = "^(?=.*[a-zA-Z])(?=.*\d).+$"
        Dim passwordRegex As New Regex(passwordPattern)

        Return passwordRegex.IsMatch(strPassword) AndAlso strPassword.Length >= 4
    End Function
    Private Sub btnChangePassword_Click(sender As Object, e As EventArgs) Handles btnChangePassword.Click
        Try
            ' テキストボックスから新しいパスワードを取得
            Dim strNewPassword As String = txtNewPassword.Text
            Dim strConfirmPassword As String = txtConfirmPassword.Text

            ' パスワードの検証
            If Not ValidatePassword(strNewPassword, strConfirmPassword) Then
                ' エラーメッセージをメッセージボックスで表示
                Dim strMsg As String
                strMsg = "
    新しいパスワードと新しいパスワード（確認）が
    一致しません。正しく入力してください。
    "
                ' The same text in both boxes means the format check failed, not the match.
                If strNewPassword = strConfirmPassword Then
                    strMsg = "
    新しいパスワードは空白を含めずに
    1文字以上で入力してください。
    "
                End If
                MessageBox.Show(strMsg, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' The API authenticates the change with the current password stored under ACode, so
            ' that value must match the server's record.
            Dim account As String = frmMain.ReadReg("ID") ' ユーザーのアカウント情報を取得する処理
            ' 現在のパスワードを変数に格納
            Dim currentPassword As String = frmMain.Decrypt(frmMain.ReadReg("ACode"))

            ' 新しいパスワードを変数に格納
            Dim newPassword As String = txtNewPassword.Text

            ' APIのリクエストボディを作成
            Dim requestBody As String = New JavaScriptSerializer().Serialize(New Dictionary(Of String, Object) From {{"account", account}, {"password", currentPassword}, {"action", 2}, {"newpassword", newPassword}})

            ' APIのURL
            Dim apiUrl As String = ConfigurationManager.AppSettings("ApiUrl")

            ' APIを呼び出してログインを試みる
            Dim apiResponse As String = frmMain.CallAPIMethod(apiUrl, "POST", requestBody, "application/json")
            If apiResponse Is Nothing Then Exit Sub ' CallAPIMethod has shown its error already

            Dim serializer As New JavaScriptSerializer()
            Dim result As Main.AccountInfo = serializer.Deserialize(Of Main.AccountInfo)(apiResponse)

            Dim resultValue As String = result.result ' APIのレスポンスから認証結果を取得する処理
            ' CInt throws on a non-numeric result, which lands in the Catch below; only 1 counts
            ' as success.
            If CInt(resultValue) = "1" Then
                'パスワード変更成功
                Dim strEPass As String = frmMain.Encrypt(newPassword)
                'レジストリ書込み
                frmMain.WriteReg("ACode", strEPass)
                ' パスワードの変更に成功した場合の処理
                MessageBox.Show("パスワードが正常に変更されました。", "成功", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' メインフォームを表示
                frmMain.txtPassword.Text = newPassword
                ' Main is shown here before closing; Password_Closed shows it again, which changes
                ' nothing.
                frmMain.Show()
                frmMain.Refresh()
                frmMain.Update()
                Me.Close()
            Else
                ' パスワードの変更に失敗した場合の処理
                frmMain.ErrorCatcher("パスワードの変更に失敗しました。")
            End If
        Catch ex As Exception
            'ErrorCatcher
            frmMain.ErrorCatcher(ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Any close, including the window's close button without a change, returns to the main form.
    ''' </summary>
    Private Sub Password_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        frmMain.Show()
    End Sub
End Class

Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Web.Script.Serialization

''' <summary>
''' Windows Forms login window that signs an account in or out against a JSON web API, keeps the
''' signed-in state in the current user's registry, and starts an external program with the
''' account's option and expiry. Login and logout post the ID, password and an action flag through
''' CallAPIMethod and read the reply into AccountInfo. On a successful login the machine name and
''' password are AES-encrypted and stored with the ID, option, limit and program path. On load, the
''' decrypted machine name is compared with the current one to choose which controls to show. Caught
''' exceptions go to ErrorCatcher, which logs them and shows a fixed help dialog.
''' </summary>
Public Class Main

    ''' <summary>
    ''' Target of the API reply. JavaScriptSerializer fills result, support and limit as strings,
    ''' and a member absent from the reply stays Nothing.
    ''' </summary>
    Public Class AccountInfo
        Public Property result() As String
        Public Property support() As String
        Public Property limit() As String
    End Class

    ''' <summary>
    ''' Key and IV for Encrypt and Decrypt must each encode to exactly 16 UTF-8 bytes to fit the
    ''' 128-bit settings, or the assignment throws and the caller gets Nothing.
    ''' </summary>
    Private Const AesIV As String = "YOUR_AES_IV_16CH"
    Private Const AesKey As String = "YOUR_AES_KEY_16C"

    ''' <summary>
    ''' Encodes the text as UTF-16, encrypts it with AES-128 in CBC mode with PKCS7 padding, and
    ''' returns Base64. Because the IV and key are constants, Decrypt can reverse the result on any
    ''' run. On an exception it reports through ErrorCatcher and returns Nothing.
    ''' </summary>
    Function Encrypt(ByVal text As String) As String
        Try
            'AesCryptoServiceProviderオブジェクトを作成
            Dim aes As New AesCryptoServiceProvider()

            'ブロックサイズ（bit）
            aes.BlockSize = 128
            'キーのサイズ（bit）
            aes.KeySize = 128
            '初期化ベクトル
            aes.IV = Encoding.UTF8.GetBytes(AesIV)
            '共有キー
            aes.Key = Encoding.UTF8.GetBytes(AesKey)
            '暗号化モード
            aes.Mode = CipherMode.CBC
            '詰め物モード
            aes.Padding = PaddingMode.PKCS7

            '文字列をバイト型配列に変換
            Dim strBytes As Byte() = Encoding.Unicode.GetBytes(text)

            '対称暗号化オブジェクトの作成
            Using encryptor As ICryptoTransform = aes.CreateEncryptor()
                '暗号化されたデータを取得
                Dim encryptBytes As Byte() = encryptor.TransformFinalBlock(strBytes, 0, strBytes.Length)
                ' A 10-character input is 20 UTF-16 bytes, padded to 32, so the result is 44
                ' Base64 characters.
                Return Convert.ToBase64String(encryptBytes)
            End Using
        Catch ex As Exception
            ErrorCatcher(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Inverse of Encrypt with identical settings. It must decode the plaintext as UTF-16 to match
    ''' Encrypt's encoding.
    ''' </summary>
    Function Decrypt(ByVal text As String) As String
        ' Null or empty input yields an empty string without touching AES. This covers a registry
        ' value that was never written or was blanked at logout.
        If String.IsNullOrEmpty(text) Then
            Return ""
        End If
        Try
            'AesCryptoServiceProviderオブジェクトを作成
            Dim aes As New AesCryptoServiceProvider()

            'ブロックサイズ（bit）
            aes.BlockSize = 128
            'キーサイズ（bit）
            aes.KeySize = 128
            '初期化ベクトル
            aes.IV = Encoding.UTF8.GetBytes(AesIV)
            '共有キー
            aes.Key = Encoding.UTF8.GetBytes(AesKey)
            '暗号化モード
            aes.Mode = CipherMode.CBC
            '詰め物モード
            aes.Padding = PaddingMode.PKCS7

            '文字列をバイト型配列に変換
            Dim strBytes As Byte() = Convert.FromBase64String(text)

            '対称暗号化オブジェクトの作成
            Using decryptor As ICryptoTransform = aes.CreateDecryptor()
                '復号化されたデータを取得
                Dim decryptedBytes As Byte() = decryptor.TransformFinalBlock(strBytes,
                                                                             0,
                                                                             strBytes.Length)
                Return Encoding.Unicode.GetString(decryptedBytes)
            End Using
        Catch ex As Exception
            ' Text that is not Base64, or bytes that fail the padding check, land here, and the
            ' caller gets Nothing after the dialog.
            ErrorCatcher(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Sends strBody as UTF-8 to strUrl with the given method and content type, and returns the
    ''' whole response decoded as UTF-8. A network failure or a non-success HTTP status makes
    ''' GetResponse throw, so the method shows the dialog and returns Nothing, which both login
    ''' handlers check.
    ''' </summary>
    Function CallAPIMethod(strUrl As String, strMethod As String, strBody As String, strContentType As String) As String
        Try
            Dim request As HttpWebRequest = WebRequest.Create(strUrl)
            request.Method = strMethod
            request.ContentType = strContentType
            Dim enc As System.Text.Encoding = System.Text.Encoding.UTF8
            Dim bytes As Byte() = enc.GetBytes(strBody)
            ' ContentLength is the byte count, not the character count, and must be set before the
            ' request stream is opened.
            request.ContentLength = bytes.Length
            Dim requestStream As System.IO.Stream = request.GetRequestStream()
            requestStream.Write(bytes, 0, bytes.Length)
            requestStream.Close()
            Dim strResponse As String
            Dim response As HttpWebResponse = request.GetResponse()
            Dim responseStream As System.IO.Stream = response.GetResponseStream()
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(responseStream, enc)
            strResponse = sr.ReadToEnd()
            response.Close()
            Return strResponse
        Catch ex As Exception
            ErrorCatcher(ex.ToString)
        End Try
    End Function


    ''' <summary>
    ''' Opens the keyName subkey under the current user's hive, creating it if absent, and stores
    ''' the value as a string, replacing any earlier value of that name.
    ''' </summary>
    Function WriteReg(ByVal valueName As String, ByVal value As String)
        Const keyName As String = "Software\FairCam_Auth"
        '指定したサブキーを開いて書き込む
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(keyName)
            'キーを開くのに成功した時だけ書き込む
            If key IsNot Nothing Then
                key.SetValue(valueName, value, RegistryValueKind.String)
            End If
        End Using
    End Function

    ''' <summary>
    ''' Reads from the same subkey. It returns an empty string when the subkey does not exist,
    ''' Nothing when the subkey exists but the value does not, and otherwise the value as text.
    ''' </summary>
    Function ReadReg(ByVal valueName As String)
        Const keyName As String = "Software\FairCam_Auth"
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(keyName)
            If key IsNot Nothing Then
                Dim valueObj As Object = key.GetValue(valueName)
                If valueObj IsNot Nothing Then
                    Return valueObj.ToString()
                End If
            Else
                Return ""
            End If
        End Using
    End Function

    Public strPCName As String

    ''' <summary>
    ''' Writes the exception text and the failing method to the console, then shows a fixed
    ''' login-help text instead, so the dialog never shows exception details.
    ''' </summary>
    Sub ErrorCatcher(ByVal strErrMsg As String)
        Dim trace As New System.Diagnostics.StackTrace()
        ' Frame 1 is the method that called ErrorCatcher, which is the one whose Catch block
        ' fired.
        Dim strMethod As String = trace.GetFrame(1).GetMethod().Name
        Console.WriteLine("Error Method : " & strMethod & vbCrLf & strErrMsg)
        strErrMsg = vbCrLf & "    ログインもしくはログアウトをすることが出来ませんでした。" & vbCrLf & "    以下の内容をご確認ください。" & vbCrLf & vbCrLf & "    ①インターネットに接続されていることをご確認ください。" & vbCrLf & "    ②ログインIDまたはパスワードが間違っています。" & vbCrLf & "    正しく入力してください。※大文字と小文字は区別されます。" & vbCrLf & "    ③他のPCでログインしている可能性があります。" & vbCrLf & "    ログアウトしてからお試しください。" & vbCrLf & "    "
        MessageBox.Show(strErrMsg, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub


    ''' <summary>
    ''' Chooses between the logged-in and logged-out layouts from the registry state saved by
    ''' btnLogin_Click.
    ''' </summary>
    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim strProcessName As String = System.Diagnostics.Process.GetCurrentProcess().ProcessName
            ' The count includes this process, so a count above one means another instance with
            ' the same process name is running, and this one closes before reading the registry.
            If System.Diagnostics.Process.GetProcessesByName(strProcessName).Length > 1 Then
                MessageBox.Show("多重起動はできません。")
                Me.Close()
                Exit Sub
            End If
            ' Code holds the encrypted machine name written at login and blanked at logout. Only a
            ' PC that logged in and has not logged out restores the logged-in view, because a
            ' blank or missing value decrypts to empty and never matches.
            If System.Environment.MachineName = Decrypt(ReadReg("Code")) Then
                txtID.Text = ReadReg("ID")
                txtID.Enabled = False
                txtPassword.Text = Decrypt(ReadReg("ACode"))
                txtPassword.Enabled = False
                btnLogin.Visible = False
                btnLogout.Visible = True
                btnFAirCam.Enabled = True
                btnChangePassowrd.Visible = True
                Dim st As String = ReadReg("Limit")
                ' CDbl throws on an empty or non-numeric Limit, and the Catch turns that into the
                ' error dialog.
                Dim db As Double = CDbl(st)
                Dim dt As Date = DateSerial(1900, 1, 1)
                ' Limit is a day count: the shown date is 1 January 1900 plus the count minus 2,
                ' so a Limit of 10 lands 8 days after that base.
                Dim LimitDt As Date = DateAdd("d", db - 2, dt)
                Dim LimitStr As String = Format(LimitDt, "yyyy年MM月dd日")
                lblLimit.Text = LimitStr
                btnFAirCam.Visible = True
                btnPasswordShow.Visible = False
            Else
                ' The ID and saved password are still prefilled after logout, because logout
                ' blanks only Code and Support.
                txtID.Text = ReadReg("ID")
                txtID.Enabled = True
                txtPassword.Text = Decrypt(ReadReg("ACode"))
                txtPassword.Enabled = True
                btnLogin.Visible = True
                btnLogout.Visible = False
                btnFAirCam.Enabled = False
                ' Full-width spaces blank the expiry label.
                lblLimit.Text = "　　　　　　　　　　"
                btnChangePassowrd.Visible = False
                btnFAirCam.Visible = False
                btnPasswordShow.Visible = True
            End If
        Catch ex As Exception
            ErrorCatcher(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Posts the ID and password with action 0. A result of "0" only shows a password error, while
    ''' any other result returns the form to the logged-out layout.
    ''' </summary>
    Private Sub btnLogout_Click(sender As Object, e As EventArgs) Handles btnLogout.Click
        Try
            Dim stAccount As String = txtID.Text
            Dim stPassword As String = txtPassword.Text
            Dim stParam As String = New JavaScriptSerializer().Serialize(New Dictionary(Of String, Object) From {{"account", stAccount}, {"password", stPassword}, {"action", 0}})
            Dim stUrl As String = ConfigurationManager.AppSettings("ApiUrl")
            Dim strRes As String = CallAPIMethod(stUrl, "POST", stParam, "application/json")
            If strRes Is Nothing Then Exit Sub ' CallAPIMethod has shown its error already
            Dim serial As New JavaScriptSerializer
            Dim ac As AccountInfo = serial.Deserialize(Of AccountInfo)(strRes)
            Dim strOption As String = ac.result
            ' The launch button is disabled before the result is checked, so it stays disabled
            ' even when the logout is refused.
            btnFAirCam.Enabled = False
            If Not strOption = "0" Then
                txtID.Enabled = True
                txtPassword.Enabled = True
                btnLogin.Visible = True
                btnLogout.Visible = False
                ' Blanking Code makes the next Main_Load fail the machine-name match and open
                ' logged out.
                WriteReg("Code", "")
                WriteReg("Support", "")
                lblLimit.Text = "　　　　　　　　　　"
                btnChangePassowrd.Visible = False
                btnFAirCam.Visible = False
                btnPasswordShow.Visible = True
            Else
                MessageBox.Show("入力されたパスワードが正しくありません。", "ログインエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            ErrorCatcher(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Posts action 1. A result other than "0" switches to the logged-in layout and stores what
    ''' Main_Load and btnFAirCam_Click read later.
    ''' </summary>
    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        Try
            Dim stAccount As String = txtID.Text
            Dim stPassword As String = txtPassword.Text
            Dim stParam As String = New JavaScriptSerializer().Serialize(New Dictionary(Of String, Object) From {{"account", stAccount}, {"password", stPassword}, {"action", 1}})
            Dim stUrl As String = ConfigurationManager.AppSettings("ApiUrl")
            Dim strRes As String = CallAPIMethod(stUrl, "POST", stParam, "application/json")
            If strRes Is Nothing Then Exit Sub ' CallAPIMethod has shown its error already
            Dim serial As New JavaScriptSerializer
            Dim ac As AccountInfo = serial.Deserialize(Of AccountInfo)(strRes)
            Dim strOption As String = ac.result
            Dim strSupport As String = ac.support
            Dim strLimit As String = ac.limit
            If Not strOption = "0" Then
                txtID.Enabled = False
                txtPassword.Enabled = False
                btnLogin.Visible = False
                btnLogout.Visible = True
                btnFAirCam.Enabled = True
                btnChangePassowrd.Visible = True
                btnFAirCam.Visible = True
                btnPasswordShow.Visible = False
                ' Same day-count conversion as Main_Load. A non-numeric limit throws here, after
                ' the controls have switched but before anything is written to the registry.
                Dim db As Double = CDbl(strLimit)
                Dim dt As Date = DateSerial(1900, 1, 1)
                Dim LimitDt As Date = DateAdd("d", db - 2, dt)
                Dim LimitStr As String = Format(LimitDt, "yyyy年MM月dd日")
                lblLimit.Text = LimitStr
                btnChangePassowrd.Enabled = True
                ' The password is encrypted from the text box, which is the same value just sent
                ' to the API.
                Dim EncPCName As String = Encrypt(System.Environment.MachineName)
                Dim EncPassword As String = Encrypt(txtPassword.Text)
                ' Code is the value Main_Load decrypts and compares with the machine name.
                WriteReg("Code", EncPCName)
                WriteReg("Support", strSupport)
                WriteReg("Path", "C:\Mirozo_FAirCAM\FPC6.exe")
                WriteReg("ID", stAccount)
                WriteReg("Option", strOption)
                WriteReg("Limit", strLimit)
                WriteReg("ACode", EncPassword)
            Else
                Dim strMsg As String = vbCrLf & "    ログインもしくはログアウトをすることが出来ませんでした。" & vbCrLf & "    以下の内容をご確認ください。" & vbCrLf & vbCrLf & "    ①インターネットに接続されていることをご確認ください。" & vbCrLf & "    ②ログインIDまたはパスワードが間違っています。" & vbCrLf & "    正しく入力してください。※大文字と小文字は区別されます。" & vbCrLf & "    ③他のPCでログインしている可能性があります。" & vbCrLf & "    ログアウトしてからお試しください。" & vbCrLf & "    "
                MessageBox.Show(strMsg, "ログインエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                btnFAirCam.Enabled = False
            End If
        Catch ex As Exception
            ErrorCatcher(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the command line from values stored at login: a fixed leading token, then Option with
    ''' every slash turned into an underscore, then the expiry date as yyyy_MM_dd.
    ''' </summary>
    Private Sub btnFAirCam_Click(sender As Object, e As EventArgs) Handles btnFAirCam.Click
        Try
            ' For example, an Option of a/b is passed as a_b. The arguments are not quoted, so a
            ' space inside Option would split it into separate arguments.
            Dim strCpyOpt As String = Replace(ReadReg("Option"), "/", "_")
            Dim strPath As String = ReadReg("Path")
            Dim st As String = ReadReg("Limit")
            Dim db As Double = CDbl(st)
            Dim dt As Date = DateSerial(1900, 1, 1)
            Dim LimitDt As Date = DateAdd("d", db - 2, dt)
            Dim LimitStr As String = Format(LimitDt, "yyyy_MM_dd")
            Dim psi As New System.Diagnostics.ProcessStartInfo()
            psi.FileName = strPath
            '引数を指定する
            psi.Arguments = "<LAUNCH_KEY> " & strCpyOpt & " " & LimitStr
            '起動する
            System.Diagnostics.Process.Start(psi)
        Catch ex As Exception
            ' A file missing at Path makes Process.Start throw, which reaches this Catch.
            ErrorCatcher(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Hides this window and blocks in ShowDialog until the Password form closes.
    ''' </summary>
    Private Sub btnChangePassowrd_Click(sender As Object, e As EventArgs) Handles btnChangePassowrd.Click
        Me.Hide()
        Dim subForm As New Password
        subForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Application.Exit closes every open form, hidden ones included, so closing this window ends
    ''' the program.
    ''' </summary>
    Private Sub Main_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Application.Exit()
    End Sub

    Private Sub btnPasswordShow_MouseDown(sender As Object, e As MouseEventArgs) Handles btnPasswordShow.MouseDown
        ' Assigning an empty string to the Char property gives the null character, which shows the
        ' password in clear while the button is held.
        txtPassword.PasswordChar = ""
    End Sub

    Private Sub btnPasswordShow_MouseUp(sender As Object, e As MouseEventArgs) Handles btnPasswordShow.MouseUp
        ' Releasing the button restores the mask.
        txtPassword.PasswordChar = "●"
    End Sub

End Class

''' <summary>The login menu without the licence server: its start, a stored login, the CAM program and the rules under them.</summary>
Public Class MainTests
    Inherits FormTests

    <Fact>
    Public Sub StartsLoggedOutWithNoLoginStored()
        ' The FormTests constructor has cleared the key, so no stored login exists when the form
        ' opens.
        Dim form As Main = OpenMain()

        Assert.True(form.txtID.Enabled)
        Assert.True(form.txtPassword.Enabled)
        Assert.True(form.btnLogin.Visible)
        Assert.True(form.btnPasswordShow.Visible)
        Assert.False(form.btnLogout.Visible)
        Assert.False(form.btnFAirCam.Visible)
        Assert.False(form.btnChangePassowrd.Visible)
        ' Full-width spaces are trimmed, so a label holding only that padding counts as empty.
        Assert.Equal("", form.lblLimit.Text.Trim("　"c))
    End Sub

    <Fact>
    Public Sub StartsLoggedInFromAStoredLoginAndStartsTheCamProgram()
        StoreLogin("user1", "pass99", "A/B", "45000")
        Dim arguments As String = "/Mirozo_FAirCAM/arguments.txt"
        ' Deleting the file first means the wait below can only succeed on a file written by this
        ' click.
        File.Delete(arguments)
        Dim form As Main = OpenMain()

        Assert.False(form.txtID.Enabled)
        Assert.Equal("user1", form.txtID.Text)
        Assert.False(form.txtPassword.Enabled)
        Assert.Equal("pass99", form.txtPassword.Text)
        Assert.True(form.btnLogout.Visible)
        Assert.True(form.btnChangePassowrd.Visible)
        Assert.True(form.btnFAirCam.Visible AndAlso form.btnFAirCam.Enabled)
        Assert.Equal("2023年03月15日", form.lblLimit.Text)

        ' The click must open no box. The program starts separately, so the file is polled for up
        ' to ten seconds.
        Assert.Empty(Answering(Sub() form.btnFAirCam.PerformClick()))
        Dim deadline As Date = Date.Now.AddSeconds(10)
        While Not File.Exists(arguments) AndAlso Date.Now < deadline
            Threading.Thread.Sleep(100)
        End While
        ' The stored option "A/B" is expected to arrive as "A_B", with the slash replaced.
        Assert.Equal("<LAUNCH_KEY> A_B 2023_03_15", File.ReadAllText(arguments).Trim())
    End Sub

    <Fact>
    Public Sub ShowsThePasswordOnlyWhileTheButtonIsPressed()
        Dim form As Main = OpenMain()
        form.txtPassword.Text = "pass99"
        ' OnMouseDown and OnMouseUp are protected on Control, so reflection calls them to raise
        ' the button's mouse handlers; PerformClick would not raise them.
        Dim press As MethodInfo = GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim release As MethodInfo = GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim mouse As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)

        press.Invoke(form.btnPasswordShow, {mouse})
        ' A PasswordChar of zero shows the text unmasked.
        Assert.Equal(ChrW(0), form.txtPassword.PasswordChar)
        release.Invoke(form.btnPasswordShow, {mouse})
        Assert.Equal(ChrW(9679), form.txtPassword.PasswordChar)
    End Sub

    <Fact>
    Public Sub EncryptsWhatDecryptGivesBack()
        ' The form is never shown here, so Encrypt and Decrypt need no displayed window.
        Using form As New Main()
            Dim encrypted As String = form.Encrypt("pass99")
            Assert.NotEqual("pass99", encrypted)
            Assert.Equal("pass99", form.Decrypt(encrypted))
            ' The machine name is the value that StoreLogin encrypts into Code.
            Assert.Equal(Environment.MachineName, form.Decrypt(form.Encrypt(Environment.MachineName)))
            Assert.Equal("", form.Decrypt(""))
        End Using
    End Sub

    <Fact>
    Public Sub LoginWithoutTheLicenceServerShowsTheErrorAndStaysLoggedOut()
        Dim form As Main = OpenMain()
        form.txtID.Text = "user1"
        form.txtPassword.Text = "pass99"

        Dim boxes As List(Of String()) = Answering(Sub() form.btnLogin.PerformClick())

        Assert.Equal("エラー", Assert.Single(boxes)(0))
        Assert.True(form.btnLogin.Visible)
        Assert.True(form.txtID.Enabled)
        Assert.Null(StoredValue("Code"))
    End Sub

End Class

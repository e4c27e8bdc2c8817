''' <summary>Login, logout and password change, each refused by the licence server's stand-in.</summary>
Public Class LicenceServerTests
    Inherits FormTests
    Implements IClassFixture(Of LicenceServerStandIn)

    Private ReadOnly server As LicenceServerStandIn

    Public Sub New(ByVal server As LicenceServerStandIn)
        Me.server = server
        ' A new instance of the class is built for each test. Forget moves the start index past
        ' every line printed so far, so Received returns only the bodies this test caused.
        server.Forget()
    End Sub

    <Fact>
    Public Sub LoginIsRefusedAndNothingIsStored()
        Dim form As Main = OpenMain()
        form.txtID.Text = "user1"
        form.txtPassword.Text = "pass99"

        Dim boxes As List(Of String()) = Answering(Sub() form.btnLogin.PerformClick())

        ' Received(1) waits up to five seconds for a body. The array must hold exactly one, so a
        ' second request, or none at all, fails the test.
        Assert.Equal({"{""account"":""user1"",""password"":""pass99"",""action"":1}"}, server.Received(1))
        Assert.Equal("ログインエラー", Assert.Single(boxes)(0))
        Assert.True(form.txtID.Enabled)
        Assert.True(form.txtPassword.Enabled)
        Assert.False(form.btnFAirCam.Enabled)
        Assert.Null(StoredValue("Code"))
        Assert.Null(StoredValue("ACode"))
    End Sub

    <Fact>
    Public Sub LogoutIsRefusedAndTheLoginStays()
        ' With the login stored in advance, the form opens logged in, and logout sends the stored
        ' ID together with the decrypted password.
        StoreLogin("user1", "pass99", "A/B", "45000")
        Dim code As Object = StoredValue("Code")
        Dim form As Main = OpenMain()

        Dim boxes As List(Of String()) = Answering(Sub() form.btnLogout.PerformClick())

        Assert.Equal({"{""account"":""user1"",""password"":""pass99"",""action"":0}"}, server.Received(1))
        Dim box As String() = Assert.Single(boxes)
        Assert.Equal("ログインエラー", box(0))
        Assert.Equal("入力されたパスワードが正しくありません。", box(1))
        Assert.False(form.btnFAirCam.Enabled)
        Assert.True(form.btnLogout.Visible)
        ' The value read before the form opened must survive the refused logout unchanged.
        Assert.Equal(code, StoredValue("Code"))
    End Sub

    <Fact>
    Public Sub PasswordChangeChecksTheConfirmationAndIsRefused()
        StoreLogin("user1", "pass99", "A/B", "45000")
        Dim storedPassword As Object = StoredValue("ACode")
        Dim form As Main = OpenMain()
        ' One pair is used each time the visible dialog is handed over: first a mismatch, then
        ' empty fields, then a matching pair. Once the queue is empty, the next turn closes the
        ' dialog.
        Dim steps As New Queue(Of String())({New String() {"abc123", "abc124"}, New String() {"", ""}, New String() {"abc123", "abc123"}})
        ' Output is captured because the failed change is checked through console text rather than
        ' through the third box.
        Dim console As New StringWriter()
        Dim standardOutput As TextWriter = System.Console.Out
        System.Console.SetOut(console)

        Dim boxes As List(Of String()) = Answering(
            Sub() form.btnChangePassowrd.PerformClick(),
            Sub(dialog)
                If steps.Count = 0 Then
                    dialog.Close()
                    Return
                End If
                Dim entered As String() = steps.Dequeue()
                dialog.txtNewPassword.Text = entered(0)
                dialog.txtConfirmPassword.Text = entered(1)
                dialog.btnChangePassword.PerformClick()
            End Sub)
        System.Console.SetOut(standardOutput)

        ' Only the matching pair reaches the server; the dialog rejects the first two without
        ' sending anything.
        Assert.Equal({"{""account"":""user1"",""password"":""pass99"",""action"":2,""newpassword"":""abc123""}"}, server.Received(1))
        Assert.Equal(3, boxes.Count)
        Assert.All(boxes, Sub(box) Assert.Equal("エラー", box(0)))
        Assert.Contains("一致しません", boxes(0)(1))
        Assert.Contains("空白を含めずに", boxes(1)(1))
        Assert.Contains("パスワードの変更に失敗しました。", console.ToString())
        Assert.Equal(storedPassword, StoredValue("ACode"))
        ' The original form ends hidden while a visible Main is open, so that Main is a different
        ' instance.
        Assert.False(form.Visible)
        Assert.Contains(Application.OpenForms.Cast(Of Form)(), Function(open) TypeOf open Is Main AndAlso open.Visible)
    End Sub

End Class

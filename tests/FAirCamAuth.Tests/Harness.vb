' The forms share the registry, the display and the stand-in's port: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: a clean registry key, a stored login, the login menu as the program opens
''' it, and the message boxes and dialogs that a click opens.
''' </summary>
Public Module Harness

    Public Const KeyName As String = "Software\FairCam_Auth"

    Public Sub ClearRegistry()
        Registry.CurrentUser.DeleteSubKeyTree(KeyName, False)
    End Sub

    Public Function StoredValue(ByVal valueName As String) As Object
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(KeyName)
            Return If(key Is Nothing, Nothing, key.GetValue(valueName))
        End Using
    End Function

    ''' <summary>Stores a login for this PC as btnLogin_Click stores it, beginning behind the licence check.</summary>
    Public Sub StoreLogin(ByVal id As String, ByVal password As String, ByVal licenceOption As String, ByVal limit As String)
        Using program As New Main()
            program.WriteReg("Code", program.Encrypt(Environment.MachineName))
            program.WriteReg("Support", "1")
            program.WriteReg("Path", "C:\Mirozo_FAirCAM\FPC6.exe")
            program.WriteReg("ID", id)
            program.WriteReg("Option", licenceOption)
            program.WriteReg("Limit", limit)
            program.WriteReg("ACode", program.Encrypt(password))
        End Using
    End Sub

    Public Function OpenMain() As Main
        Dim form As New Main()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Hides and disposes every open form, without the Closed handler that ends the application.</summary>
    Public Sub DisposeForms()
        For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
            open.Hide()
            open.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Runs action while a timer answers the modal windows it opens: each message box is recorded as
    ''' {caption, text} and closed, and a shown Password dialog is handed to onDialog, one step at a time.
    ''' </summary>
    Public Function Answering(ByVal action As Action, Optional ByVal onDialog As Action(Of Password) = Nothing) As List(Of String())
        Dim boxes As New List(Of String())
        Dim busy As Boolean = False
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If open.GetType().Name = "MessageBoxForm" Then
                            Dim text As FieldInfo = open.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                            boxes.Add({open.Text, CStr(text.GetValue(open))})
                            open.Close()
                        ElseIf TypeOf open Is Password AndAlso open.Visible AndAlso Not busy AndAlso onDialog IsNot Nothing Then
                            ' Posted, not called: Mono raises no Tick while one runs, and a step may open a box.
                            busy = True
                            Dim dialog As Password = DirectCast(open, Password)
                            dialog.BeginInvoke(Sub()
                                                   onDialog(dialog)
                                                   busy = False
                                               End Sub)
                        End If
                    Next
                End Sub
            timer.Start()
            action()
            timer.Stop()
        End Using
        Return boxes
    End Function

End Module

''' <summary>Each test starts from a clean registry key and leaves no form or key behind.</summary>
Public MustInherit Class FormTests
    Implements IDisposable

    Protected Sub New()
        ClearRegistry()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        DisposeForms()
        ClearRegistry()
    End Sub

End Class

''' <summary>
''' The licence server's stand-in, run as its own process on the port that the tests' ApiUrl setting
''' names; it collects the request bodies that the stand-in prints.
''' </summary>
Public Class LicenceServerStandIn
    Implements IDisposable

    Private ReadOnly lines As New Concurrent.ConcurrentQueue(Of String)
    Private ReadOnly server As Process
    Private first As Integer = 1 ' the stand-in's first line says that it listens

    Public Sub New()
        Dim port As Integer = New Uri(ConfigurationManager.AppSettings("ApiUrl")).Port
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LicenceServer.exe")
        server = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        AddHandler server.OutputDataReceived, Sub(sender, e) If e.Data IsNot Nothing Then lines.Enqueue(e.Data)
        server.BeginOutputReadLine()
        Received(0)
    End Sub

    ''' <summary>Waits up to five seconds for count request bodies and returns all that came since Forget.</summary>
    Public Function Received(ByVal count As Integer) As String()
        Dim deadline As Date = Date.Now.AddSeconds(5)
        While lines.Count < first + count AndAlso Date.Now < deadline
            Threading.Thread.Sleep(50)
        End While
        Return lines.Skip(first).ToArray()
    End Function

    Public Sub Forget()
        first = lines.Count
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
        server.WaitForExit()
    End Sub

End Class

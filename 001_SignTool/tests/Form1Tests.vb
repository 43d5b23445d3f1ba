' Tests for Form1 that drive the real form on STA threads through the Ui helper. One shared work
' folder, built once by MakeWork, holds a seven-byte unsigned package, two RSA keys and a
' self-signed certificate; the signer is the signsis stub under Root()/stubs. Each test fills text
' boxes by control name, clicks buttons, and lets a Ui instance answer the modal dialogs in queued
' order. Signing tests then check the collected message texts and unsign the output with signsis
' -u to prove the original bytes survive.
Imports System.Reflection
Imports SignTool

Public Class Form1Tests
    ''' <summary>
    ''' Shared initializers run in textual order, so Unsigned must stay above Work: MakeWork writes
    ''' these bytes to app.sis.
    ''' </summary>
    Private Shared ReadOnly Unsigned As Byte() = {&H7A, &H1A, &H20, &H10, 1, 2, 3}
    Private Shared ReadOnly Work As String = MakeWork()
    Private Shared ReadOnly Signsis As String = Path.Combine(Ui.Root(), "stubs", "signsis.exe")

    ''' <summary>A folder with an unsigned .sis, a certificate, a plain key and a key whose password
    ''' holds a double quote and ends in a backslash.</summary>
    Private Shared Function MakeWork() As String
        ' A GUID in "N" format gives each test run its own folder, so runs never see each other's
        ' keys or outputs.
        Dim dir = Path.Combine(Path.GetTempPath(), "signtool-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllBytes(Path.Combine(dir, "app.sis"), Unsigned)
        Run(dir, "openssl", "genrsa -out plain.key 2048")
        Run(dir, "openssl", "genrsa -aes256 -passout ""pass:p\""w\\"" -out odd.key 2048")
        ' The certificate is made from plain.key; every test, including the odd.key one, signs
        ' with it.
        Run(dir, "openssl", "req -new -x509 -key plain.key -subj /CN=test -days 1 -out app.cer")
        Return dir
    End Function

    ''' <summary>
    ''' UseShellExecute False runs exe directly, so relative names such as plain.key resolve against
    ''' dir; the exit code is returned for assertions.
    ''' </summary>
    Private Shared Function Run(dir As String, exe As String, args As String) As Integer
        Using p = Process.Start(New ProcessStartInfo(exe, args) With {.WorkingDirectory = dir, .UseShellExecute = False})
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    Private Shared Function W(name As String) As String
        Return Path.Combine(Work, name)
    End Function

    Private Shared Sub Click(f As Form, name As String)
        ' First throws when no control of that type has the name, so a renamed control fails the
        ' test here.
        Ui.Find(Of Button)(f, name).PerformClick()
    End Sub

    Private Shared Sub Fill(f As Form, key As String, output As String)
        Ui.Find(Of TextBox)(f, "TextBox_signsis_exe").Text = Signsis
        Ui.Find(Of TextBox)(f, "TextBox_unsigned").Text = W("app.sis")
        Ui.Find(Of TextBox)(f, "TextBox_cer").Text = W("app.cer")
        Ui.Find(Of TextBox)(f, "TextBox_key").Text = key
        Ui.Find(Of TextBox)(f, "TextBox_save").Text = output
    End Sub

    ''' <summary>The output holds the unsigned file and a signature that signsis -u takes off again.</summary>
    Private Shared Sub AssertSigned(output As String)
        ' The output must be more than 16 bytes longer than the input (7 + 16 = 23, so at least 24
        ' bytes); WaitFor keeps the message loop pumping for up to ten seconds.
        Assert.True(Ui.WaitFor(Function() File.Exists(output) AndAlso New FileInfo(output).Length > Unsigned.Length + 16))
        Threading.Thread.Sleep(300)
        ' Both paths are quoted because the temp folder may contain spaces; exit code 0 and
        ' identical bytes show the signature comes off cleanly.
        Assert.Equal(0, Run(Work, Signsis, "-u """ & output & """ """ & output & ".back"""))
        Assert.Equal(Unsigned, File.ReadAllBytes(output & ".back"))
    End Sub

    <Fact>
    Public Sub TheProgramOpensForm1()
        Ui.Sta(Sub()
                   ' The second argument permits the non-public constructor of the generated
                   ' application class.
                   Dim app = Activator.CreateInstance(GetType(Form1).Assembly.GetType("SignTool.My.MyApplication"), True)
                   Dim shown As String = Nothing
                   Dim t As New Timer() With {.Interval = 200}
                   AddHandler t.Tick, Sub()
                                          For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                              If TypeOf f Is Form1 AndAlso f.Visible Then
                                                  shown = f.Text
                                                  t.Stop()
                                                  f.Close()
                                              End If
                                          Next
                                      End Sub
                   t.Start()
                   app.GetType().GetMethod("Run", {GetType(String())}).Invoke(app, {New String() {}})
                   Assert.Equal("SignTool v0.1 by sample_author", shown)
               End Sub)
    End Sub

    <Fact>
    Public Sub TheDialogsFillThePaths()
        Ui.Sta(Sub()
                   Using f As New Form1()
                       f.Show()
                       Dim dialogs As New Ui()
                       ' Replies are consumed in the order dialogs open, so the five Choose
                       ' answers must match the five clicks one for one.
                       dialogs.Answering(Sub()
                                        Click(f, "Button_signsis_exe")
                                        Click(f, "Button_unsigned")
                                        Click(f, "Button_cer")
                                        Click(f, "Button_key")
                                        Click(f, "Button_save")
                                    End Sub,
                                    Ui.Choose(Signsis), Ui.Choose(W("app.sis")), Ui.Choose(W("app.cer")),
                                    Ui.Choose(W("plain.key")), Ui.Choose(W("chosen.sis")))
                       Assert.Equal(Signsis, Ui.Find(Of TextBox)(f, "TextBox_signsis_exe").Text)
                       Assert.Equal(W("app.sis"), Ui.Find(Of TextBox)(f, "TextBox_unsigned").Text)
                       Assert.Equal(W("app.cer"), Ui.Find(Of TextBox)(f, "TextBox_cer").Text)
                       Assert.Equal(W("plain.key"), Ui.Find(Of TextBox)(f, "TextBox_key").Text)
                       Assert.Equal(W("chosen.sis"), Ui.Find(Of TextBox)(f, "TextBox_save").Text)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ThePasswordTickEnablesThePasswordBox()
        Ui.Sta(Sub()
                   Using f As New Form1()
                       f.Show()
                       Dim box = Ui.Find(Of TextBox)(f, "TextBox_code")
                       Assert.False(box.Enabled)
                       Ui.Find(Of CheckBox)(f, "CheckBox1").Checked = True
                       Assert.True(box.Enabled)
                       Ui.Find(Of CheckBox)(f, "CheckBox1").Checked = False
                       Assert.False(box.Enabled)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub SignChecksThePathsAndThePasswordThenSigns()
        Ui.Sta(Sub()
                   Using f As New Form1()
                       f.Show()
                       Dim dialogs As New Ui()
                       Fill(f, W("plain.key"), W("plain-signed.sis"))
                       ' With the signer path blank, the first click must stop at the first
                       ' message without signing.
                       Ui.Find(Of TextBox)(f, "TextBox_signsis_exe").Text = ""
                       dialogs.Answering(Sub() Click(f, "Button_sign"), dialogs.Reply())
                       Ui.Find(Of TextBox)(f, "TextBox_signsis_exe").Text = Signsis
                       Ui.Find(Of CheckBox)(f, "CheckBox1").Checked = True
                       dialogs.Answering(Sub() Click(f, "Button_sign"), dialogs.Reply())
                       Ui.Find(Of CheckBox)(f, "CheckBox1").Checked = False
                       dialogs.Answering(Sub() Click(f, "Button_sign"), dialogs.Reply())
                       ' Messages accumulate across all three Answering calls on the same Ui
                       ' instance.
                       Assert.Equal({"填写不完整!", "密码未填写!", "sign完成!"}, dialogs.Messages)
                       AssertSigned(W("plain-signed.sis"))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub APasswordWithAQuoteAndATrailingBackslashStillSigns()
        Ui.Sta(Sub()
                   Using f As New Form1()
                       f.Show()
                       Fill(f, W("odd.key"), W("odd-signed.sis"))
                       Ui.Find(Of CheckBox)(f, "CheckBox1").Checked = True
                       ' p"w lacks the trailing backslash, so it is not the key's password and the
                       ' first sign reports failure.
                       Ui.Find(Of TextBox)(f, "TextBox_code").Text = "p""w"
                       Dim dialogs As New Ui()
                       dialogs.Answering(Sub() Click(f, "Button_sign"), dialogs.Reply())
                       Ui.Find(Of TextBox)(f, "TextBox_code").Text = "p""w\"
                       dialogs.Answering(Sub() Click(f, "Button_sign"), dialogs.Reply())
                       Assert.Equal({"sign失败!", "sign完成!"}, dialogs.Messages)
                       AssertSigned(W("odd-signed.sis"))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub TheForumLinkOpensTheBrowser()
        Dim log = W("iexplore.log")
        ' Both variables are set before the form starts, so the launched stub inherits the log
        ' path and finds itself first on PATH (":" is the Unix separator).
        Environment.SetEnvironmentVariable("IEXPLORE_LOG", log)
        Environment.SetEnvironmentVariable("PATH", Path.Combine(Ui.Root(), "stubs") & ":" & Environment.GetEnvironmentVariable("PATH"))
        Ui.Sta(Sub()
                   Using f As New Form1()
                       f.Show()
                       Dim link = Ui.Find(Of LinkLabel)(f, "LinkLabel1")
                       ' Calling the protected OnLinkClicked with the first link raises
                       ' LinkClicked as a real click would.
                       GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).
                           Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
                   End Using
               End Sub)
        ' The stub runs as a separate process, so the log is polled for rather than read at once.
        Assert.True(Ui.WaitFor(Function() File.Exists(log)))
        Assert.Equal("http://www.forum.example", File.ReadAllText(log).Trim())
    End Sub
End Class

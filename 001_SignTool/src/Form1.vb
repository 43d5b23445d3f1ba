' A Windows Forms front end that collects the paths signsis needs and then runs it. The browse
' buttons all share one OpenFileDialog1 (and SaveFileDialog1 for the output) and only copy the
' chosen path into a text box. Signing starts only from the sign button, which checks that the
' five path boxes are filled and, when CheckBox1 is ticked, that a password is given. The process
' is then run to completion and its exit code decides the message shown.
Imports System.Text.RegularExpressions

Public Class Form1

    ''' <summary>
    ''' The dialog is shared, so Title, FileName and Filter are set again on every open; clearing
    ''' FileName keeps a previous pick from showing up as the default.
    ''' </summary>
    Private Sub Button_unsigned_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_unsigned.Click
        OpenFileDialog1.Title = "选择Unsigned文件"
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "Unsigned文件(*.sis)|*.sis"
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TextBox_unsigned.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub Button_cer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_cer.Click
        OpenFileDialog1.Title = "选择证书文件"
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "证书文件(*.cer)|*.cer"
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TextBox_cer.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub Button_key_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_key.Click
        OpenFileDialog1.Title = "选择密匙文件"
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "密匙文件(*.key)|*.key"
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TextBox_key.Text = OpenFileDialog1.FileName
        End If
    End Sub

    ''' <summary>
    ''' Only enables or disables the box; the sign handler reads CheckBox1 itself, so a disabled box
    ''' that still holds text is ignored.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            TextBox_code.Enabled = True
        Else : TextBox_code.Enabled = False
        End If
    End Sub

    Private Sub Button_save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_save.Click
        SaveFileDialog1.Title = "保存文件"
        SaveFileDialog1.FileName = ""
        SaveFileDialog1.Filter = "保存文件(*.sis)|*.sis"
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TextBox_save.Text = SaveFileDialog1.FileName
        End If
    End Sub

    Private Sub Button_sign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_sign.Click

        ' Copied inside the Using block, because the process object is disposed when the block
        ' ends.
        Dim exitCode As Long

        ' The password is not part of this check; it is required only on the CheckBox1 branch
        ' below.
        If Not TextBox_unsigned.Text = "" And Not TextBox_cer.Text = "" And Not TextBox_key.Text = "" And Not TextBox_save.Text = "" And Not TextBox_signsis_exe.Text = "" Then

            If CheckBox1.Checked = True Then

                If Not TextBox_code.Text = "" Then
                    ' Arguments go in this order, each in double quotes: input .sis, output .sis,
                    ' certificate, key, then the escaped password.
                    Using signsis = Process.Start(New ProcessStartInfo(TextBox_signsis_exe.Text, """" & TextBox_unsigned.Text & """ """ & TextBox_save.Text & """ """ & TextBox_cer.Text & """ """ & TextBox_key.Text & """ """ & EscapeArgument(TextBox_code.Text) & """") With {.UseShellExecute = False})
                        ' WaitForExit blocks the UI thread until signsis ends.
                        signsis.WaitForExit() : exitCode = signsis.ExitCode
                    End Using

                    ' signsis has ended: its exit code tells whether signing succeeded.
                    If exitCode = 0 Then : MsgBox("sign完成!") : Else : MsgBox("sign失败!", MsgBoxStyle.Information) : End If
                Else : MsgBox("密码未填写!", MsgBoxStyle.Information) : End If


            Else
                ' Same call as the password branch, but with only the four path arguments.
                Using signsis = Process.Start(New ProcessStartInfo(TextBox_signsis_exe.Text, """" & TextBox_unsigned.Text & """ """ & TextBox_save.Text & """ """ & TextBox_cer.Text & """ """ & TextBox_key.Text & """") With {.UseShellExecute = False})
                    signsis.WaitForExit() : exitCode = signsis.ExitCode
                End Using
                If exitCode = 0 Then : MsgBox("sign完成!") : Else : MsgBox("sign失败!", MsgBoxStyle.Information) : End If
            End If

        Else : MsgBox("填写不完整!", MsgBoxStyle.Information)
        End If
    End Sub

    Private Sub Button_signsis_exe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_signsis_exe.Click
        OpenFileDialog1.Title = "选择signsis.exe文件"
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "signsis.exe 文件|signsis.exe"
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TextBox_signsis_exe.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Process.Start("IEXPLORE.EXE", "http://www.forum.example")
    End Sub

    'Escapes a value for use inside a double-quoted command line argument
    Private Shared Function EscapeArgument(ByVal value As String) As String
        Dim result As String = Regex.Replace(value, "(\\*)""", "$1$1\""")
        ' Trailing backslashes are doubled, so dir\ becomes dir\\ and does not escape the closing
        ' quote that the caller appends.
        Return Regex.Replace(result, "(\\+)$", "$1$1")
    End Function
End Class

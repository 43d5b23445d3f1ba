Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs a test body on its own STA thread and answers, from a WinForms timer, the modal dialogs
''' (message boxes, file dialogs) that the program opens while the body runs.
''' </summary>
Public Class Ui
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly replies As New Queue(Of Action(Of Form))
    Private ReadOnly answered As New List(Of Form)
    Private failure As Exception
    Private WithEvents Timer1 As Windows.Forms.Timer

    Public Shared Sub Sta(body As Action)
        Dim failed As Exception = Nothing
        Dim thread As New Thread(Sub()
                                     Try
                                         body()
                                     Catch ex As Exception
                                         failed = ex
                                     End Try
                                 End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        thread.Join()
        If failed IsNot Nothing Then Throw New Exception(failed.ToString())
    End Sub

    ''' <summary>Runs body; each modal dialog it opens gets the next reply, in order.</summary>
    Public Sub Answering(body As Action, ParamArray answers() As Action(Of Form))
        For Each answer In answers
            replies.Enqueue(answer)
        Next
        Timer1 = New Windows.Forms.Timer() With {.Interval = 100}
        Timer1.Start()
        body()
        Timer1.Stop()
        If failure IsNot Nothing Then Throw failure
        Assert.Empty(replies)
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.Modal AndAlso f.Visible AndAlso Not answered.Contains(f) AndAlso replies.Count > 0 Then
                ' A dialog object may show the same form again: it can be answered once per showing.
                answered.Add(f)
                AddHandler f.VisibleChanged, Sub() If Not f.Visible Then answered.Remove(f)
                Try
                    replies.Dequeue()(f)
                Catch ex As Exception
                    failure = ex
                    f.Close()
                End Try
                Return
            End If
        Next
    End Sub

    ''' <summary>Notes a message box's text and answers it with result.</summary>
    Public Function Reply(Optional result As DialogResult = DialogResult.OK) As Action(Of Form)
        Return Sub(f)
                   Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                   f.DialogResult = result
               End Sub
    End Function

    ''' <summary>Types path into a file dialog's name box and presses its Open or Save button.</summary>
    Public Shared Function Choose(path As String) As Action(Of Form)
        Return Sub(f)
                   Dim all = Descendants(f).ToList()
                   all.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                   all.OfType(Of Button).First(Function(b) b.Text.Contains("Open") OrElse b.Text.Contains("Save")).PerformClick()
               End Sub
    End Function

    Public Shared Iterator Function Descendants(parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            Yield c
            For Each d In Descendants(c)
                Yield d
            Next
        Next
    End Function

    Public Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        Return Descendants(parent).OfType(Of T).First(Function(c) c.Name = name)
    End Function

    ''' <summary>Waits, pumping the message loop, until done is true or ten seconds pass.</summary>
    Public Shared Function WaitFor(done As Func(Of Boolean)) As Boolean
        Dim watch = Stopwatch.StartNew()
        While Not done() AndAlso watch.ElapsedMilliseconds < 10000
            Application.DoEvents()
            Thread.Sleep(50)
        End While
        Return done()
    End Function

    ''' <summary>The repository's root: the first folder above the tests that holds stubs/.</summary>
    Public Shared Function Root() As String
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(dir, "stubs"))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
        End While
        Return dir
    End Function
End Class

' Stand-in for the member Microsoft.VisualBasic.Interaction.Shell, seen to fail here: Mono's
' version doubles every backslash of the command line before it splits it, so an argument escaped
' by the Windows rules (\" for a quote inside quotes, \\ before the closing quote) falls apart.
' This one takes the program path up to its closing quote (or the first space) and hands the rest
' of the line to Process.Start as it stands, where \" and \\" keep those meanings. The window
' style has no meaning here. Compiled into SignTool, it binds before the imported Shell.
Module ShellStandIn
    Function Shell(PathName As String, Optional Style As AppWinStyle = AppWinStyle.MinimizedFocus, Optional Wait As Boolean = False, Optional Timeout As Integer = -1) As Integer
        Dim line = PathName.TrimStart()
        Dim split = If(line.StartsWith(""""), line.IndexOf(""""c, 1) + 1, line.IndexOf(" "c))
        If split <= 0 Then split = line.Length
        Using p = Process.Start(New ProcessStartInfo(line.Substring(0, split).Trim(""""c), line.Substring(split).Trim()) With {.UseShellExecute = False})
            If Wait AndAlso p.WaitForExit(Timeout) Then Return 0
            Return p.Id
        End Using
    End Function
End Module

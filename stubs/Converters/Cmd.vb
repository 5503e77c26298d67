' Stand-in for the Windows command interpreter, for "/c FILE", as the batch files of FLVhandler
' and RMhandler need it: runs the file's lines in turn. It knows @echo off, echo, echo. and %%
' for %; any other line starts the program it names (from the working folder where it lies there)
' with the rest of the line as its arguments.
Imports System.IO

Module Cmd

    Function Run(ByVal Args() As String) As Integer
        If Args.Length < 2 OrElse LCase(Args(0)) <> "/c" Then
            Console.Error.WriteLine("Only /c FILE is known.")
            Return 1
        End If
        Dim Echo As Boolean = True
        Dim Code As Integer = 0
        For Each Raw As String In File.ReadAllLines(Args(1))
            Dim Line As String = Raw.Trim()
            Dim Quiet As Boolean = Line.StartsWith("@")
            If Quiet Then Line = Line.Substring(1)
            Select Case LCase(Line)
                Case ""
                Case "echo off"
                    Echo = False
                Case "echo on"
                    Echo = True
                Case "echo."
                    Console.WriteLine()
                Case Else
                    If Echo AndAlso Not Quiet Then Console.WriteLine(">" & Line)
                    Line = Line.Replace("%%", "%")
                    If LCase(Line).StartsWith("echo ") Then
                        Console.WriteLine(Line.Substring(5))
                    Else
                        Code = Start(Line)
                    End If
            End Select
        Next
        Return Code
    End Function

    Private Function Start(ByVal Line As String) As Integer
        Dim Program As String
        Dim Rest As String
        If Line.StartsWith("""") Then
            Dim Close As Integer = Line.IndexOf(""""c, 1)
            Program = Line.Substring(1, Close - 1)
            Rest = Line.Substring(Close + 1)
        Else
            Dim Space As Integer = Line.IndexOf(" "c)
            If Space < 0 Then Space = Line.Length
            Program = Line.Substring(0, Space)
            Rest = Line.Substring(Space)
        End If
        If File.Exists(Program) Then Program = Path.GetFullPath(Program)
        Return RunTool(Program, Rest.Trim())
    End Function

End Module

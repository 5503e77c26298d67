' Stand-in for rmeditor, the Real Media editor, for the arguments that RMhandler passes:
'   -i IN -o OUT -s START -e END   cuts IN from START to END ("mm:ss.ff", "hh:mm:ss.ff" or
'                                  seconds) into OUT;
'   -i A -i B ... -o OUT           joins the inputs into OUT;
'   -i A [-i B ...]                prints each input's duration and streams.
Module Rmeditor

    Function Run(ByVal Args() As String) As Integer
        Dim Inputs As New List(Of String)
        Dim Output As String = Nothing
        Dim Start As Double = -1
        Dim Finish As Double = -1
        For i As Integer = 0 To Args.Length - 2 Step 2
            Select Case Args(i)
                Case "-i"
                    Inputs.Add(Args(i + 1))
                Case "-o"
                    Output = Args(i + 1)
                Case "-s"
                    Start = Seconds(Args(i + 1))
                Case "-e"
                    Finish = Seconds(Args(i + 1))
                Case Else
                    Console.Error.WriteLine("Unknown argument: " & Args(i))
                    Return 1
            End Select
        Next
        If Output Is Nothing AndAlso Inputs.Count > 0 Then
            For Each Input As String In Inputs
                Describe(Input)
            Next
            Return 0
        End If
        If Output Is Nothing OrElse Inputs.Count = 0 Then
            Console.Error.WriteLine("An input (-i) and an output (-o) are needed.")
            Return 1
        End If
        If Start < 0 Then Return If(Join(Inputs, Output), 0, 1)
        If Finish < 0 Then Finish = Duration(Inputs(0))
        Return If(Cut(Inputs(0), Output, Start, Finish), 0, 1)
    End Function

    Function Seconds(ByVal Time As String) As Double
        Dim Total As Double = 0
        For Each Part As String In Time.Split(":"c)
            Total = Total * 60 + Number(Part)
        Next
        Return Total
    End Function

End Module

' Stand-in for asfbin, the Windows Media cutter, for the arguments that ASFhandler passes:
'   -i FILE (one or several) or -l LIST (one input a line), -o OUT;
'   -start S -stop E pairs, in seconds: the parts, joined into OUT, or with -sep one file each;
'   -s TIMES: a file of "start,length" lines, each part to its own file, numbered where OUT
'   holds {000}; without parts the inputs are joined into OUT;
'   -infokf: information on each input, with its keyframes;
'   -unique, -rkf, -cvb, -breakvideo, -details, -y: taken; parts are cut at their exact times,
'   each output has its own number and is overwritten.
Imports System.IO

Module Asfbin

    Function Run(ByVal Args() As String) As Integer
        Dim Inputs As New List(Of String)
        Dim Output As String = Nothing
        Dim Parts As New List(Of Double())
        Dim Separate, Info As Boolean
        Dim i As Integer = 0
        While i < Args.Length
            Select Case Args(i)
                Case "-i"
                    i += 1
                    Inputs.Add(Args(i))
                Case "-l"
                    i += 1
                    Inputs.AddRange(From Line In File.ReadAllLines(Args(i)) Where Line.Trim() <> "" Select Line.Trim())
                Case "-o"
                    i += 1
                    Output = Args(i)
                Case "-start"
                    i += 1
                    Parts.Add(New Double() {Number(Args(i)), Double.MaxValue})
                Case "-stop"
                    i += 1
                    Parts(Parts.Count - 1)(1) = Number(Args(i))
                Case "-s"
                    i += 1
                    For Each Line As String In File.ReadAllLines(Args(i))
                        Dim Fields() As String = Line.Split(","c)
                        If Fields.Length = 2 Then Parts.Add(New Double() {Number(Fields(0)), Number(Fields(0)) + Number(Fields(1))})
                    Next
                Case "-sep"
                    Separate = True
                Case "-infokf"
                    Info = True
                Case "-unique", "-rkf", "-cvb", "-breakvideo", "-details", "-y"
                Case Else
                    Console.Error.WriteLine("Unknown argument: " & Args(i))
                    Return 1
            End Select
            i += 1
        End While

        If Info Then
            For Each Input As String In Inputs
                Describe(Input)
                Console.WriteLine("Keyframes: " & String.Join(" ", From Frame In KeyFrames(Input) Select Frame(0)))
            Next
            Return 0
        End If
        If Output Is Nothing OrElse Inputs.Count = 0 Then
            Console.Error.WriteLine("An input (-i) and an output (-o) are needed.")
            Return 1
        End If
        If Parts.Count = 0 Then Return If(Join(Inputs, Output), 0, 1)
        Dim Length As Double = Duration(Inputs(0))
        For Each Part As Double() In Parts
            Part(1) = Math.Min(Part(1), Length)
        Next
        If Not Separate Then Return If(CutAndJoin(Inputs(0), Output, Parts), 0, 1)
        Dim Done As Boolean = True
        For n As Integer = 0 To Parts.Count - 1
            If Parts(n)(0) < Length Then Done = Cut(Inputs(0), Numbered(Output, n + 1), Parts(n)(0), Parts(n)(1)) AndAlso Done
        Next
        Return If(Done, 0, 1)
    End Function

    ''' <summary>
    ''' Output with the part's number in the place of {000} (as many digits as zeros), else
    ''' before the extension with three digits.
    ''' </summary>
    Function Numbered(ByVal Output As String, ByVal n As Integer) As String
        Dim Open As Integer = Output.IndexOf("{"c)
        Dim Close As Integer = Output.IndexOf("}"c)
        If Open >= 0 AndAlso Close > Open Then Return Output.Substring(0, Open) & n.ToString().PadLeft(Close - Open - 1, "0"c) & Output.Substring(Close + 1)
        Return Path.ChangeExtension(Output, Nothing) & n.ToString("000") & Path.GetExtension(Output)
    End Function

End Module

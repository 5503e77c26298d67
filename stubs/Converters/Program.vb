' The stand-in converters' start and what they share: running ffmpeg and ffprobe, which do the
' real work of reading, cutting, joining and writing media.
Imports System.Globalization
Imports System.IO

Module Program

    Function Main(ByVal Args() As String) As Integer
        Dim Name As String = LCase(Path.GetFileNameWithoutExtension(Environment.GetCommandLineArgs()(0)))
        Try
            Select Case Name
                Case "asfbin"
                    Return Asfbin.Run(Args)
                Case "flvtool2"
                    Return Flvtool2.Run(Args)
                Case "flvjoin"
                    Return Flvjoin.Run(Args)
                Case "rmeditor"
                    Return Rmeditor.Run(Args)
                Case "cmd"
                    Return Cmd.Run(Args)
            End Select
            Console.Error.WriteLine("Started under an unknown name: " & Name)
        Catch ex As Exception
            Console.Error.WriteLine(Name & ": " & ex.Message)
        End Try
        Return 1
    End Function

    ''' <summary>
    ''' Runs a program and returns its exit code; its output goes where this program's goes, unless
    ''' Output is given, which then receives it.
    ''' </summary>
    Function RunTool(ByVal Program As String, ByVal Arguments As String, Optional ByRef Output As String = Nothing, Optional ByVal Capture As Boolean = False) As Integer
        Dim Info As New ProcessStartInfo(Program, Arguments)
        Info.UseShellExecute = False
        Info.RedirectStandardOutput = Capture
        Console.Out.Flush()
        Using P As Process = Process.Start(Info)
            If Capture Then Output = P.StandardOutput.ReadToEnd()
            P.WaitForExit()
            Return P.ExitCode
        End Using
    End Function

    Function Ffmpeg(ByVal Arguments As String) As Boolean
        Return RunTool("ffmpeg", "-v error -nostdin -y " & Arguments) = 0
    End Function

    Function Probe(ByVal Arguments As String) As String
        Dim Output As String = ""
        RunTool("ffprobe", "-v error " & Arguments, Output, True)
        Return Output
    End Function

    ''' <summary>
    ''' Prints the file's name, duration, size, bit rate and streams.
    ''' </summary>
    Sub Describe(ByVal File As String)
        Console.WriteLine("File: " & File)
        Console.Write(Probe("-show_entries format=duration,size,bit_rate:stream=codec_type,codec_name -of default=nw=1 " & Q(File)))
    End Sub

    Function Duration(ByVal File As String) As Double
        Return Number(Probe("-show_entries format=duration -of csv=p=0 " & Q(File)))
    End Function

    ''' <summary>
    ''' The video keyframes as {time in seconds, place in the file}; for sound only, one a second.
    ''' </summary>
    Function KeyFrames(ByVal File As String) As List(Of String())
        Dim Frames As New List(Of String())
        For Each Line As String In Probe("-select_streams v:0 -show_entries packet=pts_time,pos,flags -of csv=p=0 " & Q(File)).Split(ChrW(10))
            Dim Fields() As String = Line.Trim().Split(","c)
            If Fields.Length = 3 AndAlso Fields(2).StartsWith("K") Then Frames.Add(New String() {Fields(0), Fields(1)})
        Next
        If Frames.Count = 0 Then
            For t As Integer = 0 To CInt(Math.Floor(Duration(File)))
                Frames.Add(New String() {CStr(t), "0"})
            Next
        End If
        Return Frames
    End Function

    Function Number(ByVal Text As String) As Double
        Dim Value As Double
        Double.TryParse(Text.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, Value)
        Return Value
    End Function

    Function Q(ByVal Text As String) As String
        Return """" & Text & """"
    End Function

    ''' <summary>
    ''' The encoders that write the kind of media that the file's extension names.
    ''' </summary>
    Function Codecs(ByVal File As String) As String
        Select Case LCase(Path.GetExtension(File))
            Case ".wmv", ".asf"
                Return "-c:v wmv2 -c:a wmav2"
            Case ".wma"
                Return "-vn -c:a wmav2"
            Case ".flv"
                Return "-c:v flv1 -c:a libmp3lame -ar 44100"
            Case ".rm"
                Return "-c:v rv10 -c:a ac3"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Writes the part from Start to Finish seconds of Input into Output.
    ''' </summary>
    Function Cut(ByVal Input As String, ByVal Output As String, ByVal Start As Double, ByVal Finish As Double) As Boolean
        Console.WriteLine("Writing " & Output & " from " & Start.ToString(CultureInfo.InvariantCulture) & " s to " & Finish.ToString(CultureInfo.InvariantCulture) & " s")
        Return Ffmpeg("-ss " & Start.ToString(CultureInfo.InvariantCulture) & " -i " & Q(Input) & " -t " & (Finish - Start).ToString(CultureInfo.InvariantCulture) & " " & Codecs(Output) & " " & Q(Output))
    End Function

    ''' <summary>
    ''' Writes the Inputs one after the other into Output.
    ''' </summary>
    Function Join(ByVal Inputs As List(Of String), ByVal Output As String) As Boolean
        Dim List As String = Path.GetTempFileName()
        Using Writer As New StreamWriter(List)
            For Each Input As String In Inputs
                Console.WriteLine("Adding " & Input)
                Writer.WriteLine("file '" & Path.GetFullPath(Input).Replace("'", "'\''") & "'")
            Next
        End Using
        Console.WriteLine("Writing " & Output)
        Dim Done As Boolean = Ffmpeg("-f concat -safe 0 -i " & Q(List) & " " & Codecs(Output) & " " & Q(Output))
        File.Delete(List)
        Return Done
    End Function

    ''' <summary>
    ''' Cuts the Parts (start, finish) of Input one by one and joins them into Output.
    ''' </summary>
    Function CutAndJoin(ByVal Input As String, ByVal Output As String, ByVal Parts As List(Of Double())) As Boolean
        Dim Pieces As New List(Of String)
        Dim Done As Boolean = True
        For Each Part As Double() In Parts
            Dim Piece As String = Path.Combine(Path.GetTempPath(), "piece" & Pieces.Count & "-" & Process.GetCurrentProcess().Id & Path.GetExtension(Output))
            Pieces.Add(Piece)
            Done = Done AndAlso Cut(Input, Piece, Part(0), Part(1))
        Next
        Done = Done AndAlso Join(Pieces, Output)
        For Each Piece As String In Pieces
            File.Delete(Piece)
        Next
        Return Done
    End Function

End Module

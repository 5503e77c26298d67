' Stand-in for flvtool2, the Flash video metadata tool, for the arguments that FLVhandler passes:
'   -P FILE                  prints the metadata, the keyframe times after "    times: " and their
'                            places after "    filepositions: ", each as "- value"; a file that
'                            ffprobe cannot read has none;
'   -U FILE                  writes the metadata, with the keyframe index, into the file;
'   -Cioa START END IN OUT   cuts IN from START to END (milliseconds) into OUT.
Imports System.IO

Module Flvtool2

    Function Run(ByVal Args() As String) As Integer
        Select Case Args(0)
            Case "-P"
                If Duration(Args(1)) = 0 Then
                    Console.Error.WriteLine(Args(1) & ": no metadata can be read")
                    Return 1
                End If
                Dim Frames As List(Of String()) = KeyFrames(Args(1))
                Console.WriteLine("---")
                Console.WriteLine(Args(1) & ":")
                Console.WriteLine("  onMetaData:")
                Console.WriteLine("    duration: " & Duration(Args(1)).ToString(Globalization.CultureInfo.InvariantCulture))
                Console.WriteLine("    keyframes:")
                Console.WriteLine("    times: ")
                For Each Frame As String() In Frames
                    Console.WriteLine("    - " & Frame(0))
                Next
                Console.WriteLine("    filepositions: ")
                For Each Frame As String() In Frames
                    Console.WriteLine("    - " & Frame(1))
                Next
                Return 0
            Case "-U"
                Dim Temp As String = Args(1) & ".new.flv"
                If Not Ffmpeg("-i " & Q(Args(1)) & " -c copy -flvflags add_keyframe_index " & Q(Temp)) Then Return 1
                File.Copy(Temp, Args(1), True)
                File.Delete(Temp)
                Console.WriteLine("Metadata written to " & Args(1))
                Return 0
            Case "-Cioa"
                Return If(Cut(Args(3), Args(4), Number(Args(1)) / 1000, Number(Args(2)) / 1000), 0, 1)
        End Select
        Console.Error.WriteLine("Unknown command: " & Args(0))
        Return 1
    End Function

End Module

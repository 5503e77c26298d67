' Stand-in for flvjoin, which joins Flash videos, for the job file that FLVhandler writes: the
' output on its first line, then the inputs in order.
Imports System.IO

Module Flvjoin

    Function Run(ByVal Args() As String) As Integer
        Dim Lines As List(Of String) = (From Line In File.ReadAllLines(Args(0)) Where Line.Trim() <> "" Select Line.Trim()).ToList()
        Dim Output As String = Lines(0)
        Lines.RemoveAt(0)
        Return If(Join(Lines, Output), 0, 1)
    End Function

End Module

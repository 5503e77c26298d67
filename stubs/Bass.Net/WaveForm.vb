' Stand-in for the BASS audio library's waveform renderer (Un4seen.Bass.Misc.WaveForm, Bass.Net),
' which does not exist here. It reads the peaks of the samples that ffmpeg decodes from the file
' and draws them.
Imports System.Drawing
Imports System.IO

Namespace Un4seen.Bass.Misc

    Public Class WaveForm
        Private Const SampleRate As Integer = 8000
        Private Const FrameSamples As Integer = 160     ' 20 ms a frame
        Private mFileName As String
        Private mPeaks As New List(Of Single)

        Public Sub New(ByVal FileName As String)
            mFileName = FileName
        End Sub

        ''' <summary>
        ''' Decodes the file to mono 16-bit samples and keeps the highest level of each frame.
        ''' False when ffmpeg gives no samples.
        ''' </summary>
        Public Function RenderStart() As Boolean
            Dim Info As New ProcessStartInfo("ffmpeg", "-v error -i """ & mFileName & """ -ac 1 -ar " & SampleRate & " -f s16le -")
            Info.UseShellExecute = False
            Info.RedirectStandardOutput = True
            mPeaks.Clear()
            Using P As Process = Process.Start(Info)
                Dim Reader As New BinaryReader(P.StandardOutput.BaseStream)
                Dim Frame() As Byte = Reader.ReadBytes(FrameSamples * 2)
                While Frame.Length > 1
                    Dim Peak As Integer = 0
                    For i As Integer = 0 To Frame.Length - 2 Step 2
                        Peak = Math.Max(Peak, Math.Abs(CInt(BitConverter.ToInt16(Frame, i))))
                    Next
                    mPeaks.Add(CSng(Peak / 32768))
                    Frame = Reader.ReadBytes(FrameSamples * 2)
                End While
                P.WaitForExit()
            End Using
            Return mPeaks.Count > 0
        End Function

        ''' <summary>
        ''' The whole file, one column of peaks a pixel, centred on the middle line.
        ''' </summary>
        Public Function CreateBitmap(ByVal Width As Integer, ByVal Height As Integer) As Bitmap
            Dim Picture As New Bitmap(Width, Height)
            Using G As Graphics = Graphics.FromImage(Picture)
                G.Clear(Color.White)
                Dim Middle As Single = Height / 2.0F
                G.DrawLine(Pens.Gray, 0, Middle, Width, Middle)
                If mPeaks.Count = 0 Then Return Picture
                For x As Integer = 0 To Width - 1
                    Dim First As Integer = CInt(Math.Floor(x * mPeaks.Count / Width))
                    Dim Last As Integer = Math.Max(First, CInt(Math.Floor((x + 1) * mPeaks.Count / Width)) - 1)
                    Dim Peak As Single = 0
                    For f As Integer = First To Math.Min(Last, mPeaks.Count - 1)
                        Peak = Math.Max(Peak, mPeaks(f))
                    Next
                    G.DrawLine(Pens.DarkBlue, x, Middle - Peak * Middle, x, Middle + Peak * Middle)
                Next
            End Using
            Return Picture
        End Function
    End Class

End Namespace

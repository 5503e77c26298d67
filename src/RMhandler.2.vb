Option Strict On
Option Explicit On 

Public Class RMhandler
    Inherits AbstractMediaHandler

    Sub New(ByRef Parent As frmMain, ByVal InputFile As String)
        MyBase.New(Parent, InputFile)
        mCutterPath = "C:\Program Files\Real\RealProducer Basic 11\"
        mConverter = "rmeditor "
    End Sub

    Public Overrides ReadOnly Property Extension(Optional ByVal LongForm As Boolean = False) As String
        Get
            If LongForm Then Return "Real Media movies" Else Return ".rm"
        End Get
    End Property

    Public Overrides ReadOnly Property IsSupported(ByVal Feature As String) As Boolean
        Get
            ' Matching is by substring, so "Edit" or an empty Feature also matches; any other
            ' value falls through to the default False.
            If InStr("Editing|", Feature) > 0 Then Return True
        End Get
    End Property

    Public Overrides Function Save(ByVal Filename As String, ByVal Segments() As Segment, Optional ByVal Mode As AbstractMediaHandler.Mode = AbstractMediaHandler.Mode.SaveSelected) As Boolean
        ' The base class always receives SaveSelected, whatever Mode was passed.
        MyBase.Save(Filename, Segments, AbstractMediaHandler.Mode.SaveSelected)
        CreatePieces(True)
        ' Success needs an output file that exists and is not empty.
        If IO.File.Exists(mOutFile) Then
            Dim fInfo As New IO.FileInfo(mOutFile)
            If fInfo.Length > 0 Then Return True
        End If
        Return False
    End Function

    Public Overrides Function Join(ByVal InFiles() As String, ByVal OutFile As String) As Boolean
        MyBase.Join(InFiles, OutFile)

        RunConverter(GetFileJoinCommand())

        If IO.File.Exists(mOutFile) Then
            Dim fInfo As New IO.FileInfo(mOutFile)
            If fInfo.Length > 0 Then Return True
        End If
        Return False
    End Function

    Friend Overrides Sub ShowInfo()
        Dim CMD As String = " -i """ & mInFile & """"
        RunConverter(CMD)
    End Sub

    Friend Overrides Sub ShowInfo(ByVal Filenames() As String)
        Try
            Dim i As Integer

            For i = 0 To UBound(Filenames)
                RunConverter(" -i """ & Filenames(i) & """")
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub CreatePieces(ByVal JoinAtEnd As Boolean)
        Dim i As Integer, ss(mSegments.Length - 1) As String, CMD As String
        For Each S As Segment In mSegments

            ' Piece names carry no folder, so they resolve against the current working directory;
            ' index 3 becomes "@@@@@@3".
            ss(i) = i.ToString.PadLeft(7, "@"c)   'maintains file order
            CMD = " -i """ & mInFile & """ -o """ & ss(i) & """"
            CMD &= " -s " & CFmt(S.Start, True) & " -e " & CFmt(S.Finish, True)
            i += 1

            RunConverter(CMD)
            System.Threading.Thread.Sleep(500)
        Next

        If JoinAtEnd Then
            CMD = System.String.Empty
            For i = 0 To UBound(ss)
                CMD &= " -i " & ss(i)
            Next
            CMD &= " -o """ & mOutFile & """"
            RunConverter(CMD)

            Try
                System.Threading.Thread.Sleep(2000)
                ' If one deletion throws, the pieces after it are left on disk.
                For i = 0 To UBound(ss)
                    Kill(ss(i))
                Next
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Function GetFileJoinCommand() As String
        Dim CMD As String = String.Empty
        For i As Integer = 0 To UBound(mJoinFiles)
            CMD &= " -i """ & mJoinFiles(i) & """"
        Next
        Return CMD & " -o """ & mOutFile & """"
    End Function

    Public Overloads Overrides Function Split(ByVal Filename As String, ByVal Duration As Double, ByVal MediaDuration As Double) As Boolean
        MyBase.Split(Filename, Duration, MediaDuration)
        ' A zero duration would leave no piece count, so both zero cases return False.
        If MediaDuration = 0 Then Exit Function
        If Duration = 0 Then Exit Function

        Dim Pieces As Integer, CMD As String, OutFile As String = System.String.Empty
        ' With MediaDuration 125 and Duration 30, Fix gives 4 and the remainder of 5 adds a fifth
        ' piece, which ends at 125 through Math.Min.
        Pieces = CInt(Fix(MediaDuration / Duration))
        CMD = System.String.Empty
        OutFile = System.String.Empty
        If MediaDuration Mod Duration > 0 Then Pieces += 1

        Filename = AddDefaultPathIfNeeded(StripExtension(Filename))

        For s As Integer = 0 To Pieces - 1
            ' For a base name ending in "clip", the first piece is "clip0001.rm", so names sort in
            ' play order up to 9999 pieces.
            OutFile = Filename & CStr(s + 1).PadLeft(4, "0"c) & ".rm"

            CMD = " -i """ & mInFile & """ -o """ & OutFile & """"
            CMD &= " -s " & CFmt(Duration * s, True) & " -e " & CFmt(Math.Min(Duration * (s + 1), MediaDuration), True)
            RunConverter(CMD)
            System.Threading.Thread.Sleep(500)
        Next

        Try
            System.Threading.Thread.Sleep(1000)

            Dim D As New IO.DirectoryInfo(GetDefaultDir)
            ' Success is judged by count alone: at least Pieces files in the default directory
            ' whose names start with the base name.
            If D.GetFiles(StripPath(StripExtension(Filename)) & "*").Length >= Pieces Then Return True
            Return False
        Catch ex As Exception
        End Try
    End Function

    Public Overrides Overloads Function Split(ByVal Filename As String, ByVal Pieces As Short, Optional ByVal MediaDuration As Double = 0) As Boolean
        Dim CMD As String, OurDur As Double, OutFile As String = System.String.Empty
        MyBase.Split(Filename, Pieces, 0)
        ' Exit Function returns the default False here.
        If Pieces < 2 Then Exit Function
        If MediaDuration = 0 Then Exit Function

        CMD = System.String.Empty
        OutFile = System.String.Empty

        ' With MediaDuration 100 and 3 pieces, each piece lasts about 33.33, and Math.Min caps the
        ' last end at 100.
        OurDur = MediaDuration / Pieces
        Filename = AddDefaultPathIfNeeded(StripExtension(Filename))

        For s As Integer = 0 To Pieces - 1
            OutFile = Filename & CStr(s + 1).PadLeft(4, "0"c) & ".rm"

            CMD = " -i """ & mInFile & """ -o """ & OutFile & """"
            CMD &= " -s " & CFmt(OurDur * s, True) & " -e " & CFmt(Math.Min(OurDur * (s + 1), MediaDuration), True)
            RunConverter(CMD)
            System.Threading.Thread.Sleep(500)
        Next

        Try
            System.Threading.Thread.Sleep(1000)

            Dim D As New IO.DirectoryInfo(GetDefaultDir)
            If D.GetFiles(StripPath(StripExtension(Filename)) & "*").Length >= Pieces Then Return True
            Return False
        Catch ex As Exception
        End Try
    End Function

    Public Overloads Overrides Function Split(ByVal Filename As String, ByVal Size As Integer) As Boolean
        Throw New NotSupportedException("Equal Size is not supported currently")
    End Function
End Class

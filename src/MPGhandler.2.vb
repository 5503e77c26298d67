Imports System.IO

''' <summary>
''' Handles .mpg files by passing argument strings to the converter set in the constructor.
''' </summary>
Public Class MPGhandler
    Inherits AbstractMediaHandler

#Region " Shared variables "
    Public Sub New(ByRef Parent As frmMain, ByVal InputFile As String)
        MyBase.New(Parent, InputFile)
        Me.mConverter = "mpgtx "
    End Sub

    Public Overrides ReadOnly Property Extension(Optional ByVal LongForm As Boolean = False) As String
        Get
            If LongForm Then
                Return "MPEG Files"
            Else : Return ".mpg"
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property IsSupported(ByVal Feature As String) As Boolean
        Get
            ' This is a substring test against "SizeSplit|Editing", so either feature name
            ' matches.
            If InStr("SizeSplit|Editing", Feature) > 0 Then
                Return True
            Else : Return False
            End If
        End Get
    End Property
#End Region

#Region " Save Media "
    Public Overrides Function Save(ByVal Filename As String, ByVal Segments() As Segment, Optional ByVal Mode As AbstractMediaHandler.Mode = Editor.AbstractMediaHandler.Mode.SaveSelected) As Boolean
        MyBase.Save(Filename, Segments, AbstractMediaHandler.Mode.SaveSelected)
        Me.RunConverter(Me.GetSaveCommand)
        If File.Exists(mOutFile) Then
            Dim Info As New FileInfo(mOutFile)
            If Info.Length > 0 Then
                Return True
            Else : Return False
            End If
        Else : Return False
        End If
    End Function

    Public Overrides Function Join(ByVal InFiles() As String, ByVal OutFile As String) As Boolean
        MyBase.Join(InFiles, OutFile)
        Me.RunConverter(Me.GetFileJoinCommand)
        If File.Exists(mOutFile) Then
            Dim Info As New FileInfo(mOutFile)
            If Info.Length > 0 Then
                Return True
            Else : Return False
            End If
        Else : Return False
        End If
    End Function
#End Region

#Region " Shows info about the given media "
    Friend Overrides Sub ShowInfo()
        Me.RunConverter("-i """ & mInFile & """")
    End Sub

    Friend Overrides Sub ShowInfo(ByVal Filenames() As String)
        For Count As Integer = 0 To UBound(Filenames)
            Me.RunConverter("-i """ & Filenames(Count) & """")
        Next
    End Sub
#End Region

#Region " GetCommand Functions "

#Region " GetSaveCommand "

    Private Function GetSaveCommand() As String
        ' Each segment becomes one bracketed "[start-finish]" range after -j, with times formatted
        ' by CFmt.
        Dim Command As String = "-j """ & mInFile & """"
        Dim Segment As Segment
        For Each Segment In mSegments
            Command = Command & " [" & Me.CFmt(Segment.Start, False) & "-" & Me.CFmt(Segment.Finish, False) & "]"
        Next
        Command = Command & " -o """ & mOutFile & """ -f"
        Return Command
    End Function
#End Region

#Region " GetJoinCommand "
    Private Function GetFileJoinCommand() As String
        Dim Command As String = "-j "
        For Count As Integer = 0 To UBound(Me.mJoinFiles)
            Command = Command & """" & Me.mJoinFiles(Count) & """ "
        Next
        Command = Command & " -o """ & Me.mOutFile & """ -f"
        ' The --force argument is added only when the ForceJoin setting is the string "True".
        If Me("ForceJoin") = "True" Then Command = Command & " --force"
        Return Command
    End Function
#End Region

#End Region

#Region " Split Media "

    Public Overrides Function Split(ByVal Filename As String, ByVal Duration As Double, ByVal MediaDuration As Double) As Boolean
        MyBase.Split(Filename, Duration, MediaDuration)
        If MediaDuration = 0.0 Then Exit Function
        If Duration = 0.0 Then Exit Function

        Dim MovicaDir As System.IO.DirectoryInfo
        Dim Command As String
        Dim Count As Integer

        ' patch
        Dim TrueDuration As Double = Me.GetDuration
        ' Caps the length at the duration read from the trace, so no range starts past the real
        ' end. When no duration is found, GetDuration's huge value leaves this unchanged.
        If TrueDuration < MediaDuration Then MediaDuration = TrueDuration
        '/patch

        Dim Pieces As Integer = CType(Fix(MediaDuration / Duration), Integer)
        If (MediaDuration Mod Duration) > 0 Then Pieces += 1

        Command = "-s -f -b """ & Me.AddDefaultPathIfNeeded(Me.StripExtension(Filename)) & """"
        ' The first range is open at the start, the middle ones are closed, and the last is open
        ' at the end. Example with Duration 60 and 3 pieces: [-60] [60-120] [120-].
        Command = Command & " """ & mInFile & """ [-" & Me.CFmt(Duration, False) & "]"
        For Count = 1 To Pieces - 2
            Command = Command & " [" & Me.CFmt((Duration * Count), False) & "-" & Me.CFmt(Duration * (Count + 1), False) & "]"
        Next
        Command = Command & " [" & Me.CFmt((Duration * (Pieces - 1)), False) & "-]"

        Me.RunConverter(Command)
        MovicaDir = New System.IO.DirectoryInfo(Me.GetDefaultDir)
        If MovicaDir.GetFiles(Me.StripPath(Me.StripExtension(Filename)) & "*").Length >= Pieces Then Return True Else Return False
    End Function

    Public Overrides Function Split(ByVal Filename As String, ByVal Pieces As Short, Optional ByVal MediaDuration As Double = 0.0) As Boolean
        MyBase.Split(Filename, Pieces, 0)

        Dim MovicaDir As System.IO.DirectoryInfo
        Me.RunConverter("-" & Trim(CStr(Pieces)) & " """ & mInFile & """ -f -b """ & Me.AddDefaultPathIfNeeded(Me.StripExtension(mOutFile)) & """")
        MovicaDir = New System.IO.DirectoryInfo(Me.GetDefaultDir)
        If MovicaDir.GetFiles(Me.StripPath(Me.StripExtension(Filename)) & "*").Length >= Pieces Then Return True Else Return False
    End Function

    Public Overrides Function Split(ByVal Filename As String, ByVal Size As Integer) As Boolean
        MyBase.Split(Filename, Size)
        Dim MovicaDir As System.IO.DirectoryInfo
        Try
            Dim Information As New System.IO.FileInfo(mInFile)
            Dim FileSize As Long = Information.Length
            ' The size is converted to KB and rounded, because the cut points below are written in
            ' "k" units.
            FileSize = CLng(FileSize / 1024)
            Dim NewSizeCommand As String = "-s -f -b """ & Me.AddDefaultPathIfNeeded(Me.StripExtension(mOutFile)) & """ """ & mInFile & """ {"
            ' The cut points are multiples of Size inside braces. Example: 2500 KB with a Size of
            ' 1000 gives 2 pieces and "{1000k-2000k}".
            Dim Pieces As Integer = CInt(Fix(FileSize / Size))
            For Counter As Integer = 1 To Pieces - 1
                NewSizeCommand = NewSizeCommand & Trim(Counter * Size) & "k-"
            Next
            NewSizeCommand = NewSizeCommand & Trim(Pieces * Size) & "k}"
            Me.RunConverter(NewSizeCommand)
        Catch e1 As Exception
            ' After an error is shown, the folder is still checked, so earlier matching files can
            ' still make this return True.
            MsgBox(e1.Message)
        End Try
        MovicaDir = New System.IO.DirectoryInfo(Me.GetDefaultDir)
        ' Here success needs only more than one matching file, not a specific count.
        If MovicaDir.GetFiles(Me.StripPath(Me.StripExtension(Filename)) & "*").Length > 1 Then Return True Else Return False
    End Function

#End Region

#Region " Custom functions "
    Private Function GetDuration() As Double
        ' Reads the last "Estimated Duration:" in the trace window, so it depends on info output
        ' having been printed there earlier. The value is taken from the 9 characters after the
        ' label.
        Dim Position As Integer = InStrRev(Me.mParent.rtfTrace.Text, "Estimated Duration:")
        If Position > 0 Then
            Return Val(Me.mParent.rtfTrace.Text.Substring(Position + 19, 9))
        Else : Return 999999999999.0
        End If
    End Function
#End Region

End Class

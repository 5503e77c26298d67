Imports System.ComponentModel
Imports System.Threading

Namespace Global.AsyncOps

    ''' <summary>
    ''' One line from a converter. Type is "S" for its output and "E" for its errors; Text is
    ''' Nothing when that stream has ended.
    ''' </summary>
    Public Class DataReceivedEventArgs
        Inherits EventArgs

        Public ReadOnly Type As String
        Public ReadOnly Text As String

        Public Sub New(ByVal Type As String, ByVal Text As String)
            Me.Type = Type
            Me.Text = Text
        End Sub
    End Class

    ''' <summary>
    ''' Runs a converter and hands each line it writes to the owner's thread as it comes. A batch
    ''' file runs through the command interpreter that ComSpec names.
    ''' </summary>
    Public Class ProcessCaller
        Public FileName As String
        Public WorkingDirectory As String
        Public Arguments As String

        Public Event DataReceived(ByVal sender As Object, ByVal e As DataReceivedEventArgs)

        Private mOwner As ISynchronizeInvoke
        Private mProcess As Process
        Private mReaders() As Thread
        Private mUndelivered As Integer

        Public Sub New(ByVal Owner As ISynchronizeInvoke)
            mOwner = Owner
        End Sub

        Public Sub Start()
            ' Windows ignores a trailing space in a program's name, and so does this.
            Dim Info As New ProcessStartInfo(Trim(FileName), Arguments)
            Dim Ext As String = LCase(IO.Path.GetExtension(Info.FileName))
            If Ext = ".cmd" OrElse Ext = ".bat" Then
                Info.Arguments = "/c """ & Info.FileName & """ " & Arguments
                Info.FileName = Environment.GetEnvironmentVariable("ComSpec")
            End If
            Info.WorkingDirectory = WorkingDirectory
            Info.UseShellExecute = False
            Info.CreateNoWindow = True
            Info.RedirectStandardOutput = True
            Info.RedirectStandardError = True
            mProcess = Process.Start(Info)
            mReaders = New Thread() {Reader(mProcess.StandardOutput, "S"), Reader(mProcess.StandardError, "E")}
        End Sub

        Private Function Reader(ByVal Stream As IO.StreamReader, ByVal Type As String) As Thread
            Dim Worker As New Thread(Sub()
                                         Dim Line As String
                                         Do
                                             Line = Stream.ReadLine()
                                             Interlocked.Increment(mUndelivered)
                                             mOwner.BeginInvoke(New Action(Of DataReceivedEventArgs)(AddressOf Deliver), New Object() {New DataReceivedEventArgs(Type, Line)})
                                         Loop Until Line Is Nothing
                                     End Sub)
            Worker.IsBackground = True
            Worker.Start()
            Return Worker
        End Function

        Private Sub Deliver(ByVal e As DataReceivedEventArgs)
            Try
                RaiseEvent DataReceived(Me, e)
            Finally
                Interlocked.Decrement(mUndelivered)
            End Try
        End Sub

        ''' <summary>
        ''' Waits until the converter has ended and all that it wrote has been read.
        ''' </summary>
        Public Sub WaitUntilDone()
            mProcess.WaitForExit()
            For Each Worker As Thread In mReaders
                Worker.Join()
            Next
        End Sub

        ''' <summary>
        ''' True once the converter has ended and every line has reached the owner.
        ''' </summary>
        Public ReadOnly Property IsDone() As Boolean
            Get
                Return mProcess.HasExited AndAlso Not mReaders(0).IsAlive AndAlso Not mReaders(1).IsAlive AndAlso mUndelivered = 0
            End Get
        End Property
    End Class

End Namespace

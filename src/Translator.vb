Imports System.IO

''' <summary>
''' The program's texts in the chosen language. A language is one file in the languages folder,
''' "Language.txt", of lines "number=text"; what a language lacks is taken from English.
''' </summary>
Public Class Translator
    Private mFolder As String
    Private mLanguage As String
    Private mTexts As New Dictionary(Of Integer, String)

    Public Sub New(ByVal Folder As String)
        mFolder = Folder
        Language = "English"
    End Sub

    Public Property Language() As String
        Get
            Return mLanguage
        End Get
        Set(ByVal value As String)
            mLanguage = value
            mTexts.Clear()
            Read("English")
            Read(value)
        End Set
    End Property

    ''' <summary>
    ''' The languages that have a file, in alphabetical order.
    ''' </summary>
    Public ReadOnly Property Languages() As String()
        Get
            Dim Names() As String = Directory.GetFiles(mFolder, "*.txt")
            For i As Integer = 0 To UBound(Names)
                Names(i) = Path.GetFileNameWithoutExtension(Names(i))
            Next
            Array.Sort(Names)
            Return Names
        End Get
    End Property

    ''' <summary>
    ''' The file of the chosen language.
    ''' </summary>
    Public ReadOnly Property FileName() As String
        Get
            Return Path.Combine(mFolder, mLanguage & ".txt")
        End Get
    End Property

    Public Function LangText(ByVal Number As Integer) As String
        Dim Text As String = Nothing
        mTexts.TryGetValue(Number, Text)
        Return Text
    End Function

    Private Sub Read(ByVal Lang As String)
        Dim File As String = Path.Combine(mFolder, Lang & ".txt")
        If Not IO.File.Exists(File) Then Exit Sub
        For Each Line As String In IO.File.ReadAllLines(File)
            Dim Number As Integer
            Dim Eq As Integer = Line.IndexOf("="c)
            If Eq > 0 AndAlso Integer.TryParse(Line.Substring(0, Eq), Number) Then mTexts(Number) = Line.Substring(Eq + 1)
        Next
    End Sub
End Class

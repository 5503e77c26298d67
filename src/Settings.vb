Imports System.Xml

''' <summary>
''' Settings kept in an XML file across runs, one element a key under the root.
''' </summary>
Public Class Settings
    Private mFile As String
    Private mDoc As New XmlDocument

    Public Sub New(ByVal File As String)
        mFile = File
        Try
            mDoc.Load(File)
        Catch ex As Exception
            ' A first run, or a file that cannot be read, starts with no settings.
            mDoc.LoadXml("<Settings/>")
        End Try
    End Sub

    ''' <summary>
    ''' The element kept under Key, Nothing until one is set. Setting keeps a copy of the node's
    ''' content under Key.
    ''' </summary>
    Public Property Item(ByVal Key As String) As XmlNode
        Get
            Return mDoc.DocumentElement.SelectSingleNode(Key)
        End Get
        Set(ByVal value As XmlNode)
            Dim Copy As XmlElement = mDoc.CreateElement(Key)
            Copy.InnerXml = value.InnerXml
            Dim Old As XmlNode = Item(Key)
            If Old Is Nothing Then
                mDoc.DocumentElement.AppendChild(Copy)
            Else
                mDoc.DocumentElement.ReplaceChild(Copy, Old)
            End If
        End Set
    End Property

    Public Sub Save()
        mDoc.Save(mFile)
    End Sub
End Class

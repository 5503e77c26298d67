' Keeps the catalog of external conversion tools, built from an embedded XML resource and then
' overlaid with each tool's saved enabled flag and path from the global settings. The constructor
' must load the catalog before the settings, since saved entries are matched to catalog tools by
' DisplayName. A tool counts as valid when its DirectShow filter is registered and, if its path is
' required, that file exists. A valid tool is switched on whatever was saved. Save writes the
' enabled flags and paths back as a Tools node, and dshowUtil supplies the registered filter
' names.
Option Explicit On

Imports System.IO
Imports System.Xml

Public MustInherit Class AbstractToolMgr
    Protected mList As New ArrayList
    ''' <summary>
    ''' ToXML reloads this with an empty Tools root on every call, discarding whatever it held.
    ''' </summary>
    Protected mDoc As New XmlDocument
    Protected mDshowList As New dshowUtil

    Public ReadOnly Property ToolList() As ArrayList
        Get
            Return mList
        End Get
    End Property

    Public Sub New()
        mDoc.LoadXml(My.Resources.ToolsMetadata)
        FromXML(mDoc.DocumentElement)
        FromSettings()
    End Sub

    Public Sub Save()
        gSettings.Item("Tools") = ToXML()
    End Sub

    ''' <summary>
    ''' Starts from the built-in media extensions and appends the extensions of every tool whose
    ''' Enabled equals the argument, so even False returns the built-in ones.
    ''' </summary>
    Public ReadOnly Property ValidExtenstions(ByVal Enabled As Boolean) As String
        Get
            Dim strExt As String
            strExt = ".mpg|.mpeg|.wmv|.asf|.wma|.avi|.mp3|.moviclip"

            Dim i As Integer
            Dim Spec As ToolSpec
            For i = 0 To mList.Count - 1
                Spec = mList.Item(i)
                If Spec.Enabled = Enabled Then
                    strExt = strExt & "|" & Spec.Extensions
                End If
            Next
            Return strExt
        End Get
    End Property

    Private Tools() As ToolSpec

    Public ReadOnly Property FilterList() As String()
        Get
            Return mDshowList.GetList
        End Get
    End Property

    Private Sub FromXML(ByVal Node As XmlNode)
        Dim NewTool As ToolSpec

        ' Each Tool element must carry DisplayName, Desc, Path with Name and Reqd attributes, URL,
        ' Filter and Extensions; a missing one raises a null reference here.
        For Each TempNode As XmlNode In Node.SelectNodes("Tool")
            With TempNode
                NewTool = New ToolSpec
                NewTool.DisplayName = .SelectSingleNode("DisplayName").InnerText
                NewTool.Desc = .SelectSingleNode("Desc").InnerText
                NewTool.Path.Value = .SelectSingleNode("Path").InnerText
                NewTool.Path.Name = .SelectSingleNode("Path").Attributes("Name").InnerText
                ' Only the exact text "yes" makes the path required.
                NewTool.Path.Required = .SelectSingleNode("Path").Attributes("Reqd").InnerText = "yes"
                NewTool.URL = .SelectSingleNode("URL").InnerText
                NewTool.Filter = .SelectSingleNode("Filter").InnerText
                NewTool.Extensions = .SelectSingleNode("Extensions").InnerText
                mList.Add(NewTool)
            End With
        Next
    End Sub

    Private Sub FromSettings()
        Dim TempNode As XmlNode
        TempNode = gSettings.Item("Tools")
        If TempNode Is Nothing Then
            ' With nothing saved yet, the catalog itself is serialized, so every tool starts from
            ' its catalog path and an empty Enabled.
            TempNode = ToXML()
        End If

        Dim ToolIndex As Integer
        Dim ToolNode As XmlNode
        Dim Spec As ToolSpec
        For Each TempNode In TempNode.SelectNodes("Tool")
            ToolNode = TempNode
            ' Each saved tool name must match a catalog DisplayName. A miss gives -1, and Item(-1)
            ' throws.
            ' A saved tool that the catalog no longer holds is therefore skipped.
            ToolIndex = FindToolIndex(ToolNode.SelectSingleNode("DisplayName").InnerText)
            If ToolIndex < 0 Then Continue For
            ' ToolSpec is a class, so changing Spec updates the entry held in mList.
            Spec = mList.Item(ToolIndex)
            'See if the tool is enabled
            Spec.Enabled = ToolNode.SelectSingleNode("Enabled").InnerText = "yes"
            Spec.Path.Value = ToolNode.SelectSingleNode("Path").InnerText
            ' Validity wins over the saved flag: a tool that passes isValid is enabled even if it
            ' was saved as off, while an invalid tool keeps its saved flag.
            If isValid(Spec.DisplayName) Then Spec.Enabled = True
        Next
    End Sub

    Public Function isValid(ByVal ToolName As String) As Boolean
        Dim Spec As ToolSpec
        Spec = mList.Item(FindToolIndex(ToolName))
        Dim ListOfFilters() As String
        Dim reqfil As Boolean
        Dim reqpath As Boolean
        ' Calling GetList refreshes dshowUtil's cached names before isFilterAvailable searches
        ' them.
        ListOfFilters = mDshowList.GetList
        reqfil = mDshowList.isFilterAvailable(Spec.Filter)
        ' A path that is not required always passes; a required one must name an existing file.
        reqpath = Not Spec.Path.Required OrElse File.Exists(Spec.Path.Value)
        isValid = reqfil And reqpath
    End Function

    Private Function ToXML() As XmlNode
        mDoc.LoadXml("<Tools/>")
        Dim NewElement As XmlElement
        Dim Spec As ToolSpec
        Dim SpecElement As XmlElement
        Dim i As Integer
        For i = 0 To mList.Count - 1
            Spec = mList.Item(i)
            NewElement = mDoc.CreateElement("Tool")

            SpecElement = mDoc.CreateElement("DisplayName")
            SpecElement.InnerText = Spec.DisplayName
            NewElement.AppendChild(SpecElement)

            SpecElement = mDoc.CreateElement("Enabled")
            ' A disabled tool leaves Enabled empty, which FromSettings reads back as off, since
            ' only "yes" counts.
            If Spec.Enabled Then SpecElement.InnerText = "yes"
            NewElement.AppendChild(SpecElement)

            SpecElement = mDoc.CreateElement("Path")
            SpecElement.InnerText = Spec.Path.Value
            NewElement.AppendChild(SpecElement)

            mDoc.DocumentElement.AppendChild(NewElement)
        Next

        Return mDoc.DocumentElement

    End Function

    ''' <summary>
    ''' Linear search that returns the index of the first tool whose DisplayName matches, or -1.
    ''' </summary>
    Private Function FindToolIndex(ByVal DisplayName As String) As Integer
        Dim Spec As ToolSpec
        Dim i As Integer
        For i = 0 To mList.Count - 1
            Spec = mList.Item(i)
            If Spec.DisplayName = DisplayName Then
                Return i
            End If
        Next
        Return -1
    End Function
End Class

Public Class ToolSpec
    Private mDisplayName As String

    Public Property DisplayName() As String
        Get
            Return mDisplayName
        End Get
        Set(ByVal value As String)
            mDisplayName = value
        End Set
    End Property

    Public Enabled As Boolean
    Public URL As String
    Public Desc As String

    Structure PropertyMetadata
        Dim Name As String
        Dim Value As String
        Dim Required As Boolean
    End Structure
    ''' <summary>
    ''' Path is a field of a structure type, so assignments such as Path.Value change the copy
    ''' stored in the ToolSpec directly.
    ''' </summary>
    Public Path As PropertyMetadata

    Public Filter As String
    Public Extensions As String

End Class

Public Class dshowUtil
    ''' <summary>
    ''' Starts with a single empty entry, so the first isFilterAvailable call sees fewer than two
    ''' names and loads the real list.
    ''' </summary>
    Private mList() As String = New String(0) {}

    ''' <summary>
    ''' Rebuilds the cache from the DirectShow filters registered on the system, one name per entry,
    ''' and returns it.
    ''' </summary>
    Public Function GetList() As String()
        Dim FilterGraph As New QuartzTypeLib.FilgraphManager
        Dim CodecList As QuartzTypeLib.IAMCollection
        CodecList = FilterGraph.RegFilterCollection

        ReDim mList(CodecList.Count - 1)

        Dim NewFilter As QuartzTypeLib.IRegFilterInfo
        Dim i As Integer
        For i = 0 To CodecList.Count - 1
            CodecList.Item(i, NewFilter)
            mList(i) = NewFilter.Name()
        Next i
        Return mList
    End Function

    Public Function isFilterAvailable(ByVal FilterName As String) As Boolean
        If mList.Length < 2 Then GetList()
        ' The name must equal a registered filter name exactly.
        Return Array.IndexOf(mList, FilterName) > -1
    End Function

End Class

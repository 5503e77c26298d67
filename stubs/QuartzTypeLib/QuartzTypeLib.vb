' Stand-in for the DirectShow type library (quartz.dll), which does not exist here. The filter
' graph reports as registered the filters of a plain list of its own: the splitters and decoders
' of the kinds of media that the program opens.

Namespace QuartzTypeLib

    Public Class FilgraphManager
        Public ReadOnly Property RegFilterCollection() As IAMCollection
            Get
                Return New IAMCollection
            End Get
        End Property
    End Class

    Public Class IAMCollection
        Private Shared ReadOnly Registered() As String = {"AVI Splitter", "AVI Decompressor", "MPEG-I Stream Splitter", _
            "MPEG Video Decoder", "MPEG Audio Decoder", "WM ASF Reader", "WMVideo Decoder DMO", "WMAudio Decoder DMO", _
            "MPEG Layer-3 Decoder", "FLV Splitter", "RealMedia Source", "Video Renderer", "Default DirectSound Device"}

        Public ReadOnly Property Count() As Integer
            Get
                Return Registered.Length
            End Get
        End Property

        Public Sub Item(ByVal lItem As Integer, ByRef ppUnk As Object)
            ppUnk = New IRegFilterInfo(Registered(lItem))
        End Sub
    End Class

    Public Class IRegFilterInfo
        Private mName As String

        Friend Sub New(ByVal Name As String)
            mName = Name
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return mName
            End Get
        End Property
    End Class

End Namespace

''' <summary>
''' The standard tools of the catalog (Add Tools tab), with the settings the user gave them.
''' </summary>
Public Class StdToolMgr
    Inherits AbstractToolMgr
End Class

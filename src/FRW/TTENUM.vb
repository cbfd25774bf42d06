''' <summary>
''' Positions in the "MID|SCR|MPT|ACR" value of HdnPageQryStrVal.
''' </summary>
Public Class TTENUM
    Public Enum HdnPageQryStrVal
        PageName = 1
        PageID = 2
    End Enum
End Class

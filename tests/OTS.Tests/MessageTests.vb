Imports WELNONOFRW.FRW.TTXMLMessage

Public Class MessageTests
    ''' <summary>
    ''' Each collection holds a NAME, the element name, and an INNERTEXT, its value. Their order
    ''' sets the order of the elements inside ENTITY, which the StartsWith check depends on: evUsrId
    ''' first, then evOprtnTag.
    ''' </summary>
    Private Shared Function Entities() As Collection()
        Dim Coln(1) As Collection
        For i As Integer = 0 To 1
            Coln(i) = New Collection
            Coln(i).Add(If(i = 0, "U1", "N"), "INNERTEXT")
            Coln(i).Add(If(i = 0, "evUsrId", "evOprtnTag"), "NAME")
        Next
        Return Coln
    End Function

    <Fact>
    Public Sub MessageRoundTripKeepsTypesAndWritesEntitiesBack()
        Dim ds As New DataSet("DETAIL")
        ds.Tables.Add("OTS_tAcctDetl").Columns.Add("WaiverAmt", GetType(Double))
        ds.Tables(0).Columns.Add("Remarks", GetType(String))
        ds.Tables(0).Rows.Add(12.5, "a < b & 'c'")
        Dim Coln() As Collection = Entities()
        Dim Msg As New clsXMLMessage
        Dim Request As String = Msg.FuncSetXMLString(Coln, ds, "<ERRMSG></ERRMSG>")
        Assert.StartsWith("<MESSAGE><ENTITY><evUsrId>U1</evUsrId><evOprtnTag>N</evOprtnTag></ENTITY><DETAIL>", Request)

        Dim Reply As String = Request.Replace("<evOprtnTag>N</evOprtnTag>", "<evOprtnTag>NC</evOprtnTag>").Replace("<ERRMSG></ERRMSG>", "<ERRMSG><PROCESS><MSGVALUE>Record saved</MSGVALUE></PROCESS></ERRMSG>")
        Dim Back As DataSet = Nothing
        Dim ErrMsg As String = Nothing
        Msg.FuncGetXMLString(Reply, Coln, Back, ErrMsg, ds.GetXmlSchema())
        Assert.Equal("NC", Coln(1)("INNERTEXT"))
        Assert.Equal("U1", Coln(0)("INNERTEXT"))
        Assert.IsType(Of Double)(Back.Tables("OTS_tAcctDetl").Rows(0)("WaiverAmt"))
        Assert.Equal(12.5, Back.Tables("OTS_tAcctDetl").Rows(0)("WaiverAmt"))
        Assert.Equal("a < b & 'c'", Back.Tables("OTS_tAcctDetl").Rows(0)("Remarks"))
        Assert.Equal("<ERRMSG><PROCESS><MSGVALUE>Record saved</MSGVALUE></PROCESS></ERRMSG>", ErrMsg)
    End Sub
End Class

' Stand-in for the bank's OTS business service (not the real service): every answer is computed
' from the tables of BankStore and the request.
Imports System.IO
Imports System.Web

Namespace WELNONO.DAL_WELNONO

    Public Class OM_OTSDetail
        Public Property ScrXmlCaption As String
        Public Property ScrXmlSchema As String

        Public Function FnInitPage(ByVal Message As String, ByVal AllowOverride As Boolean) As String()
            Dim Msg As New StubMessage(Message, ScrXmlSchema)
            Msg.Row("TBLCONTROL")("BusinessDt") = Msg.Ent("evBusnsDt")
            Msg.Row("TBLCONTROL")("OprBrID") = Msg.Ent("evBrId")
            Return Msg.Reply("-1")
        End Function

        ''' <summary>The Lists rows of that purpose: text column first, value second.</summary>
        Public Function FnRtnListItem(ByVal Purpose As String, ByVal Message As String) As String
            Dim ds As New DataSet("LIST")
            Dim Table As DataTable = ds.Tables.Add("Item")
            Table.Columns.Add("Text")
            Table.Columns.Add("Value")
            For Each Row As DataRow In Data.Tables("Lists").Select("Purpose = '" & Purpose.Replace("'", "''") & "'")
                Table.Rows.Add(Row("Text"), Row("Value"))
            Next
            Return ds.GetXml()
        End Function

        Public Function FnFetchFrmDB(ByVal Message As String, ByVal AllowOverride As Boolean) As String()
            Dim Msg As New StubMessage(Message, ScrXmlSchema)
            If Array.IndexOf(Msg.Keys, "") >= 0 Then Return Msg.Refuse("Branch, product and account are required")
            If IsNothing(FillAccount(Msg)) Then Return Msg.Refuse("No such account")
            Dim Record As DataRow
            Select Case Msg.Action
                Case "N"
                    If Not IsNothing(Msg.Stored("OTS")) Then Return Msg.Refuse("An OTS record already exists for this account")
                    Return Msg.Reply("-1")
                Case "U"
                    Record = Msg.Stored("OTS")
                    If Not IsNothing(Record) AndAlso Record("RecStatus") <> "Unauthorised" Then Record = Nothing
                Case "G"
                    Record = Msg.Stored("Drafts")
                Case "H"
                    Record = Msg.Stored("History")
                Case Else
                    Record = Msg.Stored("OTS")
            End Select
            If IsNothing(Record) Then Return Msg.Refuse("No record found")
            FillRecord(Msg, Record)
            Return Msg.Reply("-1")
        End Function

        Public Function FnSetToDB(ByVal Message As String, ByVal AllowOverride As Boolean) As String()
            Dim Msg As New StubMessage(Message, ScrXmlSchema)
            If Array.IndexOf(Msg.Keys, "") >= 0 Then Return Msg.Refuse("Branch, product and account are required")
            Dim Account As DataRow = FillAccount(Msg)
            If IsNothing(Account) Then Return Msg.Refuse("No such account")
            Dim Record As DataRow = Msg.Stored("OTS")
            Select Case Msg.Action
                Case "F"
                    Dim Draft As DataRow = Msg.Stored("Drafts")
                    If IsNothing(Draft) Then Draft = Data.Tables("Drafts").Rows.Add()
                    Store(Msg, Draft)
                    Return Msg.Reply("-1", Errmsg("PROCESS", "Draft saved"))
                Case "C"
                    If Msg.Value("OTS_tAcctDetl", "Proposaldt") = "" Or Msg.Value("OTS_tAcctDetl", "OTSStatus") = "" Then Return Msg.Refuse("Proposal date and OTS status are required")
                    If Not AllowOverride AndAlso Val(Msg.Value("OTS_tAcctDetl", "WaiverAmt")) > Val(Account("TotOS")) Then
                        Return Msg.Reply("1", Errmsg("BREXCEPTIONS", "The waiver amount is above the total outstanding."))
                    End If
                    If Left(Msg.Ent("evOprtnTag"), 1) = "N" Then
                        If Not IsNothing(Record) Then Return Msg.Refuse("An OTS record already exists for this account")
                        Record = Data.Tables("OTS").Rows.Add()
                    ElseIf IsNothing(Record) Then
                        Return Msg.Refuse("No record found")
                    End If
                    Store(Msg, Record)
                    Record("RecStatus") = "Unauthorised"
                    Record("ModifiedBy") = Msg.Ent("evUsrId")
                    Record("ModifiedDate") = Now.ToString(DateFormat & " HH:mm:ss")
                    Record("RecModifiedStatus") = If(IsNothing(Msg.Stored("History")), "N", "Y")
                    FillRecord(Msg, Record)
                    Return Msg.Reply("-1", Errmsg("PROCESS", "Record saved"))
                Case "A", "R"
                    If IsNothing(Record) OrElse Record("RecStatus") <> "Unauthorised" Then Return Msg.Refuse("No unauthorised record found")
                    If Record("ModifiedBy") = Msg.Ent("evUsrId") Then Return Msg.Refuse("The user who made the change cannot authorise or reject it")
                    Dim Authorised As DataRow = Msg.Stored("History")
                    If Msg.Action = "A" Then
                        Record("RecStatus") = "Authorised"
                        Record("RecModifiedStatus") = "N"
                        If IsNothing(Authorised) Then Authorised = Data.Tables("History").Rows.Add()
                        Authorised.ItemArray = Record.ItemArray
                        FillRecord(Msg, Record)
                        Return Msg.Reply("-1", Errmsg("PROCESS", "Record authorised"))
                    End If
                    If IsNothing(Authorised) Then
                        Record.Delete()
                    Else
                        Record.ItemArray = Authorised.ItemArray
                        FillRecord(Msg, Record)
                    End If
                    Data.Tables("OTS").AcceptChanges()
                    Return Msg.Reply("-1", Errmsg("PROCESS", "Record rejected"))
                Case "E"
                    If IsNothing(Record) Then Return Msg.Refuse("No record found")
                    FillRecord(Msg, Record)
                    Return Msg.Reply("-1")
                Case "P"
                    Dim Name As String = "OTS_" & String.Join("_", Msg.Keys) & ".html"
                    Dim Html As New System.Text.StringBuilder("<html><head><title>OTS Details</title></head><body><h1>OTS Details</h1><table>")
                    For Each Column As DataColumn In Msg.Detail.Tables("OTS_tAcctDetl").Columns
                        Html.Append("<tr><th>" & Column.ColumnName & "</th><td>" & HttpUtility.HtmlEncode(HttpUtility.HtmlDecode(Msg.Value("OTS_tAcctDetl", Column.ColumnName))) & "</td></tr>")
                    Next
                    Directory.CreateDirectory(Path.Combine(HttpRuntime.AppDomainAppPath, "Reports"))
                    File.WriteAllText(Path.Combine(HttpRuntime.AppDomainAppPath, "Reports", Name), Html.ToString() & "</table></body></html>")
                    Msg.Row("TBLCONTROLDEF")("URL") = "/Reports/" & Name
                    Return Msg.Reply("-1")
            End Select
            Return Msg.Refuse("Unknown action")
        End Function

        Public Function FnDeleteFrmDB(ByVal Message As String, ByVal AllowOverride As Boolean) As String()
            Dim Msg As New StubMessage(Message, ScrXmlSchema)
            Dim Record As DataRow = Msg.Stored("OTS")
            If IsNothing(Record) Then Return Msg.Refuse("No record found")
            Record.Delete()
            Dim Authorised As DataRow = Msg.Stored("History")
            If Not IsNothing(Authorised) Then Authorised.Delete()
            Data.AcceptChanges()
            Return Msg.Reply("-1", Errmsg("PROCESS", "Record deleted"))
        End Function

        Public Function FnCallFrmUIEvent(ByVal Message As String, ByVal CtlName As String, ByVal EventName As String, ByVal AllowOverride As Boolean) As String()
            Dim Msg As New StubMessage(Message, ScrXmlSchema)
            Select Case CtlName
                Case "BTNIRAnalysis"
                    Dim Sum As Double = Val(Msg.Value("TBLCONTROL", "InterestDue")) + Val(Msg.Value("TBLCONTROL", "OtherDues"))
                    Msg.Row("TBLCONTROL")("InterestAndOtherDues") = Sum.ToString()
                    Msg.SetEnt("evOMSplValue", "<script>alert('Interest and other dues: " & Sum & "')</script>")
                Case "btnHidden"
                    FillAccount(Msg)
            End Select
            Return Msg.Reply("-1")
        End Function

        ''' <summary>Fills the names and balances of the account of the keys; Nothing when there is none.</summary>
        Private Function FillAccount(ByVal Msg As StubMessage) As DataRow
            Dim Account As DataRow = Find("Accounts", "BrID", Msg.Keys(0), "PrdID", Msg.Keys(1), "AcctID", Msg.Keys(2))
            Dim Branch As DataRow = Find("Accounts", "BrID", Msg.Keys(0))
            Dim Product As DataRow = Find("Accounts", "BrID", Msg.Keys(0), "PrdID", Msg.Keys(1))
            If Not IsNothing(Branch) Then Msg.Row("OTS_tAcctDetl")("DBrID") = Branch("DBrID")
            If Not IsNothing(Product) Then Msg.Row("OTS_tAcctDetl")("DPrdID") = Product("DPrdID")
            If IsNothing(Account) Then Return Nothing
            Msg.Row("OTS_tAcctDetl")("DAcctID") = Account("DAcctID")
            Msg.Row("LON_tAcctIRDetl")("ROI") = Account("ROI")
            Msg.Row("LON_tAcctBaln")("TotOS") = Account("TotOS")
            For Each Name As String In {"PrincipalDue", "InterestDue", "OtherDues"}
                Msg.Row("TBLCONTROL")(Name) = Account(Name)
            Next
            Return Account
        End Function

        Private Sub Store(ByVal Msg As StubMessage, ByVal Record As DataRow)
            For Each Field As String In RecordFields
                If Msg.Detail.Tables("OTS_tAcctDetl").Columns.Contains(Field) Then Record(Field) = Msg.Row("OTS_tAcctDetl")(Field)
            Next
        End Sub

        Private Sub FillRecord(ByVal Msg As StubMessage, ByVal Record As DataRow)
            For Each Field As String In RecordFields
                If Msg.Detail.Tables("OTS_tAcctDetl").Columns.Contains(Field) Then Msg.Row("OTS_tAcctDetl")(Field) = Record(Field)
            Next
            Msg.SetEnt("evRecStatus", If(IsDBNull(Record("RecStatus")), "", Record("RecStatus")))
            Msg.SetEnt("evModifiedBy", If(IsDBNull(Record("ModifiedBy")), "", Record("ModifiedBy")))
            Msg.SetEnt("evModifiedDate", If(IsDBNull(Record("ModifiedDate")), "", Record("ModifiedDate")))
            Msg.SetEnt("evRecModifiedStatus", If(IsDBNull(Record("RecModifiedStatus")), "", Record("RecModifiedStatus")))
        End Sub
    End Class

End Namespace

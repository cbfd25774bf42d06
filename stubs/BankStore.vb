' Stand-in for the bank's back end (not the real service): keeps its tables in one DataSet, seeded
' from the data file that the web.config setting StubDataFile names.
Imports System.Configuration
Imports System.IO
Imports System.Linq
Imports System.Security
Imports System.Web

Namespace WELNONO.DAL_WELNONO

    Friend Module BankStore
        Public Const DateFormat As String = "dd/MM/yyyy"
        ''' <summary>Fields of an OTS record, as the page's OTS_tAcctDetl table names them.</summary>
        Public ReadOnly RecordFields() As String = {"BrID", "PrdID", "AcctID", "Proposaldt", "SanctionDt", "ClosedDt", "WaiverAmt", "WriteOffAmt", "OTSStatus", "BrRecomen", "HORecomen", "Remarks", "AppROI", "RecStatus", "ModifiedBy", "ModifiedDate", "RecModifiedStatus"}
        Private _Data As DataSet

        Public ReadOnly Property Data As DataSet
            Get
                If IsNothing(_Data) Then _Data = Load()
                Return _Data
            End Get
        End Property

        Private Function Load() As DataSet
            Dim ds As New DataSet
            ds.ReadXml(Path.Combine(HttpRuntime.AppDomainAppPath, ConfigurationManager.AppSettings("StubDataFile")))
            For Each Table As DataTable In ds.Tables
                For Each Row As DataRow In Table.Rows
                    For Each Column As DataColumn In Table.Columns
                        If IsDBNull(Row(Column)) Then Row(Column) = ""
                    Next
                Next
            Next
            ' OTS records (current), History (last authorised version), Drafts
            For Each Name As String In {"OTS", "History", "Drafts"}
                Dim Table As DataTable = ds.Tables.Add(Name)
                For Each Field As String In RecordFields
                    Table.Columns.Add(Field, GetType(Object))
                Next
            Next
            ds.Tables.Add("Audit").Columns.AddRange({New DataColumn("UnqId"), New DataColumn("Kind"), New DataColumn("UsrId"), New DataColumn("ScrId"), New DataColumn("AuditDate"), New DataColumn("Action")})
            Return ds
        End Function

        ''' <summary>The first row of the table whose columns have the given values, or Nothing.</summary>
        Public Function Find(ByVal Table As String, ByVal ParamArray NamesAndValues() As String) As DataRow
            For Each Row As DataRow In Data.Tables(Table).Rows
                Dim Match As Boolean = True
                For i As Integer = 0 To NamesAndValues.Length - 1 Step 2
                    If CStr(Row(NamesAndValues(i))) <> NamesAndValues(i + 1) Then Match = False
                Next
                If Match Then Return Row
            Next
            Return Nothing
        End Function

        Public Function Errmsg(ByVal Kind As String, ByVal Text As String) As String
            Return "<ERRMSG><" & Kind & "><MSGVALUE>" & SecurityElement.Escape(Text) & "</MSGVALUE></" & Kind & "></ERRMSG>"
        End Function

        ''' <summary>The URL that opens the screen of a Menus row, with ACR, MID, SCR, MPT and SCRTYP.</summary>
        Public Function ScreenUrl(ByVal Menu As DataRow) As String
            Return Menu("link") & "?ACR=" & Menu("AccessRights") & "&MID=" & Menu("MId") & "&SCR=" & Menu("ScrId") & "&MPT=" & HttpUtility.UrlEncode(Menu("MenuPath")) & "&SCRTYP=" & Menu("ScrType")
        End Function

        ''' <summary>
        ''' A DataSet of one table with the given columns, filled from the rows; an empty column comes
        ''' back as null, as a database that stores empty text as null answers.
        ''' </summary>
        Public Function MenuSet(ByVal Rows As IEnumerable(Of DataRow)) As DataSet
            Dim ds As New DataSet
            Dim Table As DataTable = ds.Tables.Add("Table")
            Dim Names() As String = {"MId", "ScrId", "MenuPath", "AccessRights", "link", "MnuType"}
            For Each Name As String In Names
                Table.Columns.Add(Name)
            Next
            For Each Row As DataRow In Rows
                Table.Rows.Add(Names.Select(Function(Name) If(Row(Name) = "", DBNull.Value, Row(Name))).ToArray())
            Next
            Return ds
        End Function
    End Module

    ''' <summary>
    ''' A request of the page (MESSAGE with ENTITY, DETAIL, ERRMSG) and the reply built from it.
    ''' </summary>
    Friend Class StubMessage
        Private ReadOnly Doc As New XmlDocument
        Public ReadOnly Detail As New DataSet

        Public Sub New(ByVal Message As String, ByVal Schema As String)
            Doc.XmlResolver = Nothing
            Doc.LoadXml(Message)
            If Schema <> "" Then Detail.ReadXmlSchema(New StringReader(Schema))
            Dim Node As XmlNode = Doc.SelectSingleNode("MESSAGE/DETAIL")
            If Not IsNothing(Node) Then Detail.ReadXml(New StringReader(Node.OuterXml), If(Schema <> "", XmlReadMode.IgnoreSchema, XmlReadMode.Auto))
            SetEnt("evOMSplValue", "")
        End Sub

        Public Function Ent(ByVal Name As String) As String
            Dim Node As XmlNode = Doc.SelectSingleNode("MESSAGE/ENTITY/" & Name)
            Return If(IsNothing(Node), "", Node.InnerText)
        End Function

        Public Sub SetEnt(ByVal Name As String, ByVal Value As String)
            Dim Node As XmlNode = Doc.SelectSingleNode("MESSAGE/ENTITY/" & Name)
            If IsNothing(Node) Then Node = Doc.SelectSingleNode("MESSAGE/ENTITY").AppendChild(Doc.CreateElement(Name))
            Node.InnerText = Value
        End Sub

        ''' <summary>The action: the last letter of evOprtnTag.</summary>
        Public ReadOnly Property Action As String
            Get
                Return Right(Ent("evOprtnTag"), 1)
            End Get
        End Property

        ''' <summary>The first row of a DETAIL table, added when missing.</summary>
        Public Function Row(ByVal Table As String) As DataRow
            If Detail.Tables(Table).Rows.Count = 0 Then Detail.Tables(Table).Rows.Add(Detail.Tables(Table).NewRow())
            Return Detail.Tables(Table).Rows(0)
        End Function

        Public Function Value(ByVal Table As String, ByVal Column As String) As String
            Return If(IsDBNull(Row(Table)(Column)), "", CStr(Row(Table)(Column))).Trim()
        End Function

        Public ReadOnly Property Keys As String()
            Get
                Return {Value("OTS_tAcctDetl", "BrID"), Value("OTS_tAcctDetl", "PrdID"), Value("OTS_tAcctDetl", "AcctID")}
            End Get
        End Property

        ''' <summary>The stored row of that table for the keys, or Nothing.</summary>
        Public Function Stored(ByVal Table As String) As DataRow
            Return Find(Table, "BrID", Keys(0), "PrdID", Keys(1), "AcctID", Keys(2))
        End Function

        ''' <summary>{code, MESSAGE}: "-1" for success; ErrMsg is an ERRMSG element or empty.</summary>
        Public Function Reply(ByVal Code As String, Optional ByVal ErrMsg As String = "<ERRMSG></ERRMSG>") As String()
            Return {Code, "<MESSAGE>" & Doc.SelectSingleNode("MESSAGE/ENTITY").OuterXml & Detail.GetXml() & ErrMsg & "</MESSAGE>"}
        End Function

        Public Function Refuse(ByVal Text As String) As String()
            Return Reply("1", Errmsg("VALIDATIONS", Text))
        End Function
    End Class

End Namespace

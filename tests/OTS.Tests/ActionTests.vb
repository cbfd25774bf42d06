Imports System.Net.Http
Imports System.Text.RegularExpressions

''' <summary>
''' The Site collection shares one running site with ScreenTests, and tests run one at a time, so
''' each test here uses its own account id (A0003 to A0012) so that records left by another test
''' cannot collide with it.
''' </summary>
<Collection("Site")>
Public Class ActionTests
    Private ReadOnly Site As Site

    ''' <summary>
    ''' xUnit passes in the collection's single Site fixture; the constructor only keeps it for
    ''' Browser.OpenScreen.
    ''' </summary>
    Public Sub New(ByVal Site As Site)
        Me.Site = Site
    End Sub

    <Fact>
    Public Sub ModifyConfirmKeepsTypedTextAndShowsTheStatus()
        Dim b As Browser = Browser.OpenScreen(Site, "MAKER1")
        b.AddRecord("A0003", "1000")
        b.Fetch("A0003", "M")
        b.Fields("TTNWaiverAmt") = "2500.5"
        b.Fields("MULRemarks") = "a < b & ""c"" 'd'"
        b.Toolbar("C")
        Assert.Equal("Record saved", b.Message)
        Assert.Equal("Unauthorised", b.Value("sbRecStatus"))
        Assert.Equal("MAKER1", b.Value("sbModifiedBy"))
        Assert.StartsWith(Now.ToString("dd/MM/yyyy"), b.Value("sbModifiedDate"))
        b.Answer("")
        b.Fetch("A0003", "M")
        Assert.Equal("2500.5", b.Value("TTNWaiverAmt"))
        Assert.Equal("a < b & ""c"" 'd'", b.Value("MULRemarks"))
    End Sub

    <Fact>
    Public Sub TheOtherUserApprovesAndTheMakerIsRefused()
        Dim Maker As Browser = Browser.OpenScreen(Site, "MAKER1")
        Maker.AddRecord("A0004", "1000")
        Maker.Fetch("A0004", "U")
        Maker.Toolbar("A")
        Assert.Equal("The user who made the change cannot authorise or reject it", Maker.Message)

        Dim Checker As Browser = Browser.OpenScreen(Site, "CHECKER1")
        Checker.Fetch("A0004", "U")
        Checker.Toolbar("A")
        Assert.Equal("Record authorised", Checker.Message)
        Assert.Equal("Authorised", Checker.Value("sbRecStatus"))
        Checker.Answer("")
        Checker.Fetch("A0004", "A")
        Assert.Equal("No unauthorised record found", Checker.Message)
    End Sub

    <Fact>
    Public Sub RejectDropsANewRecordAndRestoresAChangedOne()
        Dim Maker As Browser = Browser.OpenScreen(Site, "MAKER1")
        Dim Checker As Browser = Browser.OpenScreen(Site, "CHECKER1")
        Maker.AddRecord("A0005", "1000")
        Checker.Fetch("A0005", "R")
        Assert.Equal("Record rejected", Checker.Message)
        Checker.Answer("")
        Checker.Fetch("A0005", "M")
        Assert.Equal("No record found", Checker.Message)

        Maker.AddRecord("A0006", "1000")
        Checker.Fetch("A0006", "A")
        Checker.Answer("")
        Maker.Fetch("A0006", "M")
        Maker.Fields("TTNWaiverAmt") = "3000"
        Maker.Toolbar("C")
        Assert.Equal("Y", Maker.Value("sbRecModifiedStatus"))
        Maker.Answer("")
        Checker.Fetch("A0006", "R")
        Checker.Answer("")
        Checker.Fetch("A0006", "M")
        Assert.Equal("1000", Checker.Value("TTNWaiverAmt"))
        Assert.Equal("Authorised", Checker.Value("sbRecStatus"))
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheRecord()
        Dim b As Browser = Browser.OpenScreen(Site, "MAKER1")
        b.AddRecord("A0007", "1000")
        b.Fetch("A0007", "D")
        Assert.Equal("Record deleted", b.Message)
        b.Answer("")
        b.Fetch("A0007", "M")
        Assert.Equal("No record found", b.Message)
    End Sub

    <Fact>
    Public Sub DraftIsKeptApartAndComesBack()
        Dim b As Browser = Browser.OpenScreen(Site, "MAKER1")
        b.SetKeys("B001", "P01", "A0008")
        b.Toolbar("N")
        b.Fields("TTDProposaldt_TEXT") = "05/12/2026"
        b.Fields("MULRemarks") = "half done"
        b.Toolbar("F")
        Assert.Equal("Draft saved", b.Message)
        b.Answer("")
        b.Toolbar("Z")
        Assert.Equal("", b.Value("TXTAcctID"))
        b.Fetch("A0008", "G")
        Assert.Equal("05/12/2026", b.Value("TTDProposaldt_TEXT"))
        Assert.Equal("half done", b.Value("MULRemarks"))
        b.Fetch("A0008", "M")
        Assert.Equal("No record found", b.Message)
        b.Fetch("A0008", "H")
        Assert.Equal("No record found", b.Message)
    End Sub

    <Fact>
    Public Sub HistoryShowsTheAuthorisedVersionAndUnauthorisedThePendingOne()
        Dim Maker As Browser = Browser.OpenScreen(Site, "MAKER1")
        Maker.AddRecord("A0009", "1000")
        Maker.Fetch("A0009", "H")
        Assert.Equal("No record found", Maker.Message)
        Dim Checker As Browser = Browser.OpenScreen(Site, "CHECKER1")
        Checker.Fetch("A0009", "A")
        Maker.Fetch("A0009", "M")
        Maker.Fields("TTNWaiverAmt") = "4000"
        Maker.Toolbar("C")
        Maker.Answer("")
        Maker.Fetch("A0009", "H")
        Assert.Equal("1000", Maker.Value("TTNWaiverAmt"))
        Assert.Equal("Authorised", Maker.Value("sbRecStatus"))
        Maker.Fetch("A0009", "U")
        Assert.Equal("4000", Maker.Value("TTNWaiverAmt"))
        Assert.True(Maker.IsDisabled("TXTAcctID"))
        Assert.True(Maker.IsDisabled("TTNWaiverAmt"))
        Maker.Fetch("A0009", "G")
        Assert.Equal("No record found", Maker.Message)
    End Sub

    <Fact>
    Public Sub ViewOpensTheViewPageReadOnly()
        Dim b As Browser = Browser.OpenScreen(Site, "MAKER1")
        b.AddRecord("A0010", "1500", "to view")
        b.Fetch("A0010", "V")
        Assert.Contains("/WELNONO/UL_OTSDetail_View.aspx?", b.Url)
        Assert.Equal("1500", b.Value("TTNWaiverAmt"))
        Assert.Equal("to view", b.Value("MULRemarks"))
        Assert.True(b.IsDisabled("MULRemarks"))
        Assert.True(b.IsDisabled("TTDProposaldt_TEXT"))
    End Sub

    <Fact>
    Public Sub PrintOpensTheReportOfTheRecord()
        Dim b As Browser = Browser.OpenScreen(Site, "MAKER1")
        b.SetKeys("B001", "P01", "A0001")
        b.Toolbar("N")
        b.Fields("TTNWaiverAmt") = "777"
        b.Toolbar("P")
        Dim Report As String = Regex.Match(b.Html, "window.open\('([^']*)','OpenReport'").Groups(1).Value
        Assert.Equal("/Reports/OTS_B001_P01_A0001.html", Report)
        Using Client As New HttpClient()
            Dim Text As String = Client.GetStringAsync(Site.BaseUrl & Report).Result
            Assert.Contains("Asha Rao", Text)
            Assert.Contains("<td>777</td>", Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExecuteReloadsTheRecordWithoutAMessage()
        Dim b As Browser = Browser.OpenScreen(Site, "MAKER1")
        b.AddRecord("A0011", "1100")
        b.Fetch("A0011", "M")
        b.Fields("TTNWaiverAmt") = "9"
        b.Toolbar("E")
        Assert.DoesNotContain("FnDispMsg(", b.Html)
        Assert.Equal("1100", b.Value("TTNWaiverAmt"))
    End Sub

    <Fact>
    Public Sub ClearAllEmptiesTheDetailsAndCancelTheKeysToo()
        Dim b As Browser = Browser.OpenScreen(Site, "MAKER1")
        b.SetKeys("B001", "P01", "A0001")
        b.Toolbar("N")
        b.Fields("MULRemarks") = "typed"
        b.Toolbar("L")
        Assert.Equal("", b.Value("MULRemarks"))
        Assert.Equal("", b.Value("LBLTotOS"))
        Assert.Equal("A0001", b.Value("TXTAcctID"))
        b.Toolbar("Z")
        Assert.Equal("", b.Value("TXTAcctID"))
        Assert.Equal("", b.Value("DTXTAcctID"))
        Assert.False(b.IsDisabled("TXTAcctID"))
        Assert.True(b.IsDisabled("MULRemarks"))
    End Sub

    <Fact>
    Public Sub IRAnalysisAddsTheDuesAndTheHiddenButtonFillsTheNames()
        Dim b As Browser = Browser.OpenScreen(Site, "MAKER1")
        b.SetKeys("B001", "P01", "A0001")
        b.Toolbar("N")
        b.Post("BTNIRAnalysis")
        Assert.Contains("alert('Interest and other dues: 30000')", b.Html)
        Assert.Equal("30000", b.Value("HDNInterestAndOtherDues"))
        b.Toolbar("Z")
        b.SetKeys("B002", "P02", "A0100")
        b.Post("btnHidden")
        Assert.Equal("City Branch", b.Value("DTXTBrID"))
        Assert.Equal("Housing Loan", b.Value("DTXTPrdID"))
        Assert.Equal("Lena Dsouza", b.Value("DTXTAcctID"))
    End Sub

    <Fact>
    Public Sub GetItOpensTheScreenInModifyAndAnUnknownCodeStays()
        Dim b As Browser = Browser.OpenScreen(Site, "MAKER1")
        b.AddRecord("A0012", "1200")
        b.Toolbar("Z")
        b.Fields("txtGetIt") = "otsd~m~B001~P01~A0012"
        b.Post("btnGetIt")
        Assert.Equal("A0012", b.Value("TXTAcctID"))
        Assert.Equal("1200", b.Value("TTNWaiverAmt"))
        Assert.False(b.IsDisabled("TTNWaiverAmt"))
        b.Fields("txtGetIt") = "NOPE~M~B001"
        b.Post("btnGetIt")
        Assert.Equal("A0012", b.Value("TXTAcctID"))
        Assert.Contains("document.getElementById('txtGetIt').focus()", b.Html)
    End Sub

    <Fact>
    Public Sub CloseAndParentGoToTheMenu()
        Dim b As Browser = Browser.OpenScreen(Site, "MAKER1")
        Assert.DoesNotContain("id=""BtnParent""", b.Html)
        b.Post("BtnClose")
        Assert.Contains("FnLinkUp('/UI_login.aspx')", b.Html)
        Dim Child As Browser = Browser.OpenScreen(Site, "MAKER1", "&CHILD=YES")
        Assert.DoesNotContain("id=""BtnClose""", Child.Html)
        Child.Post("BtnParent")
        Assert.Contains("FnLinkUp('/UI_login.aspx')", Child.Html)
        Dim Top As New Browser(Site, "MAKER1")
        Top.Open("/WELNONO/UL_OTSDetail_Add.aspx?ACR=FVDNMZCARLPHGUE&MID=M00&SCR=OTSD01&MPT=Main&CHILD=YES")
        Top.Post("BtnParent")
        Assert.DoesNotContain("<SCRIPT language='javascript'>FnLinkUp(", Top.Html)
        Assert.DoesNotContain("<title>Error</title>", Top.Html)
    End Sub

    <Fact>
    Public Sub WaiverAboveOutstandingAsksAndOnlyYesSaves()
        Dim b As Browser = Browser.OpenScreen(Site, "MAKER1")
        For Each Answer As String In {"N", "Y"}
            b.Toolbar("Z")
            b.SetKeys("B002", "P02", "A0100")
            b.Toolbar("N")
            b.Fields("TTDProposaldt_TEXT") = "01/12/2026"
            b.Fields("CBOOTSStatus") = "S"
            b.Fields("TTNWaiverAmt") = "900000"
            b.Toolbar("C")
            Assert.Equal("The waiver amount is above the total outstanding. Do you want to save it anyway?", b.Message)
            Assert.Contains("'yesno'", b.Html)
            b.Answer(Answer)
            Assert.Equal(If(Answer = "Y", "Record saved", ""), b.Message)
            Assert.Equal(If(Answer = "Y", "Unauthorised", ""), b.Value("sbRecStatus"))
        Next
    End Sub
End Class

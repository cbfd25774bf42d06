''' <summary>
''' Tests what the OTS detail screen shows and refuses, on the shared site. The first test covers
''' the header, captions and status list after sign-in; the next two check the sign-in redirect
''' without a session and the rights check for a role. The last two follow Add, Confirm and Modify
''' for a known account, and the refusal of an unknown one.
''' </summary>
<Collection("Site")>
Public Class ScreenTests
    Private ReadOnly Site As Site

    Public Sub New(ByVal Site As Site)
        Me.Site = Site
    End Sub

    <Fact>
    Public Sub SignedInScreenShowsHeaderCaptionsStatusListAndCancelState()
        Dim b As Browser = Browser.OpenScreen(Site, "MAKER1")
        Assert.Equal("Example Bank-Main Branch", b.Value("tdBankName"))
        Assert.Equal("MAKER1[MAKER]", b.Value("sbUsrPnl"))
        Assert.Equal("16/12/2026", b.Value("tdBusDt"))
        Assert.Equal("Waiver Amount", b.Value("LTTNWaiverAmt"))
        Assert.Contains("<option value=""S"">Sanctioned</option>", b.Html)
        Assert.False(b.IsDisabled("TXTBrID"))
        Assert.True(b.IsDisabled("TTDProposaldt_TEXT"))
        Assert.Contains("/Includes/TTScript.js", b.Html)
    End Sub

    <Fact>
    Public Sub WithoutSignInOnlyTheLoginRedirect()
        Dim b As New Browser(Site, "")
        b.Open("/WELNONO/UL_OTSDetail_Add.aspx?MID=M11&SCR=OTSD01")
        Assert.Contains("FnLinkUp('/UI_login.aspx')", b.Html)
        Assert.DoesNotContain("Example Bank", b.Html)
    End Sub

    <Fact>
    Public Sub RoleWithoutRightsIsRefusedThenGoesBackToTheMenu()
        Dim b As New Browser(Site, "TELLER1")
        b.Open("/WELNONO/UL_OTSDetail_Add.aspx?ACR=&MID=M11&SCR=OTSD01&MPT=OTS&SCRTYP=S")
        Assert.Equal("You have no rights to open this screen", b.Message)
        b.Answer("")
        Assert.Contains("FnLinkUp('/UI_login.aspx')", b.Html)
    End Sub

    <Fact>
    Public Sub AddFillsTheAccountThenConfirmSavesAndModifyShowsIt()
        Dim b As Browser = Browser.OpenScreen(Site, "MAKER1")
        b.SetKeys("B001", "P01", "A0002")
        b.Toolbar("N")
        Assert.Equal("", b.Message)
        Assert.Equal("Ravi Menon", b.Value("DTXTAcctID"))
        Assert.Equal("80000", b.Value("LBLTotOS"))
        Assert.False(b.IsDisabled("TTDProposaldt_TEXT"))
        Assert.True(b.IsDisabled("TXTBrID"))

        b.Fields("TTDProposaldt_TEXT") = "01/12/2026"
        b.Fields("CBOOTSStatus") = "P"
        b.Fields("TTNWaiverAmt") = "5000"
        b.Fields("MULRemarks") = "First proposal"
        b.Toolbar("C")
        Assert.Equal("Record saved", b.Message)
        b.Answer("")

        b.Toolbar("Z")
        b.SetKeys("B001", "P01", "A0002")
        b.Toolbar("M")
        Assert.Equal("01/12/2026", b.Value("TTDProposaldt_TEXT"))
        Assert.Equal("5000", b.Value("TTNWaiverAmt"))
        Assert.Equal("First proposal", b.Value("MULRemarks"))
        Assert.Contains("<option selected=""selected"" value=""P"">", b.Html)
    End Sub

    <Fact>
    Public Sub UnknownAccountIsRefusedAndThePageStays()
        Dim b As Browser = Browser.OpenScreen(Site, "MAKER1")
        b.SetKeys("B001", "P01", "NOPE")
        b.Toolbar("N")
        Assert.Equal("No such account", b.Message)
        Assert.False(b.IsDisabled("TXTBrID"))
        Assert.True(b.IsDisabled("TTDProposaldt_TEXT"))
        Assert.Contains("objTB.Build(", b.Html)
        b.Answer("")
        Assert.Contains("objTB.Build(", b.Html)
        Assert.False(b.IsDisabled("TXTBrID"))
    End Sub
End Class

' Declares the server-side state of an ASP.NET page: references to its HTML and web controls, plus
' the helper objects and flags each request works with. The class is Partial and inherits
' System.Web.UI.Page, so ASP.NET fills each Protected field from the markup control whose ID
' matches the field name. The WithEvents modifier lets handlers in the class attach to those
' controls with Handles clauses. Helper objects are built by field initializers when the page
' instance is constructed, so each request gets its own set. Field order matters wherever one
' initializer reads another field.
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.Data
Imports System.Xml.Xpath
Imports System.Xml.Serialization

Imports System.Web
Imports System.Web.UI.HtmlControls

Imports System.Resources


Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONO.DAL_WELNONO
Imports WELNONOFRW.FRW.TTXMLMessage


Namespace WELNONO
Partial Public Class UL_OTSDetail_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Plain HtmlInputButton fields expose client-side input buttons to server code, and WithEvents
    ''' makes their ServerClick event available to handlers.
    ''' </summary>
    Protected WithEvents btnChildMnu As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnParent As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnGetIt As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Each Xml web control renders an XML document on the server, optionally transformed by an XSL
    ''' stylesheet, depending on what is assigned to it before rendering.
    ''' </summary>
    Protected WithEvents Xml1 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Hidden inputs carry values between the browser and the server: whatever the server writes
    ''' into Value is sent with the page and posted back on the next submit, so client script can
    ''' change it between requests.
    ''' </summary>
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPageQryStrVal As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtGetIt As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnToolHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ToolTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents PrevToolTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnMenuID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScreenID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Hdnxml As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdndt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LBLCmpName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tdMenuPath As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBankName As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdPrdDesc As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBusDt As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedBy As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedDate As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecStatus As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecModifiedStatus As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbUsrPnl As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbDatePnl As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbOprTag As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbProcess As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HdnStrTag As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_HDU_PK_ID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnDynTlBrChange As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_URL As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNDisableAll As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents BTNIRAnalysis As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' A DropDownList keeps its items in view state across postbacks, so items added once need not
    ''' be re-added on later requests unless view state is disabled.
    ''' </summary>
    Protected WithEvents CBOOTSStatus As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents DTXTAcctID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTBrID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTPrdID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents HDNBusinessDt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNInterestAndOtherDues As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNOprBrID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LBLInterestDue As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LBLOtherDues As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LBLPrincipalDue As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LBLROI As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LBLTotOS As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LBTNIRAnalysis As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LCBOOTSStatus As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LLBLInterestDue As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LLBLOtherDues As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LLBLPrincipalDue As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LLBLROI As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LLBLTotOS As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LMULBrRecomen As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LMULHORecomen As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LMULRemarks As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTDClosedDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTDProposaldt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTDSanctionDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTNWaiverAmt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTNWriteOffAmt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTAcctID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTAppROI As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPrdID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents MULBrRecomen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents MULHORecomen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents MULRemarks As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The date and text fields below use custom control types from referenced assemblies; ASP.NET
    ''' wires them to the markup by ID the same way as the built-in controls.
    ''' </summary>
    Protected WithEvents TTDClosedDt As Global.TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTDProposaldt As Global.TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTDSanctionDt As Global.TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTFTXTAcctID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTBrID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTPrdID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTNWaiverAmt As Global.TTtext.FRW.TTtext
    Protected WithEvents TTNWriteOffAmt As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTAcctID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTAppROI As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTBrID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTPrdID As Global.TTtext.FRW.TTtext
    Protected WithEvents VCBOOTSStatus As Global.System.Web.UI.WebControls.Label
    Protected WithEvents vHDNBusinessDt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTDClosedDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTDProposaldt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTDSanctionDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNWaiverAmt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNWriteOffAmt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTAcctID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTPrdID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' An HtmlGenericControl wraps an element such as a div, so setting its Visible property or
    ''' style from server code shows or hides a whole block of the form.
    ''' </summary>
    Protected WithEvents divDet As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' From here down the fields are ordinary instance state, not controls; class-level Dim is
    ''' Private, so none of them can be reached from outside the page class.
    ''' </summary>
    Private ActionTag As String
    ''' <summary>
    ''' Each New initializer runs once per page instance, and ASP.NET creates a fresh page instance
    ''' for every request, so these helpers carry no state from one request to the next.
    ''' </summary>
    Dim objErr As New ErrorHandler
    Dim objTdll As New StrManip
    Private objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Relies on objUIFunctions being declared above it: VB runs field initializers in declaration
    ''' order, so moving this line above that field would call FnGetDelimiter on Nothing and throw
    ''' NullReferenceException while the page is being constructed.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    ''' <summary>
    ''' dsXML starts as an empty DataSet, whereas dsFlds below starts as Nothing and must be
    ''' assigned before any of its members are used.
    ''' </summary>
    Private dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element rather than an empty string, so code that parses it as XML
    ''' finds a root element even when no error has been recorded.
    ''' </summary>
    Private StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Boolean fields already default to False, so this initializer only makes the starting state
    ''' explicit.
    ''' </summary>
    Private blnAllowOverride As Boolean = False
    ''' <summary>
    ''' StrRtnErrMsg, StrXmlCaption and StrDetXmlSchema are Nothing until assigned, so calling a
    ''' member such as Length on them before then throws.
    ''' </summary>
    Private StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Private StrDetXmlSchema As String
    Private dsFlds As DataSet
    Dim objAudTrl As New DAL_AuditTrial
    Dim objSecurity As New SAM.ClsSecurity
    Dim ObjWELNONO As New clsWELNONO
    Dim objXmlMsg As New clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Declared as an array without bounds, so it stays Nothing until code assigns it or uses
    ''' ReDim; indexing it before that throws.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Private StrScrType As String
    Dim objOMan As New OM_OTSDetail
    ''' <summary>
    ''' IsChildPage is False until code sets it, because Boolean fields default to False.
    ''' </summary>
    Dim IsChildPage As Boolean
    Dim objEncoder As New Encoder
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' File names of the view page and this add page, held as plain strings; if either .aspx file
    ''' is renamed, these values must change with it.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_OTSDetail_View.aspx"
    Dim StrAddPageName As String = "UL_OTSDetail_Add.aspx"

    ''' <summary>
    ''' The explicit constructor only calls the base Page constructor; VB runs all the field
    ''' initializers above right after MyBase.New returns, before any page lifecycle event such as
    ''' Init or Load.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
End Class
End Namespace

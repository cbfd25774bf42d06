Imports System.Data
Namespace WELNONO
Partial Public Class UL_OTSDetail_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills ColnEntVar with 24 entries (indexes 0 to 23 after the ReDim). Each entry is a
    ''' Collection that holds a value under the key "INNERTEXT" and the variable's name under the
    ''' key "NAME". Values come from Session, from positions of the HdnPageQryStrVal hidden field,
    ''' from the Session ID, or from fixed literals. GetEntColFrmStorage calls this only when no
    ''' stored copy exists for the current screen.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            '///Creating Collection Object for Each Variable of the Page
            '///Collection Object Structure ::
            '///     INNERTEXT,NAME
            ReDim ColnEntVar(23)

            '///Entity Variables ::
            '///    evUsrId,evJobRole,evLogDt,evLogTime,evMnuId,evScrId,
            '///    evOprtnTag,evRecStatus,evTaskName,evBrId,evBrName,
            '///    evBusnsDt,evBrCyId,evBrDefLangId,evAccessRights,
            '///    evDateTime,evUsrBrwLang,evGenUniqueID,evOMSplValue,
            '///    evOMSessionValue
            ColnEntVar(0) = New Collection
            ' Each Collection gets exactly one "INNERTEXT" and one "NAME" key, so callers can read
            ' either part by key; adding the same key twice to one Collection would throw.
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")
            ColnEntVar(0).Add("evUsrId", "NAME")

            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT")
            ColnEntVar(1).Add("evJobRole", "NAME")

            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT")
            ColnEntVar(2).Add("evLogDt", "NAME")

            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT")
            ColnEntVar(3).Add("evLogTime", "NAME")

            ColnEntVar(4) = New Collection
            ' evMnuId is read from the PageName position and evScrId from the PageID position of
            ' the composite hidden field. The same PageID value also prefixes the session keys
            ' used by the storage methods below.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection
            ' evOprtnTag starts as the literal "Z", while evRecStatus and evTaskName start as
            ' empty strings.
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")

            ColnEntVar(7) = New Collection
            ColnEntVar(7).Add("", "INNERTEXT")
            ColnEntVar(7).Add("evRecStatus", "NAME")

            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT")
            ColnEntVar(8).Add("evTaskName", "NAME")

            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT")
            ColnEntVar(9).Add("evBrId", "NAME")

            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT")
            ColnEntVar(10).Add("evBrName", "NAME")

            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT")
            ColnEntVar(11).Add("evBusnsDt", "NAME")

            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT")
            ColnEntVar(12).Add("evBrCyId", "NAME")

            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT")
            ColnEntVar(13).Add("evBrDefLangId", "NAME")

            ColnEntVar(14) = New Collection
            ' Position 4 is given as a literal rather than an enum member. ProcBtnUp writes
            ' AccessRights as the fourth "|"-separated field, and it reads position 4 for ACR and
            ' position 3 for MPT.
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")

            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")

            ColnEntVar(17) = New Collection
            ' Session.SessionID is the same for every screen opened in one session, so
            ' evGenUniqueID does not differ between screens of that session.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")

            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")

            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")

            '///Session Variables ::
            '///    evCmpName
            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
            ColnEntVar(20).Add("evCmpName", "NAME")


            '///Screen Variables ::
            '///    evRecModifiedStatus
            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT")
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME")


            '///Audit Variables ::
            '///    evModifiedBy,evModifiedDate
            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT")
            ColnEntVar(22).Add("evModifiedBy", "NAME")

            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT")
            ColnEntVar(23).Add("evModifiedDate", "NAME")


        Catch
            ' A bare Throw rethrows the caught exception with its original stack trace; every
            ' method in this class uses the same pattern.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Asks ObjOmMgr.FnGetUpMenuDetl for a menu row and builds a link from it. HdnPageQryStrVal is
    ''' overwritten for a moment with that row's fields so FnRetPageHdnVal can read them, then it is
    ''' restored. The link goes to the browser through a startup script that calls FnLinkUp. If no
    ''' table or row comes back, nothing is registered.
    ''' </summary>
    Private Sub ProcBtnUp()
        Dim DsMnuDetl As New DataSet
        Dim StrMnuPath As String
        Dim StrMnuName As String
        Dim MnuPath As String
        Dim strMenutype As String
        Dim StrScript As String
        Try
            ' The first argument joins the screen id, the user id and Now.TimeOfDay.ToString. For
            ' example, "S1" + "U1" + "14:05:09.1234567" gives "S1U114:05:09.1234567".
            DsMnuDetl = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Session("evUsrId"), Session("evJobRole"))
            ' Both checks are needed, because Tables(0) throws when the DataSet has no tables;
            ' with an empty table the page is left unchanged.
            If DsMnuDetl.Tables.Count > 0 AndAlso DsMnuDetl.Tables(0).Rows.Count > 0 Then
                With DsMnuDetl.Tables(0).Rows(0)
                    ' The page's own hidden value is saved here because the next four lines
                    ' overwrite it; without the restore further down, later reads would get the
                    ' target menu's ids.
                    MnuPath = HdnPageQryStrVal.Value
                    ' The row's MId, ScrId, MenuPath and AccessRights are joined in that order as
                    ' "A|B|C|D", the same layout FnRetPageHdnVal reads positions from.
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String") + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String") + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String") + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String")
                    StrMnuName = FnChkDBNull(.Item("link"), "String")
                    strMenutype = FnChkDBNull(.Item("MnuType"), "String")
                    ' Menu type "M" uses the link exactly as stored. Any other type gets ACR, MID,
                    ' SCR and MPT query parameters taken from the rewritten field, so they
                    ' describe the target row, not this page. For example, link "X.aspx" becomes
                    ' "X.aspx?ACR=..&MID=..&SCR=..&MPT=..".
                    If strMenutype = "M" Then
                        StrMnuPath = StrMnuName
                    Else
                        StrMnuPath = StrMnuName & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If
                    ' Restores the page's own composite value saved before the rewrite.
                    HdnPageQryStrVal.Value = MnuPath
                End With
                StrScript = "<SCRIPT language='javascript'>FnLinkUp('" + StrMnuPath + "')</SCRIPT>"
                ' Startup scripts are keyed, so a second registration under "UpMenu" in the same
                ' request is ignored.
                RegisterStartupScript("UpMenu", StrScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same steps as ProcBtnUp, except the row comes from FnGetTopMenuDetl and the
    ''' script is registered under "CloseMenu". Both methods call the same FnLinkUp function;
    ''' because their keys differ, both scripts could be emitted in one request.
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim DsMnuDetl As New DataSet
        Dim StrMnuPath As String
        Dim StrMnuName As String
        Dim MnuPath As String
        Dim strMenutype As String
        Dim StrScript As String
        Try
            DsMnuDetl = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Session("evUsrId"), Session("evJobRole"))
            If DsMnuDetl.Tables.Count > 0 AndAlso DsMnuDetl.Tables(0).Rows.Count > 0 Then
                With DsMnuDetl.Tables(0).Rows(0)
                    MnuPath = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String") + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String") + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String") + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String")
                    StrMnuName = FnChkDBNull(.Item("link"), "String")
                    strMenutype = FnChkDBNull(.Item("MnuType"), "String")
                    If strMenutype = "M" Then
                        StrMnuPath = StrMnuName
                    Else
                        StrMnuPath = StrMnuName & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If
                    ' As in ProcBtnUp, puts back the page's own hidden value after the target's
                    ' values have been read.
                    HdnPageQryStrVal.Value = MnuPath
                End With
                StrScript = "<SCRIPT language='javascript'>FnLinkUp('" + StrMnuPath + "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", StrScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Stores ColnEntVar in Session under the screen id plus "EntColl", e.g. screen "S01" gives key
    ''' "S01EntColl". Each screen therefore keeps its own slot within one user session.
    ''' HdnPageQryStrVal must already hold the screen id, or the key is built from the wrong value.
    ''' Both branches end with the key holding ColnEntVar.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim strScrId As String
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID)
            If (Session(strScrId + "EntColl") Is Nothing) Then
                Session.Add(strScrId + "EntColl", ColnEntVar)
            Else
                Session.Item(strScrId + "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The reading counterpart of AsgnEntColintoStorage, using the same "EntColl" key. When nothing
    ''' is stored, it rebuilds the collection from Session and the hidden field, so ColnEntVar is
    ''' set by either branch.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim strScrId As String
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID)
            If (Session(strScrId + "EntColl") IsNot Nothing) Then
                ColnEntVar = Session.Item(strScrId + "EntColl")
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Stores dsFlds in Session under the screen id plus "Dsflds", following the same per-screen
    ''' key pattern as the entity collection.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim strScrId As String
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID)

            '///Session Variable of DsFlds Added
            If (Session(strScrId + "Dsflds") Is Nothing) Then
                Session.Add(strScrId + "Dsflds", dsFlds)
            Else
                Session.Item(strScrId + "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Unlike GetEntColFrmStorage, this has no fallback: when nothing is stored, dsFlds keeps
    ''' whatever value it already had.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim strScrId As String
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID)

            '///Session Variable of DsFlds Retrieved
            If (Session(strScrId + "Dsflds") IsNot Nothing) Then
                dsFlds = Session.Item(strScrId + "Dsflds")
            End If

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Resets the page header state on each call. It picks the language, shows the dates, clears
    ''' the modify status and reads the screen type from the query string.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Try
            '*******************  Setting The Page Language ********
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If

            '*********Set The Business Date *************
            tdBusDt.InnerText = Session("evBusnsDt")

            '*********Set up panel ******
            sbDatePnl.InnerText = Now.Date

            '*********Initialize The Modification Mode ********
            FnRecModifyStatus(False)

            '********** Screen Type Query String Value Retrieval *******
            StrScrType = Request.QueryString("SCRTYP")

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Copies the menu and screen ids out of the composite hidden field into their own hidden
    ''' fields, and fills the header labels from Session.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            '********* Page Query String Hidden Fields Copy to Page Hidden Fields *******
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName)
            ' The "&" operator turns a missing Session value into an empty string. A missing
            ' evBnkName therefore shows "-BranchName".
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID)

            '*********** Menu Name Display With Menu Trail ***
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)

            '******** Display Of Branch'Bank In Header From Session Var *********
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            ' For example, evUsrId "U1" and evJobRole "R2" display as "U1[R2]".
            LBLCmpName.Text = Session("evCmpName")
            '******* Display Product Description In Header From Session Var ********************
            tdPrdDesc.InnerText = Session("evPrdDesc")

            '********* Display user id and job role in Header
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Saves as draft. Only the exact result "-1" counts as success; any other result shows the
    ''' ToolTxt message with False and returns before reloading. On success, the method reloads from
    ''' the DataSet, records the toolbar change, sets both clear flags, marks HdnErrMsgTxt "-1" and
    ''' shows message code "F".
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim strMsgInDraft As Object
            strMsgInDraft = FnSaveValues()
            If strMsgInDraft <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            ' Each success prepends one segment: ToolTxt "Save" with an existing value "A#B" gives
            ' "Save#A#B".
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ' ViewState keeps these flags across postbacks. Save-type actions set them True, while
            ' the history, draft-fetch and unauthorised fetches set them False.
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("F", True)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads history values through the same success test. On success it sets both clear flags
    ''' False, calls FnShowNonKeyFlds(False, True), enables buttons and focuses txtGetIt. It shows
    ''' no success message and leaves HdnErrMsgTxt untouched.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim strMsgInProcHist As Object
            strMsgInProcHist = FnGetHistoryValues()
            If strMsgInProcHist <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()

            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, True)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Matches ProcGetHistoryAction except that it passes True as the first FnShowNonKeyFlds
    ''' argument and sets no focus.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim strMsgInProcDraft As Object
            strMsgInProcDraft = FnGetDraftValues()
            If strMsgInProcDraft <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads unauthorised values. Besides the steps the other fetch actions share, it passes False
    ''' to FnShowNonKeyFlds twice and to both key-enabling calls, so key and sub-key controls are
    ''' disabled.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim strMsgInProcUNA As Object
            strMsgInProcUNA = FnGetUnauthorised()
            If strMsgInProcUNA <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, False)
            FnEnableKeyCtls(False)
            FnEnableSubKeyCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Approve, reject and confirm all call FnSaveValues and run identical steps; they differ only
    ''' in the message code passed at the end, "AP" here.
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim strMsgInApprove As Object
            strMsgInApprove = FnSaveValues()
            If strMsgInApprove <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("AP", True)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as ProcApprovalAction, ending with message code "R".
    ''' </summary>
    Private Sub ProcRejectAction()
        Try
            Dim strMsgInProcReject As Object
            strMsgInProcReject = FnSaveValues()
            If strMsgInProcReject <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("R", True)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as ProcApprovalAction, ending with message code "CN".
    ''' </summary>
    Private Sub ProcConfirmAction()
        Try
            Dim strMsgInProcConf As Object
            strMsgInProcConf = FnSaveValues()
            If strMsgInProcConf <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("CN", True)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' On success this only marks HdnErrMsgTxt and shows code "E". It does not reload from the
    ''' DataSet, touch the toolbar field or change the clear flags.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim strMsgInProcExecute As Object
            strMsgInProcExecute = FnExecuteValues()
            If strMsgInProcExecute <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("E", True)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' After FnPrintValues succeeds, takes the URL from the first row of the TBLCONTROLDEF table in
    ''' dsFlds and passes it to ProcGenerateRpt. dsFlds must hold that table with at least one row,
    ''' or Rows(0) throws and the exception is rethrown.
    ''' </summary>
    Private Sub ProcPrintAction()
        Try
            Dim strMsgInProcPrint As Object
            strMsgInProcPrint = FnPrintValues()
            If strMsgInProcPrint <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(.Item("URL"))
            End With
            FnFocusToFirstCtl()
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Deletes, then reloads and shows code "D". Unlike the save actions, it leaves the ClrKeyFlds
    ''' and ClrNonKeyFlds ViewState flags at whatever an earlier request set.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim strMsgInProcDelete As Object
            strMsgInProcDelete = FnDeleteValues()
            If strMsgInProcDelete <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("D", True)

        Catch
            Throw
        End Try
    End Sub


End Class
End Namespace

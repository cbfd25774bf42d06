' Code-behind helpers for a screen page: they keep the screen context, run the Get Draft, History
' and Get Unauthorised toolbar actions, handle Get-It navigation, read and update name/value
' entries in ColnEntVar, and turn an ERRMSG XML string into a client-side message box. The screen
' context lives in HdnPageQryStrVal as four pipe-separated parts in the order MID|SCR|MPT|ACR.
' FnRetPageHdnVal reads one part by its 1-based position. FnInitScrSessions has to fill that field
' before the toolbar and Get-It code read it. StrRtnErrMsg is parsed by FnShowMsgPage with the XML
' helpers, and its last shown value is kept in ViewState.
Imports System.Xml
Imports System.Web.UI.HtmlControls
Imports THEMEPROCBSFRW.FRW

Namespace WELNONO
Partial Public Class UL_OTSDetail_Add
    Inherits System.Web.UI.Page
#Region "Variable Declaration"

    'This class variable will return Language.
    'This class variable will return error message.
    'This class instance is used for auditing the screen.
    'This boolean variable indicates whether the page is a child page.
    'This boolean flag is used if the page has child page.

    Private Function FnInitScrSessions()
        ' Rebuilds the context string, part by part. A non-empty query-string value wins;
        ' otherwise the part already stored on the page is kept. VB string comparison treats a
        ' missing (Nothing) query item as equal to "", so an absent key also falls back to the
        ' stored part.
        Try
            Dim strScrArr As String
            strScrArr = Me.HdnPageQryStrVal.Value
            ' The original field value was copied to strScrArr first, because HdnPageQryStrVal is
            ' overwritten here and the fallbacks below still need the old parts.
            If Request.QueryString.Item("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString.Item("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(strScrArr, TTENUM.HdnPageQryStrVal.PageName) & "|"
            End If
            If Request.QueryString.Item("SCR") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString.Item("SCR") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(strScrArr, TTENUM.HdnPageQryStrVal.PageID) & "|"
            End If
            If Request.QueryString.Item("MPT") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString.Item("MPT") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(strScrArr, 3) & "|"
            End If
            If Request.QueryString.Item("ACR") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString.Item("ACR")
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(strScrArr, 4)
            End If
            ' The fourth part (the ACR access-rights value) is copied to HdnStrTag only when it is
            ' non-empty, so an empty result leaves HdnStrTag as it was.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Positions are 1-based. For "M1|S1|P|R", position 4 gives "R", and position 5 gives ""
    ''' because the split yields only 4 elements.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim strArr(4) As String
            strArr = Split(Value, "|")
            ' A position of 0 passes this test but then indexes element -1, which throws and is
            ' rethrown.
            If strArr.Length >= ForMenuOrScreenOrPathOrRights Then
                Return (strArr(ForMenuOrScreenOrPathOrRights - 1))
            Else
                Return ("")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    '-------------------------------------------------------------------------------------------------
    ' Procedure Name    :   FnGHUToolBarAction
    ' Description       :   The common flow of code for Get Draft, History and Get Unathorised is written here.
    '-------------------------------------------------------------------------------------------------
    '   Inputs          Parameter Name                  Data Type           Description
    '                   Action                          String              Action.
    '   Returns         Data Type
    '                   Object
    '-------------------------------------------------------------------------------------------------
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        ' Runs the shared flow for the toolbar codes "G", "H" and "U" held in ToolTxt. Each branch
        ' audits the action, then either redirects to StrAddPageName or runs the matching action
        ' procedure in place. Any other ToolTxt value does nothing.
        Try
            Dim strAccRights, strMnuId, strMenuPath, strUrl, strScrName As String
            strMnuId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName)
            strScrName = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID)
            strMenuPath = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            strAccRights = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4)
            ' ToolTxt is trimmed before it is compared, so surrounding spaces don't stop a match.
            If ToolTxt.Value.Trim = "G" Then
                ' When called from the message flow (blnFrmShowMsg True), the audit entry is
                ' skipped, so the action is not audited a second time.
                If Not blnFrmShowMsg Then
                    'Call to audit for Get Draft.
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' When evOprtnTag is "V", the action is handed to another page. The chosen action
                ' letter is recorded in Session under the screen name plus "CALLED", the tag is
                ' switched, and the collections are saved before the redirect.
                ' HttpSessionState.Add replaces an existing value under the same key.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScrName & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    'Call to Adding EntireColl into Storage
                    Call AsgnEntColintoStorage()
                    'Call to adding field DS into Session
                    Call AsgnDsfldsintoSession()
                    'Checking for the Child Page and incase of Child page we are adding CHILD=YES in Query string.
                    If IsChildPage Then
                        ' The query string carries the same four context parts plus SCRTYP, and
                        ' CHILD=YES is added only for a child page. Redirect with False does not
                        ' end the response, so the rest of the method still runs.
                        strUrl = StrAddPageName & "?ACR=" & strAccRights & "&MID=" & strMnuId & "&SCR=" & strScrName & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES"
                        Response.Redirect(strUrl, False)
                    Else
                        strUrl = StrAddPageName & "?ACR=" & strAccRights & "&MID=" & strMnuId & "&SCR=" & strScrName & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType
                        Response.Redirect(strUrl, False)
                    End If

                Else
                    ' When the tag is not "V", the action runs on this page. The tag is changed
                    ' before ProcGetDraftAction and before the storage calls.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    'Call to Adding EntireColl into Storage
                    Call AsgnEntColintoStorage()
                    'Call to adding field DS into Session
                    Call AsgnDsfldsintoSession()
                End If

            ElseIf ToolTxt.Value.Trim = "H" Then
                If Not blnFrmShowMsg Then
                    'Call to audit for History.
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScrName & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    'Call to Adding EntireColl into Storage
                    Call AsgnEntColintoStorage()
                    'Call to adding field DS into Session
                    Call AsgnDsfldsintoSession()
                    'Checking for the Child Page and incase of Child page we are adding CHILD=YES in Query string.
                    If IsChildPage Then
                        strUrl = StrAddPageName & "?ACR=" & strAccRights & "&MID=" & strMnuId & "&SCR=" & strScrName & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES"
                        Response.Redirect(strUrl, False)
                    Else
                        strUrl = StrAddPageName & "?ACR=" & strAccRights & "&MID=" & strMnuId & "&SCR=" & strScrName & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType
                        Response.Redirect(strUrl, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    'Call to Adding EntireColl into Storage
                    Call AsgnEntColintoStorage()
                    'Call to adding field DS into Session
                    Call AsgnDsfldsintoSession()
                End If

            ElseIf ToolTxt.Value.Trim = "U" Then
                If Not blnFrmShowMsg Then
                    'Call to audit for Unauthorised.
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScrName & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    'Call to Adding EntireColl into Storage
                    Call AsgnEntColintoStorage()
                    'Call to adding field DS into Session
                    Call AsgnDsfldsintoSession()
                    'Checking for the Child Page and incase of Child page we are adding CHILD=YES in Query string.
                    If IsChildPage Then
                        strUrl = StrAddPageName & "?ACR=" & strAccRights & "&MID=" & strMnuId & "&SCR=" & strScrName & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES"
                        Response.Redirect(strUrl, False)
                    Else
                        strUrl = StrAddPageName & "?ACR=" & strAccRights & "&MID=" & strMnuId & "&SCR=" & strScrName & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType
                        Response.Redirect(strUrl, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    'Call to Adding EntireColl into Storage
                    Call AsgnEntColintoStorage()
                    'Call to adding field DS into Session
                    Call AsgnDsfldsintoSession()
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Handles the Get-It box. It looks up the typed code for this screen and the user's job role,
    ''' then opens the target screen in a new window or redirects to it.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim strGetItVal, strScrId As String
            Dim ColValues As Collection
            Dim PrevScreenName As String
            ' The typed code is upper-cased before the lookup, so matching does not depend on the
            ' case the user typed.
            strGetItVal = Request.Form.Item("txtGetIt").ToUpper
            'Calling Getit common functionality
            strScrId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID)
            ColValues = objUIFunctions.FnGetItCommon(strGetItVal, strScrId, Session("evUsrId"), Session("evJobRole"))
            ' A Nothing result means the lookup gave nothing usable. Focus goes back to the Get-It
            ' box and no navigation happens.
            If IsNothing(ColValues) Then
                SetFocus("txtGetIt")
                Exit Function
            Else
                Session("BtnTriggered") = "btnGetIt"
                ' -1 is VB's numeric True, so only a lookup that found values goes on to navigate.
                If ColValues("HasValues") = -1 Then
                    ' The page's own context is saved here, because the hidden field is briefly
                    ' overwritten with the target screen's MID|SCR|MPT|ACR parts.
                    PrevScreenName = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = ColValues("MnuId") + "|"
                    HdnPageQryStrVal.Value += ColValues("ScreenId") + "|"
                    HdnPageQryStrVal.Value += ColValues("MenuPath") + "|"
                    HdnPageQryStrVal.Value += ColValues("AccessRights")
                    ' The target screen's "CALLED" session entry holds acronym, screen type, mode
                    ' and key fields joined by StrSeperator, for example "ACR1" & sep & "N" & sep
                    ' & "V" & sep & "K1". The mode is also stored on its own under "PrntTlBarAXN".
                    Session.Item(ColValues("ScreenId") & "CALLED") = ColValues("ScrAcronym") + StrSeperator
                    Session.Item(ColValues("ScreenId") & "CALLED") += ColValues("ScrType") + StrSeperator
                    Session.Item(ColValues("ScreenId") & "CALLED") += ColValues("Mode") + StrSeperator
                    Session.Item(ColValues("ScreenId") & "CALLED") += ColValues("KeyFields")
                    Session.Item(ColValues("ScreenId") & "PrntTlBarAXN") = ColValues("Mode")
                    ' With SplitLength above 1, screen types "EV" and "N" open PageType in a new
                    ' window through a startup script, and "EV" also sets evScrType. Every other
                    ' type, and every case with SplitLength of 1 or less, redirects.
                    If ColValues("SplitLength") > 1 Then
                        Select Case UCase(ColValues("ScrType"))
                            Case "EV"
                                Session("evScrType") = "EV"
                                RegisterStartupScript("OpenNewWindow", ColValues("PageType"))
                            Case "N"
                                RegisterStartupScript("OpenNewWindow", ColValues("PageType"))
                            Case Else
                                Response.Redirect(ColValues("PageType"), False)
                        End Select
                    Else
                        Response.Redirect(ColValues("PageType"), False)
                    End If
                    ' The redirects do not end the response, so this line still runs and puts back
                    ' the page's own context saved above.
                    HdnPageQryStrVal.Value = PrevScreenName
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Updates every entry whose NAME matches, not only the first. With no match, nothing changes.
    ''' There is no Nothing check on ColnEntVar here, so a Nothing array makes UBound throw.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        'This function updates the INNERTEXT value of the matching entry in ColnEntVar.
        Try
            Dim i As Integer
            For i = 0 To UBound(ColnEntVar)
                If ColnEntVar(i)("NAME") = ItemName Then
                    Dim TempVal As Object
                    TempVal = ColnEntVar(i)("INNERTEXT")
                    ' A VB Collection item can't be reassigned by key, so INNERTEXT is removed and
                    ' added again. The re-added item goes to the end of that entry's collection.
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append = True Then
                        ' Append concatenates onto the old value, for example "AB" with "C" gives
                        ' "ABC". Without Append, the old value is replaced.
                        ColnEntVar(i).Add(TempVal + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns INNERTEXT of the first entry whose NAME matches. It returns "" when ColnEntVar is
    ''' Nothing or when no entry matches.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        'This function returns the INNERTEXT value of the matching entry in ColnEntVar.
        Try
            FnRtnColValue = ""
            If IsNothing(ColnEntVar) = False Then
                Dim i As Integer
                For i = 0 To UBound(ColnEntVar)
                    If ColnEntVar(i)("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(i)("INNERTEXT")
                        Exit Function
                    End If
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the ERRMSG root has at least one direct child element named MsgType, and
    ''' the default False otherwise. Callers upper-case both the XML and the name, so the match
    ''' ignores the case of the stored message. A root other than ERRMSG leaves XElmt as Nothing,
    ''' and the count then throws.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim XDOC As XmlDocument
            Dim XElmt As XmlNode
            XDOC = New XmlDocument
            XDOC.XmlResolver = Nothing
            XDOC.LoadXml(StrXML)
            XElmt = XDOC.SelectSingleNode("ERRMSG")
            Dim intCnt As Integer
            intCnt = XElmt.SelectNodes(MsgType).Count
            If intCnt > 0 Then
                Return True
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies the button type, default focus and default event from ERRMSG/MSGBOXSET into the ByRef
    ''' arguments. FnShowMsgPage calls this only when MSGBOXSET exists. A missing BTNTYPE, DEFFOCUS
    ''' or DEFEVENT child still throws on InnerText.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            'load settings for the message box from xml
            Dim oNode As XmlNode, oSubNode As XmlElement
            oNode = XDoc.SelectSingleNode("ERRMSG")
            oSubNode = oNode.Item("MSGBOXSET")

            StrBtnType = oSubNode.Item("BTNTYPE").InnerText
            StrDefFocus = oSubNode.Item("DEFFOCUS").InnerText
            StrDefEvent = oSubNode.Item("DEFEVENT").InnerText

            oSubNode = Nothing
            oNode = Nothing
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Shows StrRtnErrMsg to the user. Box settings come from the XML when present, otherwise from
    ''' the action code. The box is then registered as a startup script, or, for an edit action with
    ''' an empty message, the data is reloaded instead.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim XDoc As XmlDocument
            Dim oNode As XmlNode
            Dim strScript As String
            Dim StrBtnType, StrDefFocus, StrDefEvent, strSaveMsg As String
            XDoc = New XmlDocument
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrRtnErrMsg)
            oNode = XDoc.SelectSingleNode("ERRMSG")
            'Loading the message box settings when the message carries them
            If oNode.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XDoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                ' Action codes outside these lists leave the three settings as Nothing. They then
                ' concatenate into the script as empty text.
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", _
                    "U", "PB", "Z", "AP", "P"
                        StrBtnType = "ok"
                        StrDefEvent = "ok"
                        StrDefFocus = "ok"
                    Case "C", "A", "E"

                        ' For "C", "A" and "E", a message holding BRExceptions gets resource P038
                        ' appended to its MSGVALUE and becomes a yes/no box. Its default event is
                        ' "yes" but focus starts on "no".
                        If FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("BRExceptions")) Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            StrBtnType = "yesno"
                            StrDefEvent = "yes"
                            StrDefFocus = "no"
                        Else
                            StrBtnType = "ok"
                            StrDefEvent = "ok"
                            StrDefFocus = "ok"
                        End If
                    Case "CN"
                        ' For "CN" on a page with a child page, resource P039 is carried as the
                        ' last FnDispMsg argument and the box is yes/no. Otherwise strSaveMsg
                        ' stays Nothing and is passed as empty text.
                        If blnHasChildPage Then
                            strSaveMsg = objTdll.FNReadResource("P039", strlang, "MSG")
                            StrBtnType = "yesno"
                            StrDefEvent = "yes"
                            StrDefFocus = "yes"
                        Else
                            StrBtnType = "ok"
                            StrDefEvent = "ok"
                            StrDefFocus = "ok"
                        End If
                End Select
            End If

            ' An "E" action with an empty MSGVALUE shows no box. It calls FnRetriveFromDs instead,
            ' and ViewState("StrRtnErrMsg") is left unchanged.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                Call FnRetriveFromDs()
            Else
                ' The XML string is placed inside a single-quoted JavaScript literal as the first
                ' argument of FnDispMsg.
                strScript = "<SCRIPT language='javascript'>FnDispMsg('" & StrRtnErrMsg & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefEvent & "','" & StrDefFocus & "','" & strSaveMsg & "');"
                ' A Process message is looked for only after a toolbar action, and it takes
                ' precedence over Validations through the ElseIf. That case adds a call to
                ' FnAfterTBaction with the screen mode.
                If (AfterTbAction = True And FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Process"))) Then
                    Dim strMode As String
                    ' Mode comes from ViewState ScrType when set. Otherwise it is "Y" for a page
                    ' with a child page and "N" for one without, and it is also written to
                    ' HdnScrType.
                    If Not ViewState("ScrType") = Nothing Then
                        strMode = ViewState("ScrType")
                    Else
                        If blnHasChildPage Then
                            strMode = "Y"
                        Else
                            strMode = "N"
                        End If
                    End If
                    Me.HdnScrType.Value = Trim(strMode)
                    strScript &= "FnAfterTBaction('" + Trim(strMode) + "');"
                ElseIf FnIsMsgTypeExist(UCase(StrRtnErrMsg), UCase("Validations")) Then
                    ToolTxt.Value = ViewState("PreTBAction")
                    Dim strMode As String
                    If Not ViewState("ScrType") = Nothing Then
                        strMode = ViewState("ScrType")
                    Else
                        If blnHasChildPage Then
                            strMode = "Y"
                        Else
                            strMode = "N"
                        End If
                    End If
                    Me.HdnScrType.Value = Trim(strMode)
                    strScript &= "objTB.Build('" + Trim(strMode) + "');objTB.fnChangeTBBtn('" + Trim(strMode) + "');"
                End If
                strScript &= "</SCRIPT>"
                ' The script is registered under the key "ErrorMsg". Page.RegisterStartupScript
                ' ignores a second registration with the same key in one request.
                RegisterStartupScript("ErrorMsg", strScript)
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Sets the first element named TagName anywhere in the document and returns the whole document
    ''' re-serialised.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim objXmlDoc As XmlDocument = New XmlDocument()
            objXmlDoc.XmlResolver = Nothing
            objXmlDoc.LoadXml(XMLStr)
            Dim oNode As XmlElement
            ' GetElementsByTagName matches names case-sensitively and searches at any depth. A
            ' missing tag gives Nothing, and the assignment below then throws.
            oNode = CType(objXmlDoc.GetElementsByTagName(TagName).Item(0), XmlElement)
            ' The existing text is read from MSGVALUE, and the only call here also targets
            ' MSGVALUE, so the net effect is appending. For example, "Rule failed." plus the
            ' resource text gives "Rule failed." followed by that text. Because the result goes
            ' into InnerXml, the appended value is parsed as markup.
            oNode.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value

            Return objXmlDoc.InnerXml
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads the first element named TagName anywhere in the XML, case-sensitively.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim objXmlDoc As XmlDocument = New XmlDocument()
            Dim objXmlNode As XmlNodeList
            objXmlDoc.XmlResolver = Nothing
            objXmlDoc.LoadXml(Str)
            objXmlNode = objXmlDoc.GetElementsByTagName(TagName)
            If objXmlNode.Count > 0 Then
                ' InnerXml keeps child markup and escaped characters, e.g. "&amp;" stays as it is.
                ' Gives "" when the tag is absent.
                Return objXmlNode(0).InnerXml
            Else
                Return ""
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Passes the session's UNQID with the screen id and key fields to objUIFunctions, and returns
    ''' the array it gives back. The local three-element array is replaced by that result.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Dim arrCollGetUnAuth(2) As String
            Dim strUnqId As String
            strUnqId = Session("UNQID")
            arrCollGetUnAuth = objUIFunctions.FnGetUnAuthorizedId(strUnqId, ScrId, KeyFields)
            Return arrCollGetUnAuth
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace

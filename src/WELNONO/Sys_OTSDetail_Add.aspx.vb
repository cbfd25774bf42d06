' Server-side code for a detail entry form, built on shared page helpers that are called here.
' Page_Load checks the session and the user's menu rights. On first load it builds or restores the
' field dataset and entity collection, fills captions and the status dropdown, and resumes a
' parent or child navigation flagged in Session. On postback it restores the caption XML and
' schema from ViewState. State moves between requests through Session keys prefixed with the page
' id, ViewState entries, and hidden fields such as ToolTxt, which holds the current toolbar action
' letter. The hidden-button handlers share one pattern: call a rule function and show a message
' page unless it returns "-1".
Option Strict Off
Option Explicit On

Imports System.Xml
Imports THEMEPROCBSFRW.FRW.TTErrorHandler
Imports THEMEPROCBSFRW.FRW.TTDate

Namespace WELNONO
Partial Public Class UL_OTSDetail_Add
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Cleared in Page_Unload along with the other per-request references.
    ''' </summary>
    Dim ObjTHEMEPROCBS As WELNONO.DAL_THEMEPROCBS.clsTHEMEPROCBS

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        Dim str As String
        Dim strvalues() As String
        Dim user_scripts As String
        Dim strCaption As String
        Dim xmlDoc As XmlDocument
        Dim StrTBAction As String
        Dim objNew As Object
        Try
            ' Session.Timeout is in minutes, so the client timer gets milliseconds: a 20 minute
            ' timeout gives 20*60*1000 = 1200000 ms before FnSessionEnded runs.
            str = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & (Session.Timeout * 60 * 1000) & ")</script>"
            RegisterStartupScript("SessionExp", str)

            ' With Option Strict Off, a missing session value compares equal to "", so an expired
            ' session also goes to the login page.
            If Session("evUsrId") = "" Then
                user_scripts = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", user_scripts)
                Exit Sub
            End If
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = Me.ViewState("IsChildPage")

            End If

            Session("UNQID") = Session.SessionID

            'Security Check for particular menu Operation
            strvalues = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID), Format(Now.Date(), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), Session("evBrId"), Session("evJobRole"), StrErrMsg)
            ' The rights check returns "-1" in element 0 when access is allowed; element 1 carries
            ' the message that is shown otherwise.
            If strvalues(0) <> "-1" Then 'User not Authorised
                ' The first refusal marks the page and shows the message page. A later postback
                ' that is refused again finds the mark and moves up a level instead of showing the
                ' message a second time.
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                Else

                    'Posted the Values in the Page
                    Me.ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = strvalues(1)
                    FnShowMsgPage("PB", False) '//In the pop up of the page Close and clear the Session.
                End If
                Exit Sub
            End If
            ' The screen type is a one-time handoff: it is copied into ViewState and a hidden
            ' field, then cleared from Session so later pages do not see it.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                Me.ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))
            End If
            GetEntColFrmStorage()
            ProcRefreshSessions()  'Generic function to be called in all the forms
            'Code to avoid the pressing of the Cancel Button and clicking of the Back Button
            If Not IsPostBack Then
                'Showing the Parent and Close Btn
                If IsChildPage = False Then
                    BtnParent.Visible = False
                End If
                BtnClose.Visible = False

                ' An operation tag starting with "V" is view mode, which reuses the dataset
                ' already in Session. Other modes build a new dataset and entity collection.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then


                    'Create the dsFlds dataset 
                    FnInitDataset()
                    'Creates the Ent Coll
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()

                End If


                ProcAsgnEntValues()
                StrXmlCaption = FnXMLforCaption()
                xmlDoc = New XmlDocument
                xmlDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmlDoc)
                StrXmlCaption = xmlDoc.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption


                Me.ViewState("StrXmlCaption") = StrXmlCaption
                ' The dataset schema is kept the same way, so objOMan receives both caption and
                ' schema on every request.
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema
                'Audit 
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date(), Global_asax.DateFormat), "PageLoad")
                strCaption = Format(TTDProposaldt.Text, Global_asax.DateFormat)
                strCaption = Format(TTDSanctionDt.Text, Global_asax.DateFormat)
                strCaption = Format(TTDClosedDt.Text, Global_asax.DateFormat)

                'CODE FOR FILLING DROPDOWNS STARTS HERE **********************************************************


                FnFillcombo(CBOOTSStatus, "OTSSTAT")

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If
                'For AutoGet
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()  'code moved to existing GetItAction function to bring Execute Query button functionality
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs") ' To remove the Parent Ids when clicking on Child Btn
                        ' The toolbar action saved for this page id says which mode to resume.
                        ' With none saved, the rest of first-load setup and the final state save
                        ' are skipped.
                        StrTBAction = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID) & "PrntTlBarAXN")
                        If StrTBAction = "" Then
                            Exit Sub
                        End If

                        ' The operation tag must change before the entity collection and dataset
                        ' are reloaded, so the later steps run in the resumed mode.
                        FnChangeColValues("evOprtnTag", StrTBAction, False)
                        GetEntColFrmStorage()

                        GetDsfldsFrmSession()
                        'code inserted to retrieve the dataset from Session when child page triggered Cancel. and Retain ToolTxt value
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID) & "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = Session("Dsflds")
                        Session.Remove("Dsflds")

                        FnRetriveFromDs()
                    End If
                End If
                ' Outside view mode, a child page shows the Parent button and rebuilds its dataset
                ' from session values. A top-level page shows Close and cancels when no action (""
                ' ) or the reset action "Z" is pending.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    If IsChildPage Then
                        BtnParent.Visible = True

                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ProcCancelAction()
                        End If
                    End If
                    objNew = FnPageInitFuncs()

                    ' Any result other than "-1" from the page-init rules shows the message page
                    ' for the current mode letter and stops setup. IsFromPostBack makes the next
                    ' error-reply postback move up a level.
                    If Not objNew = "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()
                    'to change the value of the HdnTlbrChange
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    ' Remembers the task group set during init as the default for later requests.
                    Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")
                End If
            Else
                ' Postback path: rebuilds the manager's caption and schema from ViewState, then
                ' reloads the entity collection and dataset that the previous request stored.
                StrDetXmlSchema = Me.ViewState("StrDetXmlSchema")
                StrXmlCaption = Me.ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()

            End If
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            ' Every handler here reacts to an error the same way: publish it, store a user message
            ' in Session, and redirect to the shared error page.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.PreRender
        'Put user code to initialize the page here
        Try
            Dim strcode As String
            Dim StrPageName As String
            'Do not Add Code in this event , as this event & page will be invoked twice( due to Response.Redirect)
            StrPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID)
            ' The per-page action and "CALLED" keys are removed only on first load, after
            ' Page_Load has used them, so a later fresh visit does not resume an old action.
            If Not IsPostBack Then
                If Not Session(StrPageName & "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(StrPageName & "PrntTlBarAXN")
                End If
                If Not Session(StrPageName & "CALLED") Is Nothing Then
                    Session.Remove(StrPageName & "CALLED")
                End If
            End If
            'Called in Prerender event to avoid the event set focus not working issue when page is loaded first time
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If

            ' The stored task group is registered again on every render because startup scripts
            ' last for one response only.
            If Me.ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False)
            End If
            strcode = "<script language=JavaScript>"
            strcode = strcode & "fnOnProcessEnd();"
            strcode = strcode & "<" & "/script>"
            RegisterStartupScript("OnProcessEnd", strcode)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    ''' <summary>
    ''' ToolTxt holds the action letter set by the client toolbar; it is trimmed before being
    ''' dispatched.
    ''' </summary>
    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            'Called the FnToolbar Functions
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' This is one instance of the custom-event pattern. When the event rules fail, the message is
    ''' shown, and IsFromEvent stores "True#btnHidden" so the error reply can restore focus to this
    ''' button.
    ''' </summary>
    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Dim objNew As Object
        Dim StrBndry As String
        Try
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            objNew = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If Not objNew = "-1" Then
                Me.ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If

            FnRetriveFromDs()
            FnAssgnSessValFrmOM()
            ' A non-empty evOMSplValue holds a script that the rules produced, and it is emitted
            ' as a startup script.
            If FnRtnColValue("evOMSplValue") <> "" Then
                StrBndry = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", StrBndry)
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' The value "1" in the error field means the reply resets both the current and
            ' previous toolbar actions to "Z" and then returns to the previous action.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim(), False)
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' The flag is set after ProcBtnUp so that Page_Load on the page that loads next resumes the
    ''' saved parent action.
    ''' </summary>
    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the user's reply to a message page. HdnErrMsgvalue carries the answer, such as "Y"
    ''' or "N", and the ViewState flags show which earlier step raised the message.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            Dim blnRetVal As Boolean
            blnRetVal = False
            Dim StrVal As String
            StrVal = HdnErrMsgvalue.Value
            ' A "Y" reply to a message of type BRExceptions allows an override. The previous
            ' action is applied again with overriding enabled, and the reply field is cleared so
            ' the override happens once.
            If StrVal = "Y" And FnIsMsgTypeExist(UCase(Me.ViewState("StrRtnErrMsg")), UCase("BRExceptions")) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim(), True)
                HdnErrMsgvalue.Value = ""

                Exit Sub
            ElseIf Me.ViewState("IsFromPostBack") = "True" Then
                ProcBtnUp()
                If IsChildPage Then
                    Session("BtnTriggered") = "BtnUp"
                End If
                Me.ViewState("IsFromPostBack") = "False"
                Dim strPageName As String
                strPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID)
                Session(strPageName & "EntColl") = Nothing
                Session(strPageName & "Dsflds") = Nothing
                Exit Sub
            ElseIf Not IsNothing(Me.ViewState("IsFromEvent")) Then
                Dim arr() As String
                ' The flag has the form "state#control". "True#btnHidden" splits into two parts,
                ' giving state "True" and focus on btnHidden. A single part such as "False" keeps
                ' the flag as "False", so the normal reply path below runs.
                arr = Me.ViewState("IsFromEvent").Split("#")
                Select Case arr.Length
                    Case 0
                        Me.ViewState("IsFromEvent") = "False"
                    Case 1
                        Me.ViewState("IsFromEvent") = arr(0)
                    Case 2
                        Me.ViewState("IsFromEvent") = arr(0)
                        SetFocus(arr(1))
                End Select
            End If
            If Me.ViewState("IsFromEvent") <> "True" Then


                'Validation has been change to F5 server validation process
                If ToolTxt.Value = "C" Then
                    If FnIsMsgTypeExist(UCase(Me.ViewState("StrRtnErrMsg")), UCase("Process")) Then
                        If StrVal = "N" Then
                            blnRetVal = True
                        ElseIf blnHasChildPage Then
                            Me.ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                            Me.ViewState("PreTBAction") = "M"
                        End If
                    End If
                End If
                FnRetriveFromDs()
                If blnRetVal Then
                    Me.ViewState("PreTBAction") = "Z"
                    ProcCancelAction()
                ElseIf StrScrType = "V" And Me.ViewState("PreTBAction") = "V" Then
                    Me.ViewState("PreTBAction") = "Z"
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                    'to remove the ErrMsg textbox to appear on the parent page
                    FnToolbarActions(Me.ViewState("PreTBAction"), True)
                End If
                ' Whatever branch ran, the previous action is written back to both the operation
                ' tag and ToolTxt before the page returns to it.
                FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                ToolTxt.Value = Me.ViewState("PreTBAction")
                FnRecModifyStatus(True)
                FnChangeToPreTBAction()
            Else
                ' An event-sourced message only restores focus. The flag is reset so the next
                ' reply takes the normal path.
                Me.ViewState("IsFromEvent") = "False"
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' References are dropped at the end of each request; the state needed later has already been
    ''' saved to Session or ViewState.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Unload
        'Put user code to initialize the page here
        Try
            ActionTag = Nothing
            objErr = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
            strlang = Nothing
            dsXML = Nothing
            StrErrMsg = Nothing
            blnAllowOverride = Nothing
            StrRtnErrMsg = Nothing
            StrXmlCaption = Nothing
            StrDetXmlSchema = Nothing
            dsFlds = Nothing
            objAudTrl = Nothing
            objSecurity = Nothing
            ObjTHEMEPROCBS = Nothing
            objXmlMsg = Nothing
            ObjOmMgr = Nothing
            ColnEntVar = Nothing
            objOMan = Nothing
            IsChildPage = Nothing
            blnHasChildPage = Nothing
            StrOpenPageName = Nothing
            StrAddPageName = Nothing

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same rule-check pattern as btnHidden. On success, focus also returns to the button.
    ''' </summary>
    Private Sub BTNIRAnalysis_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNIRAnalysis.ServerClick
        Dim objNew As Object
        Try

            BTNIRAnalysis.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            objNew = FnUIEventRtnFuncs("BTNIRAnalysis", "ServerClick")
            If Not objNew = "-1" Then
                Me.ViewState("IsFromEvent") = "True#BTNIRAnalysis"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If

            FnRetriveFromDs()
            FnAssgnSessValFrmOM()
            If FnRtnColValue("evOMSplValue") <> "" Then
                Dim strSplValue As String
                strSplValue = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("BTNIRAnalysis", strSplValue)
            End If
            SetFocus("BTNIRAnalysis")

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
End Namespace

' Handles the toolbar actions of a page: cancel, clear, edit, add, opening a main page and opening
' a view page. It also has helpers that register client scripts, build a child menu from a dataset
' and assign captions. The edit, add and main-page handlers first call FnRetValues, and any result
' other than "-1" shows a message page for the trimmed ToolTxt and stops. Cancel, edit, add and
' view set the ViewState flags ClrKeyFlds and ClrNonKeyFlds, which ProcClearAction later reads to
' decide which control groups to clear. Scripts are registered under fixed keys such as "focus",
' and ProcClearAction checks that key before moving focus.
Imports System
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.DBNull

Imports THEMEPROCBSFRW.FRW

Namespace WELNONO
Partial Public Class UL_OTSDetail_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns the page to an empty state. It blanks the record status labels and their stored
    ''' column values, hides the child menu and drops the saved toolbar action. It then sets both
    ''' clear flags to True so a following ProcClearAction clears key and non-key controls. Parent
    ''' form controls are cleared only when this is not a child page.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            If IsChildPage = False Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If

            ' Each status value is blanked twice, once in the visible label and once through
            ' FnChangeColValues, so the screen and the stored column value stay in step.
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Xml2.Visible = False

            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' The Session key joins the page ID with "PrntTlBarAXN": page ID "S1" gives
            ' "S1PrntTlBarAXN", so each page keeps its own saved toolbar action.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID) & "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False)
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Clears key controls only when ClrKeyFlds is True, non-key controls only when ClrNonKeyFlds
    ''' is True, and clears the dataset in every case. Both branches skip the focus call when a
    ''' "focus" script is already registered, so the first focus request in a response is the one
    ''' that stays.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            ' A flag that was never set holds Nothing, which compares as False here, so that group
            ' is left as it is.
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If IsChildPage = False Then
                    FnClearParentFrmKeyCtls()
                End If
                If (Not IsStartupScriptRegistered("focus")) Then
                    FnFocusToFirstKCtl()
                End If
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If
                If (Not IsStartupScriptRegistered("focus")) Then
                    FnFocusToFirstCtl()
                End If
            End If
            FnClearDataset()

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads an existing record for editing once FnRetValues returns "-1". Both clear flags are set
    ''' to False so a later clear keeps the loaded record. Inputs are disabled again when
    ''' HDNDisableAll is "Y", while the buttons stay enabled.
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim strRtnVal As Object
            strRtnVal = FnRetValues()

            If strRtnVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                FnRetriveFromDs()

                ' With ToolTxt "E" and HdnDynTlBrChange "X", a modified record gives "E#D|Y:X" and
                ' any other gives "E#X". The new action is always put in front of the earlier
                ' value.
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#D|" + "Y" + ":" + HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                End If

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)

                If HDNDisableAll.Value = "Y" Then
                    FnEnableCtls(False)
                    FnEnableSubCtls(False)
                End If
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Prepares the page for a new record after the same FnRetValues check. Controls are cleared
    ''' before loading from the dataset so values from a previous record do not remain. ClrKeyFlds
    ''' False with ClrNonKeyFlds True means a later clear wipes only the non-key inputs and keeps
    ''' the key just entered.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim strRtnVal As Object
            strRtnVal = FnRetValues()
            If strRtnVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            Else
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If
                FnClearCtls()
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = True
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Opens another page with the current context. It reads the page name, the page ID and
    ''' positions 3 and 4 of HdnPageQryStrVal, checks FnRetValues, and stores entity columns and
    ''' dataset fields before redirecting. DoLdCMenu is "N" when the check fails and "Y" on the path
    ''' that redirects.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            Dim strSymRtn As Object
            Dim strMnuId As String
            Dim strSymFun As String
            Dim StrSymMainPurp As String
            Dim StrSymAcrId As String

            strMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName)
            strSymFun = FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID)
            StrSymMainPurp = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrSymAcrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            strSymRtn = FnRetValues()
            If strSymRtn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If

            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

            ViewState("DoLdCMenu") = "Y"

            If IsChildPage = True Then
                ' Redirect with False does not end the response, so the rest of the page lifecycle
                ' still runs. Example: page "P.aspx", ACR "A", MID "M", SCR "S", MPT "T" and type
                ' "N" give "P.aspx?ACR=A&MID=M&SCR=S&MPT=T&SCRTYP=N", plus "&CHILD=YES" on a child
                ' page.
                Response.Redirect(StrOpenPageName + "?ACR=" + StrSymAcrId + "&MID=" + strMnuId + "&SCR=" + strSymFun + "&MPT=" + StrSymMainPurp + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName + "?ACR=" + StrSymAcrId + "&MID=" + strMnuId + "&SCR=" + strSymFun + "&MPT=" + StrSymMainPurp + "&SCRTYP=" + StrScrType, False)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Shows a record read-only. ToolTxt becomes "V", the toolbar is rebuilt and the record is
    ''' loaded. Inputs and sub-controls are disabled while the buttons stay enabled, and focus is
    ''' sent to txtGetIt. Because SetFocus takes the "focus" key, a later ProcClearAction in the
    ''' same response leaves this focus in place.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, False)
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The toolbar id comes from ViewState("ScrType") when set, otherwise "Y" or "N" depending on
    ''' blnHasChildPage. The id is kept in HdnScrType and passed to objTB.Build and
    ''' objTB.fnChangeTBBtn. Example: no ScrType and no child page give "N", and the script builds
    ''' toolbar 'N'.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim strScptval As String
            Dim StrToolbarId As String
            If ViewState("ScrType") <> Nothing Then
                StrToolbarId = ViewState("ScrType")
            Else
                If blnHasChildPage = True Then
                    StrToolbarId = "Y"
                Else
                    StrToolbarId = "N"
                End If
            End If
            HdnScrType.Value = Trim(StrToolbarId)
            strScptval = "<SCRIPT language='javascript'>objTB.Build('" + Trim(StrToolbarId) + "');objTB.fnChangeTBBtn('" + Trim(StrToolbarId) + "');" + "</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", strScptval)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The script focuses the element only when it is not disabled. A second registration under the
    ''' same "focus" key in one response is ignored, so only the first focus request has effect.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strScptval As String
            strScptval = "<SCRIPT language='javascript'>if (document.getElementById('" + ctrl + "').disabled == false){document.getElementById('" + ctrl + "').focus()};</SCRIPT>"


            RegisterStartupScript("focus", strScptval)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Wraps the given script text in a script tag. Separate keys ("OMTask" normally,
    ''' "DefaultOMTask" when IsFromPB is True) let both kinds be registered in the same response
    ''' without one replacing the other.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim strScptval As String
            strScptval = "<SCRIPT language='javascript'>" + strTaskGroup + "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", strScptval)
            Else
                RegisterStartupScript("DefaultOMTask", strScptval)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Blanks seven control-setting columns in every TBLOMTASK row but keeps the rows themselves.
    ''' With an empty table the upper bound is -1 and the loop does not run.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            'clear all values from dataset
            Dim inti As Integer
            Dim intMaxRefDs As Integer
            Dim rowTblFld As DataRow
            intMaxRefDs = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            For inti = 0 To intMaxRefDs
                rowTblFld = dsFlds.Tables("TBLOMTASK").Rows(inti)
                rowTblFld("CTLID") = ""
                rowTblFld("ENABLE") = ""
                rowTblFld("VISIBLE") = ""
                rowTblFld("READONLY") = ""
                rowTblFld("ROWHIDE") = ""
                rowTblFld("CLEARCTL") = ""
                rowTblFld("FOCUSTOCTRL") = ""
                rowTblFld = Nothing
            Next

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' For each view row, the screen-id prefix and one separator character are cut from Name with
    ''' Mid, starting at the screen-id length plus 2. The DETAIL/Table entry with that PageCtlName
    ''' then gets the row's Value in its first PageCtlCaption. Rows with no matching entry, or with
    ''' no caption node, are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Dim imyRetNList As XmlNodeList
        Dim myXmlNd As XmlNode
        Dim i As Integer
        Dim intMaxRefDs As Integer
        Dim strCtrlName As String
        Try
            Dim strXPath As String
            ' Each Name is the screen id, a separator and the control name, e.g. "S1_ROI".
            strCtrlName = FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID)
            intMaxRefDs = DView.Count - 1
            For i = 0 To intMaxRefDs
                ' With screen id "S1" and Name "S1_ROI", Mid starts at position 4 and yields
                ' "ROI", giving DETAIL/Table[PageCtlName='ROI']/PageCtlName.
                strXPath = "DETAIL/Table[PageCtlName='" & Mid(DView(i)("Name"), strCtrlName.Length + 2) & "']" & "/PageCtlName"
                myXmlNd = xmlDoc.SelectSingleNode(strXPath)
                If Not IsNothing(myXmlNd) Then
                    imyRetNList = myXmlNd.ParentNode.SelectNodes("PageCtlCaption")
                    If imyRetNList.Count > 0 Then
                        imyRetNList.Item(0).InnerText = DView(i)("Value")
                    End If
                End If

            Next
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Fetches the child menu for the current user, job role and menu, renames its tables, links
    ''' them with nested relations and binds the resulting XML to Xml2. The menu is hidden when the
    ''' first table's first column is named "Exit" or the second table has no rows.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim i As Integer
            Dim strXmlMenu As String
            Dim objSqlDs As DataSet
            Dim CMRelation As DataRelation
            Dim StrMenuId As String
            Dim iCnt As Integer
            Dim j As Integer
            Dim xmlMenuDoc As New XmlDocument

            ' A non-empty MID in the query string is preferred; otherwise the page name from
            ' HdnPageQryStrVal is used.
            If Request.QueryString("MID") <> "" Then
                StrMenuId = Request.QueryString("MID")
            Else
                StrMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName)
            End If

            ' The first argument joins the user id, the page ID, today's date in
            ' Global_asax.DateFormat, two spaces and the time of day.
            objSqlDs = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID) + Format(Date.Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), StrMenuId, Session("evJobRole"))

            objSqlDs.DataSetName = "menubars"

            If objSqlDs.Tables.Count > 0 Then
                objSqlDs.Tables(0).TableName = "menus"
                If objSqlDs.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If

            If objSqlDs.Tables.Count > 1 Then
                If objSqlDs.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                objSqlDs.Tables(1).TableName = "items"
                ' Nested relations make GetXml write child rows inside their parent element
                ' instead of as separate lists.
                CMRelation = New DataRelation("items", objSqlDs.Tables(0).Columns(0), objSqlDs.Tables(1).Columns(0), True)
                objSqlDs.Relations.Add(CMRelation)
                CMRelation.Nested = True
            End If

            ' Every table from index 1 is renamed "items" plus its index, including table 1.
            ' Column 1 of each table is linked to column 0 of the next, so a chain of tables
            ' becomes a chain of nested levels.
            j = objSqlDs.Tables.Count - 1
            For i = 1 To j
                objSqlDs.Tables(i).TableName = "items" & i
                If i + 1 <= objSqlDs.Tables.Count - 1 Then
                    CMRelation = New DataRelation("items" & i, objSqlDs.Tables(i).Columns(1), objSqlDs.Tables(i + 1).Columns(0), True)
                    objSqlDs.Relations.Add(CMRelation)
                    CMRelation.Nested = True
                End If
            Next

            strXmlMenu = objSqlDs.GetXml

            If objSqlDs.Tables.Count > 1 Then
                ''''''''''''''''Modifing single Items''''''''''
                iCnt = objSqlDs.Tables.Count - 1
                For j = 1 To iCnt
                    ' Replace with count 1 renames only the first opening and first closing tag
                    ' for each level. Example: with three tables, the first "<items1>" and the
                    ' first "<items2>" become "<items>".
                    strXmlMenu = Replace(strXmlMenu, "<items" & j & ">", "<items>", 1)
                    strXmlMenu = Replace(strXmlMenu, "</items" & j & ">", "</items>", 1)
                Next
            End If

            ' The XML is loaded and shown only when at least one table came back.
            If objSqlDs.Tables.Count > 0 Then
                xmlMenuDoc.LoadXml(strXmlMenu)
                Xml2.Document = xmlMenuDoc
                Xml2.Visible = True
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Backslashes are doubled because the path goes inside a single-quoted JavaScript string.
    ''' "C:\r\a.pdf" becomes "C:\\r\\a.pdf", which the browser reads back as the original path
    ''' before the window opens.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try

            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim strScptval As String
            strScptval = "<script language='javascript'>window.open('" + StrReportPath + "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", strScptval)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Sets each label from FnAsgnCaptn, which receives the XML document, an English default, the
    ''' control suffix and the resource text for the current language. The resource key is the
    ''' screen id, "_" and the suffix, e.g. "S1_ROI" for screen "S1".
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try
            Dim strScrId As String
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID)
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "OTS Details", "PGCaption", objTdll.FNReadResource(strScrId & "_PGCaption", strlang, "CAPTION"))
            LBTNIRAnalysis.Text = FnAsgnCaptn(xmlDoc, "IR Analysis", "IRAnalysis", objTdll.FNReadResource(strScrId & "_IRAnalysis", strlang, "CAPTION"))
            LLBLPrincipalDue.Text = FnAsgnCaptn(xmlDoc, "Principal Due", "PrincipalDue", objTdll.FNReadResource(strScrId & "_PrincipalDue", strlang, "CAPTION"))
            LLBLInterestDue.Text = FnAsgnCaptn(xmlDoc, "Interest Due", "InterestDue", objTdll.FNReadResource(strScrId & "_InterestDue", strlang, "CAPTION"))
            LLBLOtherDues.Text = FnAsgnCaptn(xmlDoc, "Other Dues", "OtherDues", objTdll.FNReadResource(strScrId & "_OtherDues", strlang, "CAPTION"))
            LMULRemarks.Text = FnAsgnCaptn(xmlDoc, "Remarks", "Remarks", objTdll.FNReadResource(strScrId & "_Remarks", strlang, "CAPTION"))
            LLBLROI.Text = FnAsgnCaptn(xmlDoc, "ROI", "ROI", objTdll.FNReadResource(strScrId & "_ROI", strlang, "CAPTION"))
            LLBLTotOS.Text = FnAsgnCaptn(xmlDoc, "TotOS", "TotOS", objTdll.FNReadResource(strScrId & "_TotOS", strlang, "CAPTION"))
            LTTNWriteOffAmt.Text = FnAsgnCaptn(xmlDoc, "Write Off Amount", "WriteOffAmt", objTdll.FNReadResource(strScrId & "_WriteOffAmt", strlang, "CAPTION"))
            LMULBrRecomen.Text = FnAsgnCaptn(xmlDoc, "Branch Recommendation ", "BrRecomen", objTdll.FNReadResource(strScrId & "_BrRecomen", strlang, "CAPTION"))
            LMULHORecomen.Text = FnAsgnCaptn(xmlDoc, "HO Recommendation ", "HORecomen", objTdll.FNReadResource(strScrId & "_HORecomen", strlang, "CAPTION"))
            LTTDSanctionDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Sanctioned Date", "SanctionDt", objTdll.FNReadResource(strScrId & "_SanctionDt", strlang, "CAPTION"))
            LTTDClosedDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Closed Date", "ClosedDt", objTdll.FNReadResource(strScrId & "_ClosedDt", strlang, "CAPTION"))
            LTTNWaiverAmt.Text = FnAsgnCaptn(xmlDoc, "Waiver Amount", "WaiverAmt", objTdll.FNReadResource(strScrId & "_WaiverAmt", strlang, "CAPTION"))
            LTTDProposaldt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Proposal Date", "Proposaldt", objTdll.FNReadResource(strScrId & "_Proposaldt", strlang, "CAPTION"))
            LCBOOTSStatus.Text = FnAsgnCaptn(xmlDoc, "OTS Status", "OTSStatus", objTdll.FNReadResource(strScrId & "_OTSStatus", strlang, "CAPTION"))
            LTXTAppROI.Text = FnAsgnCaptn(xmlDoc, "Applied ROI", "AppROI", objTdll.FNReadResource(strScrId & "_AppROI", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(strScrId & "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(strScrId & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(strScrId & "_AcctID", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub

End Class

End Namespace

' Dispatches a one-letter toolbar action code for this page. Each action writes an audit entry,
' then either runs the matching Proc handler on this page or, when the page is in view mode ("V"),
' stores the action in session and redirects to the add page. Shared state is the "evOprtnTag"
' column value (read with FnRtnColValue, written with FnChangeColValues),
' ViewState("PreTBAction"), a session key made of the page ID plus "CALLED", and the hidden field
' HdnPageQryStrVal, from which the redirect query string is rebuilt. Entity and dataset fields are
' saved to storage and session at the end of every path except the Cancel exits, so the next
' request can restore them.
Imports System.Web.UI

Namespace WELNONO
Partial Public Class UL_OTSDetail_Add
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Runs the toolbar action named by Action. When blnFrmShowMsg is True, every branch skips its
    ''' audit entry and the rest of the branch runs as normal. Nothing is assigned to the return
    ''' value, so callers receive Nothing.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False) As Object

        Try
            Dim blnFound As Boolean
            Dim StrForModule As String
            Dim StrForPage As String
            Dim StrForModPage As String
            Dim StrForAcr As String

            blnFound = Not blnFrmShowMsg And (Right(FnRtnColValue("evOprtnTag"), 1) = Action)

            ' Keeps the last character of the operation tag as it was before this action, so Print
            ' and Execute can restore it after their handlers change it. For example, tag "M"
            ' followed by Print stores "M", sets the tag to "P", prints, then sets it back to "M".
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            ' The redirect query string is rebuilt from the hidden field. The PageName entry feeds
            ' MID, the PageID entry feeds SCR and the session key, and positions 3 and 4 feed MPT
            ' and ACR.
            StrForModule = FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName)
            StrForPage = FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID)
            StrForModPage = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrForAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            ' Each known code follows one pattern: an audit entry, then, if the tag is "V", a
            ' redirect with the action handed over in session; otherwise the tag is switched and
            ' the handler runs here. A code listed in no case matches nothing, and only the
            ' storage calls after the Select run.
            Select Case Action
                Case "F"    'Fill Details
                    ' The audit label differs per case; the date logged is today's date formatted
                    ' with Global_asax.DateFormat.
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    'Action Processing For ComboBoxes Except Authorization
                    If FnRtnColValue("evOprtnTag") = "V" Then    'View Mode Validation
                        ' Session.Add overwrites any value already under this key, so it holds the
                        ' action chosen on the latest view-mode redirect for this page ID.
                        Session.Add(StrForPage + "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action)
                        ' Entity and dataset values are saved before the redirect so they reach
                        ' the next request. They are saved again after the Select, because
                        ' Redirect is called with False, the response is not ended and execution
                        ' continues.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Fill Details and Confirm are the only cases that pass True as the third
                        ' argument of FnChangeColValues.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If

                ' View has no view-mode check: it always sets the tag to "V" and reopens the main
                ' page through ProcMainPgOpenAction.
                Case "V"    'View 
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date, Global_asax.DateFormat), "View")
                    FnChangeColValues("evOprtnTag", Action)
                    ProcMainPgOpenAction()

                ' Delete, Add, Modify, Approval, Reject, History, Get Draft and Get Unauthorised
                ' differ from each other only in the audit label, the code stored in session and
                ' the handler called on the in-place path.
                Case "D"    'Delete
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    'Action Processing For ComboBoxes Except Authorization
                    If FnRtnColValue("evOprtnTag") = "V" Then    'View Mode Validation
                        Session.Add(StrForPage + "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcDeleteAction()
                    End If

                Case "N"    'Add
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date, Global_asax.DateFormat), "Add")
                    'Action Processing For ComboBoxes Except Authorization
                    If FnRtnColValue("evOprtnTag") = "V" Then    'View Mode Validation
                        Session.Add(StrForPage + "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If


                Case "M"    'Modify
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    'Action Processing For ComboBoxes Except Authorization
                    If FnRtnColValue("evOprtnTag") = "V" Then    'View Mode Validation
                        Session.Add(StrForPage + "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Example: tag "V", Action "M", not a child page. The session key becomes
                        ' "M", the tag becomes "M", and the browser is sent to StrAddPageName with
                        ' ACR, MID, SCR, MPT and SCRTYP; a child page adds CHILD=YES to that
                        ' otherwise identical URL.
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If


                ' Cancel breaks the common pattern: its view-mode path redirects only for a
                ' non-child page, and a child page is always handled through ProcBtnUp.
                Case "Z"    'Cancel
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    If FnRtnColValue("evOprtnTag") = "V" Then    'View Mode Validation
                        Session.Add(StrForPage + "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType, False)
                            ' Leaving here skips the storage calls after the Select; they already
                            ' ran just above on this path.
                            Exit Function
                        End If
                    End If
                    ' A child page reaches this point whether or not the tag was "V". It moves up
                    ' through ProcBtnUp, sets Session("BtnTriggered") to "BtnUp" and exits without
                    ' the trailing storage calls.
                    If IsChildPage Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' Only a non-child page whose tag was not "V" gets here; the cancelled
                        ' state is then saved by the calls after the Select.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcCancelAction()
                    End If


                Case "C"    'Confirm
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    'Action Processing For ComboBoxes Except Authorization
                    If FnRtnColValue("evOprtnTag") = "V" Then    'View Mode Validation
                        Session.Add(StrForPage + "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Confirm passes True here in the same way as Fill Details; the view-mode
                        ' path above does not.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If

                Case "A"    'Approval
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    If FnRtnColValue("evOprtnTag") = "V" Then    'View Mode Validation
                        Session.Add(StrForPage + "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcApprovalAction()
                    End If

                Case "R"    'Reject
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    If FnRtnColValue("evOprtnTag") = "V" Then    'View Mode Validation
                        Session.Add(StrForPage + "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()
                    End If
                Case "L"    'Clear All
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    If FnRtnColValue("evOprtnTag") = "V" Then    'View Mode Validation
                        Session.Add(StrForPage + "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Clear All changes the tag only on the view-mode path; here
                        ' ProcClearAction runs with the tag left as it was.
                        ProcClearAction()
                    End If

                ' Print never redirects: it runs in place even from view mode.
                Case "P"    'Print
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date, Global_asax.DateFormat), "Print")
                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    ' Restores the tag saved before this action, so the page returns to its
                    ' earlier mode once printing is done. Only the single stored character comes
                    ' back.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))

                Case "H"    'History
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date, Global_asax.DateFormat), "History")
                    If FnRtnColValue("evOprtnTag") = "V" Then    'View Mode Validation
                        Session.Add(StrForPage + "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If

                Case "G"    'get Draft
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    If FnRtnColValue("evOprtnTag") = "V" Then    'View Mode Validation
                        Session.Add(StrForPage + "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()
                    End If

                Case "U"    'get UnAuthorised
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    If FnRtnColValue("evOprtnTag") = "V" Then    'View Mode Validation
                        Session.Add(StrForPage + "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If

                ' Execute follows the common pattern for its audit entry and view-mode redirect.
                Case "E"    'Execute
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageName), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    If FnRtnColValue("evOprtnTag") = "V" Then    'View Mode Validation
                        Session.Add(StrForPage + "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrForAcr & "&MID=" & StrForModule & "&SCR=" & StrForPage & "&MPT=" & StrForModPage & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' The earlier tag is restored only on the in-place path; after a view-mode
                        ' redirect the tag stays "E".
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
                    End If

            End Select

            ' Runs after every case, including the view-mode redirects and unmatched codes, so
            ' storage reflects the tag and fields as this action left them. Only the Cancel exits
            ' and exceptions skip it.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch
            ' Rethrows the caught exception with its original stack, so the Catch adds no
            ' handling; when a handler fails the trailing storage calls are skipped.
            Throw
        End Try
    End Function

End Class
End Namespace

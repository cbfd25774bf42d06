' Holds the control-state and server round-trip half of a partial page class. Each round trip
' follows the same path. Page values are copied into the shared ColnEntVar and dsFlds (except at
' page init), and evDateTime is stamped. The data is serialized to XML with objXmlMsg and sent
' through objOMan. The second returned string is parsed back into the same shared fields, and the
' first is returned. FnExecuteTask then reads evTaskName from that refreshed data and turns its
' pipe-separated task names into startup script calls plus a server-side pass.
#Region "Namespaces"
Imports System
Imports System.Web.UI
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls
Imports WELNONO.FRW.TTControls
Imports TTDateWeb
Imports TTtext

Imports WELNONOFRW.FRW.TTXMLMessage

#End Region

Namespace WELNONO
Partial Public Class UL_OTSDetail_Add : Inherits System.Web.UI.Page

    ''' <summary>
    ''' Switches the form between key entry and detail entry: True enables the non-key controls and
    ''' disables the key controls, and False does the reverse. On a child page every parent-form
    ''' control is disabled whatever the flag. Otherwise the parent's controls follow the same split
    ''' as this page's own.
    ''' </summary>
    Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            If IsChildPage = True Then
                FnEnableParentFrmCtls(False)
                FnEnableParentFrmSubCtls(False)
                FnEnableParentFrmKeyCtls(False)
                FnEnableParentFrmSubKeyCtls(False)
            Else
                FnEnableParentFrmCtls(ShwNonKeyflds)
                FnEnableParentFrmSubCtls(ShwNonKeyflds)
                FnEnableParentFrmKeyCtls(Not ShwNonKeyflds)
                FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)
            End If

            ' This page's own controls are toggled in both branches, so only the parent-form
            ' handling depends on IsChildPage.
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)

            ' Passing IsSetFocus False changes enabled state without moving focus.
            If IsSetFocus = True Then
                If ShwNonKeyflds = True Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Puts focus on TXTBrID only when it is enabled. Both branches run the same check, so a
    ''' disabled TXTBrID leaves focus unchanged whether or not this is a child page.
    ''' </summary>
    Function FnFocusToFirstKCtl()
        Try
            If IsChildPage = True Then
                If TXTBrID.Enabled = True Then
                    SetFocus("TXTBrID")
                End If
            Else
                If TXTBrID.Enabled = True Then
                    SetFocus("TXTBrID")
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Saves through objOMan.FnSetToDB and returns the first string of its result. Before
    ''' dispatching tasks, it reloads the shared fields from the second string so the page sees the
    ''' values the server returned.
    ''' </summary>
    Function FnExecuteValues()

        Dim StrXmlMsg As String
        Dim StrXmlReturn() As String

        Try
            ' Copies current control values into the dataset first, so the outgoing XML carries
            ' what the user entered.
            FnAssignToDataset()

            ' The stamp is the date in Global_asax.DateFormat, then two spaces, then TimeOfDay
            ' text such as 14:05:09.1234567.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)

            StrXmlMsg = objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)
            StrXmlReturn = objOMan.FnSetToDB(StrXmlMsg, blnAllowOverride)


            ' Overwrites ColnEntVar and dsFlds in place from element 1. Parse problems are
            ' reported through StrRtnErrMsg rather than by throwing here.
            objXmlMsg.FuncGetXMLString(StrXmlReturn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnExecuteValues = StrXmlReturn(0)
            ' Must run after the read-back, because FnExecuteTask takes evTaskName from the
            ' refreshed data.
            FnExecuteTask()

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs the same sequence as FnExecuteValues, including the FnSetToDB call and task dispatch,
    ''' and returns the first returned string.
    ''' </summary>
    Function FnPrintValues()

        Dim StrXmlMsg As String
        Dim StrXmlReturn() As String

        Try
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)

            StrXmlMsg = objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)
            StrXmlReturn = objOMan.FnSetToDB(StrXmlMsg, blnAllowOverride)


            objXmlMsg.FuncGetXMLString(StrXmlReturn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnPrintValues = StrXmlReturn(0)

            FnExecuteTask()


        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sends the form data together with the control and event names to FnCallFrmUIEvent, so the
    ''' server can answer a specific UI event. The returned data and tasks are then applied as in a
    ''' save.
    ''' </summary>
    Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String

        Dim StrXmlMsg As String
        Dim StrXmlReturn() As String

        Try
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)

            StrXmlMsg = objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)

            StrXmlReturn = objOMan.FnCallFrmUIEvent(StrXmlMsg, CtlName, EventName, blnAllowOverride)

            objXmlMsg.FuncGetXMLString(StrXmlReturn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnUIEventRtnFuncs = StrXmlReturn(0)
            FnExecuteTask()

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Skips FnAssignToDataset, so the XML carries whatever ColnEntVar and dsFlds already hold
    ''' rather than control values. It calls FnInitPage instead of FnSetToDB.
    ''' </summary>
    Function FnPageInitFuncs() As String

        Dim StrXmlMsg As String
        Dim StrXmlReturn() As String

        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)

            StrXmlMsg = objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)

            StrXmlReturn = objOMan.FnInitPage(StrXmlMsg, blnAllowOverride)

            objXmlMsg.FuncGetXMLString(StrXmlReturn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnPageInitFuncs = StrXmlReturn(0)
            FnExecuteTask()
        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Splits a pipe-separated task list. With a function name it builds one client call per task.
    ''' With an empty name it hands each task to FnExecuteServerTasks instead.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim i As Int32
            Dim StrScrTaskArray() As String
            Dim StrRtnScript As String

            StrScrTaskArray = Split(Value, "|")
            For i = 0 To StrScrTaskArray.Length - 1
                If FnName <> "" Then
                    ' For example, "A|B" with FnExecuteTasks yields
                    ' FnExecuteTasks('A');FnExecuteTasks('B'); as a single string.
                    StrRtnScript += FnName + "('" & StrScrTaskArray(i) & "');"
                Else
                    FnExecuteServerTasks(StrScrTaskArray(i))
                End If
            Next i

            ' In the server-side mode StrRtnScript is never assigned, so this returns Nothing, and
            ' the caller ignores it.
            FnSplitTaskGrp = StrRtnScript
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Dispatches the tasks named in evTaskName twice: first as browser script that runs on page
    ''' load, then as a server-side pass, after which the entity collection is stored. An empty
    ''' evTaskName skips all of this.
    ''' </summary>
    Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ' Keeping the task list in ViewState keeps it with the page across postbacks.
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If ViewState("ScrTaskName") <> "" Then
                ' IsFromPB picks a different registration key. Because a startup script registered
                ' again under the same key is ignored, one request can register both the
                ' ExecuteTask and DefaultExecuteTask scripts.
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", "<SCRIPT language='javascript'>" + FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") + "</SCRIPT>")
                Else
                    RegisterStartupScript("DefaultExecuteTask", "<SCRIPT language='javascript'>" + FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") + "</SCRIPT>")
                End If
                ' The server-side pass runs after the script is registered and before
                ' AsgnEntColintoStorage stores the entity collection.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns a fixed XML map of page control names to display captions, one Table element per
    ''' control under a DETAIL root. The ampersand in the dues caption is written as &amp;amp; so
    ''' the string stays well-formed XML. PGCaption is listed alongside the field entries.
    ''' </summary>
    Function FnXMLforCaption() As String
        Try
            FnXMLforCaption = "<DETAIL>" & _
                            "  <Table>" & _
                                "    <PageCtlName>AcctID</PageCtlName>" & _
                                "    <PageCtlCaption>Account ID</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>AppROI</PageCtlName>" & _
                                "    <PageCtlCaption>Applied ROI</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>BrID</PageCtlName>" & _
                                "    <PageCtlCaption>Branch ID</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>BrRecomen</PageCtlName>" & _
                                "    <PageCtlCaption>Branch Recommendation </PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>BusinessDt</PageCtlName>" & _
                                "    <PageCtlCaption>BusinessDt</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>ClosedDt</PageCtlName>" & _
                                "    <PageCtlCaption>Closed Date</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>HORecomen</PageCtlName>" & _
                                "    <PageCtlCaption>HO Recommendation </PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>InterestAndOtherDues</PageCtlName>" & _
                                "    <PageCtlCaption>Interest &amp; Other Dues</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>InterestDue</PageCtlName>" & _
                                "    <PageCtlCaption>Interest Due</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>IRAnalysis</PageCtlName>" & _
                                "    <PageCtlCaption>IR Analysis</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>OprBrID</PageCtlName>" & _
                                "    <PageCtlCaption>OprBrID</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>OtherDues</PageCtlName>" & _
                                "    <PageCtlCaption>Other Dues</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>OTSStatus</PageCtlName>" & _
                                "    <PageCtlCaption>OTS Status</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>PGCaption</PageCtlName>" & _
                                "    <PageCtlCaption>OTS Details</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>PrdID</PageCtlName>" & _
                                "    <PageCtlCaption>Product ID</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>PrincipalDue</PageCtlName>" & _
                                "    <PageCtlCaption>Principal Due</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>Proposaldt</PageCtlName>" & _
                                "    <PageCtlCaption>Proposal Date</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>Remarks</PageCtlName>" & _
                                "    <PageCtlCaption>Remarks</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>ROI</PageCtlName>" & _
                                "    <PageCtlCaption>ROI</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>SanctionDt</PageCtlName>" & _
                                "    <PageCtlCaption>Sanctioned Date</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>TotOS</PageCtlName>" & _
                                "    <PageCtlCaption>TotOS</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>WaiverAmt</PageCtlName>" & _
                                "    <PageCtlCaption>Waiver Amount</PageCtlCaption>" & _
                            "  </Table>" & _
                            "  <Table>" & _
                                "    <PageCtlName>WriteOffAmt</PageCtlName>" & _
                                "    <PageCtlCaption>Write Off Amount</PageCtlCaption>" & _
                            "  </Table>" & _
                        "</DETAIL>"
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Receives each task name, one call per name, from FnSplitTaskGrp when it runs in server-side
    ''' mode.
    ''' </summary>
    Private Function FnExecuteServerTasks(ByVal TaskName As String)


    End Function

End Class
End Namespace

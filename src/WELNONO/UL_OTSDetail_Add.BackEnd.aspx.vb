' Back-end code for a record page that sends its state to an object-manager layer as XML and reads
' the reply back into the page. Shared state lives in ViewState (the child-page flag, task-group
' script, focus target and a pending toolbar change) and in Session (the parent page's action and
' key values pushed from the evOMSessionValue column). The save, fetch and delete wrappers all run
' the same sequence: FnAssignToDataset, stamp evDateTime, send FuncSetXMLString output, pass
' element 1 of the reply to FuncGetXMLString with dsFlds, then FnExecuteTask(False). Smaller
' helpers turn check boxes into Y/N flags, strip nulls and line breaks from values, refill combos
' while keeping the selection, and build client script from a task-group table.
Imports THEMEPROCBSFRW.FRW
Imports THEMEPROCBS.OTS
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Xml
Namespace WELNONO
Partial Public Class UL_OTSDetail_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Ctrl is late-bound, so any object with a Checked property works: True gives "Y" and anything
    ''' else gives "N". An object without Checked throws at run time, and the Catch rethrows it
    ''' unchanged.
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        Try
            If (Ctrl.Checked = True) Then
                FnRtnBlnValue = "Y"
            Else
                FnRtnBlnValue = "N"
            End If
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Inverse of FnRtnBlnValue. Only an exact, case-sensitive "Y" checks the control, so "y", "",
    ''' "N" or Nothing all clear it. No value is ever assigned, so callers get Nothing back.
    ''' </summary>
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' StrType is trimmed and matched case-insensitively. DBNull becomes "" for String and 0 for
    ''' Int16, Int32, Int64 or Double; any other type name leaves DBNull as it is. The result is
    ''' always a trimmed string, so a null numeric comes back as "0", and " A" &amp; vbCrLf &amp; "B
    ''' " comes back as "AB".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType) 'To get value('0' for numeric fields) if viewstate is returning nothing
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then
                        strValue = ""
                    End If
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then
                        strValue = 0
                    End If
            End Select
            strValue = Replace(strValue, Chr(13) & Chr(10), "") 'Remove unwanted data
            strValue = Replace(strValue, Chr(13), "") 'Remove unwanted data
            strValue = Replace(strValue, Chr(10), "") 'Remove unwanted data

            FnChkDBNull = Trim(strValue)
        Catch
            Throw
        End Try

    End Function

    Private Function FnVerifyChildPage()
        Try
            ' A missing CHILD parameter or "NO" means not a child page and "YES" means it is one.
            ' Any other value leaves IsChildPage as it was before the call.
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False
            ElseIf Request.QueryString("CHILD") = "YES" Then
                IsChildPage = True
            ElseIf Request.QueryString("CHILD") = "NO" Then
                IsChildPage = False
            End If
            ' Kept in ViewState so the flag survives postbacks without the query string.
            ViewState("IsChildPage") = IsChildPage
        Catch
            Throw
        End Try
    End Function

    Private Function FnGetItAction()
        Dim HdnValue As String
        Try
            ' The session keys are prefixed with this page-ID value, so each page instance reads
            ' only its own entries.
            HdnValue = FnRetPageHdnVal(HdnPageQryStrVal.Value, TTENUM.HdnPageQryStrVal.PageID)
            If Not Session(HdnValue & "PrntTlBarAXN") Is Nothing Then
                ' Both entries must exist. The parent's toolbar action goes into evOprtnTag before
                ' the CALLED string is unpacked, because ProcRetKeyFldValFrmSes then fires a
                ' toolbar action of its own.
                If Not Session(HdnValue & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(HdnValue & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(HdnValue & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function


    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Dim strCtlID, strTskGrpStart, strEnable, strVisible, strReadOnly, strRowHide, strClearCtl, strFocusToCtrl As String
        Dim Intcntr As Integer
        Dim rowFlds As DataRow
        Dim CntrRowVal As Integer
        Try
            ' Each row of TBLOMTASK yields one script call. Rows with an empty CTLID are skipped
            ' entirely, including their FOCUSTOCTRL.
            CntrRowVal = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            For Intcntr = 0 To CntrRowVal
                rowFlds = dsFlds.Tables("TBLOMTASK").Rows(Intcntr)
                strCtlID = ""
                strCtlID = Trim(FnChkDBNull(rowFlds("CTLID"), "String"))
                strEnable = LCase(Trim(FnChkDBNull(rowFlds("ENABLE"), "String")))
                strVisible = LCase(Trim(FnChkDBNull(rowFlds("VISIBLE"), "String")))
                strReadOnly = LCase(Trim(FnChkDBNull(rowFlds("READONLY"), "String")))
                strRowHide = LCase(Trim(FnChkDBNull(rowFlds("ROWHIDE"), "String")))
                strClearCtl = LCase(Trim(FnChkDBNull(rowFlds("CLEARCTL"), "String")))
                strFocusToCtrl = Trim(FnChkDBNull(rowFlds("FOCUSTOCTRL"), "String"))

                If strCtlID <> "" Then
                    ' The flags are lower-cased; CTLID is not. For example, CTLID=TXTA, ENABLE=Y,
                    ' VISIBLE=N and the rest empty give FnTaskGroupsProp('TXTA','y','n','','','')
                    ' followed by CRLF.
                    strTskGrpStart = strTskGrpStart & "FnTaskGroupsProp('" & strCtlID & "','" & strEnable & "','" & strVisible & "','" & strReadOnly & "','" & strRowHide & "','" & strClearCtl & "')" & vbCrLf
                    If strFocusToCtrl <> "" Then
                        ' Each row that names a focus target overwrites the previous one, so the
                        ' last such row decides the focus.
                        ViewState("FocusToCtrl") = strFocusToCtrl
                        SetFocus(strFocusToCtrl)
                    End If
                End If
                rowFlds = Nothing
            Next Intcntr

            ' With no qualifying rows the string is never assigned and stays Nothing, which the
            ' caller's <> "" test treats as empty.
            FnOMTaskGroupsProp = strTskGrpStart
        Catch
            Throw
        End Try
    End Function


    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Dim strTskGrpStart As String
        Try
            strTskGrpStart = FnOMTaskGroupsProp(dsFlds) 'Retrieving groupset ctrl string
            If strTskGrpStart <> "" Then
                ' Both branches store the script in ViewState. Only the flag passed to
                ' ProcRegStartOMTask changes, depending on whether an "OMTask" startup script is
                ' already registered.
                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState("OMTaskGroup") = strTskGrpStart
                    ProcRegStartOMTask(strTskGrpStart, False)
                Else
                    ViewState("OMTaskGroup") = strTskGrpStart
                    ProcRegStartOMTask(strTskGrpStart, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Dim BlnNameMatch As Boolean


        Try
            BlnNameMatch = False
            ' For strings, VB treats "" as equal to Nothing, so an empty ResValue also skips the
            ' XML update and returns strCaptn.
            If ResValue <> Nothing Then
                ' Builds the path DETAIL/Table[PageCtlName='name']/PageCtlName. It finds the first
                ' matching Table row, then steps back to that row to reach its first
                ' PageCtlCaption.
                Dim strExpLink As String = "DETAIL" & "/" & "Table" & "[" & "PageCtlName" & "=" & "'" & StrName & "'" & "]" & "/" & "PageCtlName"
                Dim xmlRefNode As XmlNode = xmlDoc.SelectSingleNode(strExpLink)
                If Not IsNothing(xmlRefNode) Then
                    Dim nodeExpList As XmlNodeList = xmlRefNode.ParentNode.SelectNodes("PageCtlCaption")
                    If nodeExpList.Count > 0 Then
                        nodeExpList.Item(0).InnerText = ResValue
                        BlnNameMatch = True
                    End If
                End If
            End If
            ' ResValue is returned only when the caption node was actually overwritten; otherwise
            ' the caller keeps its original caption.
            If BlnNameMatch = True Then
                FnAsgnCaptn = ResValue
            Else
                FnAsgnCaptn = strCaptn
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnAssgnSessValFrmOM()
        Try
            If FnRtnColValue("evOMSessionValue") <> "" Then
                ' The expected format is "key|value,key|value". For example, "A|1,B|2" sets
                ' Session("A")="1" and Session("B")="2", while empty entries from doubled commas
                ' are skipped.
                Dim strKeys() As String = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                Dim CntrkeyVal, Intcntr As Integer
                CntrkeyVal = strKeys.Length - 1
                For Intcntr = 0 To CntrkeyVal
                    If strKeys(Intcntr) <> "" Then
                        Dim strTempKyVal(2) As String
                        ' The two-element declaration above is discarded; Split returns a new
                        ' array sized to the entry.
                        strTempKyVal = FnSplit(strKeys(Intcntr), "|")
                        If strTempKyVal(0) <> "" Then
                            Session(strTempKyVal(0)) = strTempKyVal(1)
                        End If
                    End If
                Next
            End If

        Catch
            Throw
        End Try
    End Function

    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            ' VB Split returns a one-element array holding "" for empty input, so the callers' <>
            ' "" checks skip it without special handling.
            FnSplit = Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function

    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            ' Only CBOOTSStatus has a task here: it is refilled from the OTSSTAT list. Any other
            ' ID does nothing.
            Select Case CtlID
                Case "CBOOTSStatus"
                    FnFillcombo(CBOOTSStatus, "OTSSTAT")
            End Select
        Catch
            Throw
        End Try
    End Function 'Fn ends

    'Purpose         : This function will be used for comparing DynTlBarChange and ToolTxt when ROBO fires.
    '                : If the Hdn values are same then don't update anything
    '                : If the Hdn value does not match, then save its value to ViewState to be used when the ROBO is over
    '                : The value will be resaved to Hdn when ROBO is over
    '------------------------------------------------------------------------------------------------------------------------
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Dim arrSplitValue() As String
        Try
            ' Two phases. The normal call stashes a hidden value whose action prefix differs from
            ' ToolTxt and then clears the field. The IsFrmErrMsg call restores it only once
            ' ToolTxt matches again. For example, "M#..." with ToolTxt "N" is stashed, and a later
            ' call with ToolTxt "M" puts it back.
            If Not IsFrmErrMsg Then
                If HdnDynTlBrChange.Value <> "" Then
                    arrSplitValue = Split(HdnDynTlBrChange.Value, "#")
                    If arrSplitValue(0) = ToolTxt.Value Then
                        'Values on currect and Hdn page are same, so don't do anything
                    Else
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                ' A missing ViewState entry is Nothing, which compares equal to "" here, so
                ' nothing is restored.
                If ViewState("DynTlBar") <> "" Then
                    arrSplitValue = Split(ViewState("DynTlBar"), "#")
                    If arrSplitValue(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function


    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Dim CtrlText As String = "<Select>"
        Dim CtrlValue As String = ""
        Dim ds As DataSet
        Dim dt As DataTable
        Dim CntrRowVal, Intcntr As Integer
        Try
            ' evDateTime is stamped before the request XML is built from ColnEntVar and the
            ' page-level dsFlds.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ds = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")
            ' The current selection is captured before Items.Clear, so it can be reselected after
            ' the list is rebuilt.
            If Not IsNothing(ctrlName.SelectedItem) Then
                CtrlText = ctrlName.SelectedItem.Text
                CtrlValue = ctrlName.SelectedItem.Value
            End If

            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If ds.Tables.Count > 0 Then
                dt = ds.Tables(0)
                If dt.Rows.Count > 0 Then
                    CntrRowVal = dt.Rows.Count - 1
                    For Intcntr = 0 To CntrRowVal
                        ' With two or more columns, column 0 is the text and column 1 the value;
                        ' with a single column, column 0 serves as both.
                        If dt.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(dt.Rows(Intcntr).Item(0), dt.Rows(Intcntr).Item(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(dt.Rows(Intcntr).Item(0), dt.Rows(Intcntr).Item(0)))
                        End If
                    Next
                End If
                dt = Nothing
            End If
            ' If the old value is not in the new list, nothing is reselected and the "<Select>"
            ' entry shows. With no earlier selection, CtrlValue is "", which matches that
            ' placeholder's value.
            Dim itmSelected As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(CtrlValue, "String"))
            If Not itmSelected Is Nothing Then
                itmSelected.Selected = True
            End If
        Catch
            Throw
        End Try

    End Function

    'Purpose 		 : This function will change the attributes of a particular DW if we use the UI attributes control	
    Private Function FnChangeAttribute(ByVal HdnCtlName As String) As String
        Dim dsAttrValues As DataSet
        Dim DcAttrMap As DataColumn
        Try
            If Trim(HdnCtlName) <> "" Then
                dsAttrValues = objTdll.FnXMLToDS(HdnCtlName, "")
                ' Setting every column of the first table to Element mapping makes GetXml write
                ' values as child elements, even if they were read in as attributes.
                For Each DcAttrMap In dsAttrValues.Tables(0).Columns
                    DcAttrMap.ColumnMapping = MappingType.Element
                Next
                HdnCtlName = dsAttrValues.Tables(0).DataSet.GetXml
            Else : HdnCtlName = ""
            End If
            FnChangeAttribute = HdnCtlName
        Catch
            Throw
        End Try
    End Function

    'Purpose 		 : This function will retrive the key field values from the session
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Dim introwrng As Integer
        Dim arrKeyWords() As String
        Dim LastIntCtr As Integer
        Try
            ' Positions 3, 4 and 5 fill TXTBrID, TXTPrdID and TXTAcctID. Positions after 5 are
            ' ignored, and a shorter array fills only the positions it has.
            arrKeyWords = Split(KeyWords, StrSeperator)
            LastIntCtr = arrKeyWords.Length - 1
            For introwrng = 3 To LastIntCtr
                Select Case introwrng
                    Case 3
                        TXTBrID.Text = arrKeyWords(3).ToString
                    Case 4
                        TXTPrdID.Text = arrKeyWords(4).ToString
                    Case 5
                        TXTAcctID.Text = arrKeyWords(5).ToString
                End Select
            Next
            If arrKeyWords.Length > 2 Then
                Select Case arrKeyWords(2)
                    ' Action "C" keeps "C" in ToolTxt but drives the toolbar as "M". An empty
                    ' action becomes "Z". A string with fewer than two separators sets ToolTxt to
                    ' "Z" and fires no toolbar action.
                    Case "C"
                        ToolTxt.Value = arrKeyWords(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = arrKeyWords(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else : ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function

    'Purpose 		 : This function will assign the Toolbar actions to the Viewstate variable
    Public Function FnAsgnSessionVar()
        Try
            ' The first character of OprtnTagTemp is preferred over evOprtnTag, and "G" is
            ' recorded as "N". For example, "GX" stores "N", "M1" stores "M", and an empty tag
            ' stores "".
            If ViewState("OprtnTagTemp") <> Nothing Then
                If Left(ViewState("OprtnTagTemp"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(ViewState("OprtnTagTemp"), 1)
                End If
            Else
                If Left(FnRtnColValue("evOprtnTag"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(FnRtnColValue("evOprtnTag"), 1)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    Public Function FnRetSessionVar()
        Try
            ' Screen type "V" always forces "V"; otherwise the action saved by FnAsgnSessionVar is
            ' restored. A missing session entry gives an empty ToolTxt.
            If StrScrType = "V" Then
                ToolTxt.Value = "V"
            Else
                ToolTxt.Value = Session("ParentPgAction")
            End If
            ' The action is written to evOprtnTag before FnAssignToDataset, in the same order the
            ' data wrappers below rely on.
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function
    'Purpose 		 : This function will be used for any Insert,update and Delete operations
    Public Function FnSaveValues()
        ' The declared array is replaced by the one FnSetToDB returns. Element 0 is handed back to
        ' the caller, and element 1 is the reply XML loaded back into dsFlds.
        Dim ArrSaveVals(1) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ArrSaveVals = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            Call objXmlMsg.FuncGetXMLString(ArrSaveVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnSaveValues = ArrSaveVals(0)
            ' Tasks run only after dsFlds holds the reply. An exception in any earlier step skips
            ' them, and the Catch rethrows it.
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    'Purpose 		 : This function will be used for editing records in a particular table
    Public Function FnRetValues() As String
        ' The bodies of this and the next three fetch functions are identical. Any difference
        ' between edit, unauthorised, history and draft fetches therefore comes from values
        ' already set in ColnEntVar or dsFlds before the call, such as evOprtnTag.
        Dim ArrFetchVals(1) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ArrFetchVals = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            Call objXmlMsg.FuncGetXMLString(ArrFetchVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnRetValues = ArrFetchVals(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    'Purpose 		 : This function will be used for fetching records for Unauthorised mode
    Public Function FnGetUnauthorised() As String
        ' Same sequence as FnRetValues: build the request, call FnFetchFrmDB, reload dsFlds from
        ' element 1, return element 0, then run tasks.
        Dim ArrFetchVals(1) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ArrFetchVals = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            Call objXmlMsg.FuncGetXMLString(ArrFetchVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnGetUnauthorised = ArrFetchVals(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    'Purpose 		 : This function will be used for fetching records for History mode
    Public Function FnGetHistoryValues() As String
        ' Same sequence as FnRetValues, including the reload into dsFlds before FnExecuteTask.
        Dim ArrFetchVals(1) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ArrFetchVals = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            Call objXmlMsg.FuncGetXMLString(ArrFetchVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnGetHistoryValues = ArrFetchVals(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    'Purpose 		 : This function will be used for fetching records for Draft mode
    Public Function FnGetDraftValues() As String
        ' Same sequence as FnRetValues; element 0 of the fetch reply is what the caller receives.
        Dim ArrFetchVals(1) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ArrFetchVals = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            Call objXmlMsg.FuncGetXMLString(ArrFetchVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnGetDraftValues = ArrFetchVals(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    'Purpose 		 : This function will be used for Unauthorize, Close, Reopen or Reverse a record
    Public Function FnDeleteValues() As String
        Dim ArrDelVals(1) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' Uses FnDeleteFrmDB for all of these actions. Its reply is handled exactly like a
            ' save: element 1 reloads dsFlds and element 0 is returned.
            ArrDelVals = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            Call objXmlMsg.FuncGetXMLString(ArrDelVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = ArrDelVals(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

End Class
End Namespace

' Keeps the page's DataSet dsFlds and its form controls in step, using one working row per table.
' FnInitDataset must run first: it builds the six named tables, and the other dataset methods look
' tables up by those names, so a table missing from the set gives Nothing and a
' NullReferenceException. FnAssignToDataset copies control values into row 0 of each table,
' FnRetriveFromDs copies them back, and FnClearDataset blanks them; each first adds a row where a
' table has none. The remaining methods clear, enable or focus controls without touching dsFlds.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports TTDateValidation
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace WELNONO
Partial Public Class UL_OTSDetail_Add
    Inherits System.Web.UI.Page


#Region "Generated Functions "

    ''' <summary>
    ''' Builds dsFlds from scratch, replacing any earlier DataSet, with the tables OTS_tAcctDetl,
    ''' LON_tAcctIRDetl, LON_tAcctBaln, TBLCONTROL, TBLCONTROLDEF and TBLOMTASK. Most columns are
    ''' typed String; WaiverAmt and WriteOffAmt are Double.
    ''' </summary>
    Function FnInitDataset()
        Try
            Dim DR As DataRow
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"
            dsFlds.Tables.Add("OTS_tAcctDetl")
            ' The row is added before its columns exist, and each column added afterwards gives
            ' that row DBNull. Every field therefore reads DBNull until FnAssignToDataset or
            ' FnClearDataset writes it.
            DR = dsFlds.Tables("OTS_tAcctDetl").NewRow()
            dsFlds.Tables("OTS_tAcctDetl").Rows.Add(DR)
            With dsFlds.Tables("OTS_tAcctDetl").Columns
                .Add("DBrID", Type.GetType("System.String"))
                .Add("BrID", Type.GetType("System.String"))
                .Add("DPrdID", Type.GetType("System.String"))
                .Add("PrdID", Type.GetType("System.String"))
                .Add("DAcctID", Type.GetType("System.String"))
                .Add("AcctID", Type.GetType("System.String"))
                .Add("Proposaldt", Type.GetType("System.String"))
                .Add("SanctionDt", Type.GetType("System.String"))
                .Add("ClosedDt", Type.GetType("System.String"))
                ' A Double column rejects text that cannot convert, so storing an empty string
                ' here would throw; FnClearDataset writes 0 for that reason.
                .Add("WaiverAmt", Type.GetType("System.Double"))
                .Add("WriteOffAmt", Type.GetType("System.Double"))
                .Add("OTSStatus", Type.GetType("System.String"))
                .Add("BrRecomen", Type.GetType("System.String"))
                .Add("HORecomen", Type.GetType("System.String"))
                .Add("Remarks", Type.GetType("System.String"))
                .Add("AppROI", Type.GetType("System.String"))
            End With
            dsFlds.Tables.Add("LON_tAcctIRDetl")
            DR = dsFlds.Tables("LON_tAcctIRDetl").NewRow()
            dsFlds.Tables("LON_tAcctIRDetl").Rows.Add(DR)
            ' LON_tAcctIRDetl and LON_tAcctBaln each hold a single String column, backing the
            ' labels LBLROI and LBLTotOS.
            With dsFlds.Tables("LON_tAcctIRDetl").Columns
                .Add("ROI", Type.GetType("System.String"))
            End With
            dsFlds.Tables.Add("LON_tAcctBaln")
            DR = dsFlds.Tables("LON_tAcctBaln").NewRow()
            dsFlds.Tables("LON_tAcctBaln").Rows.Add(DR)
            With dsFlds.Tables("LON_tAcctBaln").Columns
                .Add("TotOS", Type.GetType("System.String"))
            End With
            ' TBLCONTROL carries the due-amount labels and several hidden-field values, so they
            ' travel in the same DataSet as the account tables.
            dsFlds.Tables.Add("TBLCONTROL")
            DR = dsFlds.Tables("TBLCONTROL").NewRow()
            dsFlds.Tables("TBLCONTROL").Rows.Add(DR)
            With dsFlds.Tables("TBLCONTROL").Columns
                .Add("PrincipalDue", Type.GetType("System.String"))
                .Add("InterestDue", Type.GetType("System.String"))
                .Add("OtherDues", Type.GetType("System.String"))
                .Add("OprBrID", Type.GetType("System.String"))
                .Add("BusinessDt", Type.GetType("System.String"))
                .Add("IRAnalysis", Type.GetType("System.String"))
                .Add("InterestAndOtherDues", Type.GetType("System.String"))
            End With
            dsFlds.Tables.Add("TBLCONTROLDEF")
            DR = dsFlds.Tables("TBLCONTROLDEF").NewRow()
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DR)
            With dsFlds.Tables("TBLCONTROLDEF").Columns
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
                .Add("DisableAll", Type.GetType("System.String"))
            End With
            ' TBLOMTASK gets one empty row here. The later methods ensure that row again before
            ' handing dsFlds to ProcClearOMTaskDS or FnGetOMTaskGroup.
            dsFlds.Tables.Add("TBLOMTASK")
            DR = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(DR)
            With dsFlds.Tables("TBLOMTASK").Columns
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies the form into row 0 of each table. Key fields are stored in pairs, the DTXT control
    ''' and the TXT control for branch, product and account, so both values can be put back into the
    ''' form on retrieve.
    ''' </summary>
    Function FnAssignToDataset()
        Try
            Dim DR As DataRow
            Dim DRIRDetl As DataRow
            Dim DRLONBaln As DataRow
            Dim DRTBLCONTROL As DataRow
            Dim DRTBLCONTROLDEF As DataRow
            Dim DRTBLOMTASK As DataRow
            ' Re-creates row 0 if the table has been emptied since FnInitDataset, because the With
            ' block below writes to Rows(0) and would throw on an empty table.
            If dsFlds.Tables("OTS_tAcctDetl").Rows.Count <= 0 Then
                DR = dsFlds.Tables("OTS_tAcctDetl").NewRow()
                dsFlds.Tables("OTS_tAcctDetl").Rows.Add(DR)
            End If
            With dsFlds.Tables("OTS_tAcctDetl").Rows(0)
                .Item("DBrID") = DTXTBrID.Text.ToString()
                .Item("BrID") = TXTBrID.Text.ToString()
                .Item("DPrdID") = DTXTPrdID.Text.ToString()
                .Item("PrdID") = TXTPrdID.Text.ToString()
                .Item("DAcctID") = DTXTAcctID.Text.ToString()
                .Item("AcctID") = TXTAcctID.Text.ToString()
                .Item("Proposaldt") = TTDProposaldt.Text.ToString()
                .Item("SanctionDt") = TTDSanctionDt.Text.ToString()
                .Item("ClosedDt") = TTDClosedDt.Text.ToString()
                ' NumericValue goes into the Double column. On retrieve it comes back through
                ' FnChkDBNull with the "Double" type name and is shown as text.
                .Item("WaiverAmt") = TTNWaiverAmt.NumericValue
                .Item("WriteOffAmt") = TTNWriteOffAmt.NumericValue
                ' Needs an item selected in CBOOTSStatus: with none, SelectedItem is Nothing and
                ' reading Value throws, which the Catch passes up.
                .Item("OTSStatus") = CBOOTSStatus.SelectedItem.Value.ToString()
                ' These three free-text fields go through objEncoder.Encode here and
                ' objEncoder.Decode in FnRetriveFromDs, so code reading these columns directly
                ' sees the encoded form.
                .Item("BrRecomen") = objEncoder.Encode(MULBrRecomen.Text.ToString())
                .Item("HORecomen") = objEncoder.Encode(MULHORecomen.Text.ToString())
                .Item("Remarks") = objEncoder.Encode(MULRemarks.Text.ToString())
                .Item("AppROI") = TXTAppROI.Text.ToString()
            End With
            If dsFlds.Tables("LON_tAcctIRDetl").Rows.Count <= 0 Then
                DRIRDetl = dsFlds.Tables("LON_tAcctIRDetl").NewRow()
                dsFlds.Tables("LON_tAcctIRDetl").Rows.Add(DRIRDetl)
            End If
            With dsFlds.Tables("LON_tAcctIRDetl").Rows(0)
                ' Label values are copied back as well, so FnRetriveFromDs can restore LBLROI and
                ' LBLTotOS from the DataSet.
                .Item("ROI") = LBLROI.Text.ToString()
            End With
            If dsFlds.Tables("LON_tAcctBaln").Rows.Count <= 0 Then
                DRLONBaln = dsFlds.Tables("LON_tAcctBaln").NewRow()
                dsFlds.Tables("LON_tAcctBaln").Rows.Add(DRLONBaln)
            End If
            With dsFlds.Tables("LON_tAcctBaln").Rows(0)
                .Item("TotOS") = LBLTotOS.Text.ToString()
            End With
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                DRTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(DRTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("PrincipalDue") = LBLPrincipalDue.Text.ToString()
                .Item("InterestDue") = LBLInterestDue.Text.ToString()
                .Item("OtherDues") = LBLOtherDues.Text.ToString()
                ' Hidden-field values sit in TBLCONTROL next to the due amounts. FnRetriveFromDs
                ' puts them back into the same hidden fields.
                .Item("OprBrID") = HDNOprBrID.Value.ToString()
                .Item("BusinessDt") = HDNBusinessDt.Value.ToString()
                .Item("InterestAndOtherDues") = HDNInterestAndOtherDues.Value.ToString()
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                DRTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DRTBLCONTROLDEF)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ' TBLCONTROLDEF mirrors four hidden fields one to one; FnClearCtls blanks the same
                ' four.
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value.ToString()
                .Item("URL") = HDN_URL.Value.ToString()
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value.ToString()
                .Item("DisableAll") = HDNDisableAll.Value.ToString()
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                DRTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(DRTBLOMTASK)
            End If
            ' The TBLOMTASK row is ensured just before dsFlds is passed to ProcClearOMTaskDS, so
            ' that table has a row 0 when the call runs.
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Works as the reverse of FnAssignToDataset, filling the controls from row 0 of each table.
    ''' Each read is wrapped in FnChkDBNull because a field that has never been written still holds
    ''' DBNull from FnInitDataset.
    ''' </summary>
    Function FnRetriveFromDs()
        Try
            ' The four status elements are filled from FnRtnColValue by column name before any
            ' table is read.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            Dim DR As DataRow
            Dim DRIRDetl As DataRow
            Dim DRLONBaln As DataRow
            Dim DRTBLCONTROL As DataRow
            Dim DRTBLCONTROLDEF As DataRow
            Dim DRTBLOMTASK As DataRow
            ' An empty table is given a blank row here too, so the reads below find DBNull instead
            ' of failing on a missing row.
            If dsFlds.Tables("OTS_tAcctDetl").Rows.Count <= 0 Then
                DR = dsFlds.Tables("OTS_tAcctDetl").NewRow()
                dsFlds.Tables("OTS_tAcctDetl").Rows.Add(DR)
            End If
            With dsFlds.Tables("OTS_tAcctDetl").Rows(0)
                DTXTBrID.Text = FnChkDBNull(.Item("DBrID"), "String")
                TXTBrID.Text = FnChkDBNull(.Item("BrID"), "String")
                DTXTPrdID.Text = FnChkDBNull(.Item("DPrdID"), "String")
                TXTPrdID.Text = FnChkDBNull(.Item("PrdID"), "String")
                DTXTAcctID.Text = FnChkDBNull(.Item("DAcctID"), "String")
                TXTAcctID.Text = FnChkDBNull(.Item("AcctID"), "String")
                TTDProposaldt.Text = FnChkDBNull(.Item("Proposaldt"), "String")
                TTDSanctionDt.Text = FnChkDBNull(.Item("SanctionDt"), "String")
                TTDClosedDt.Text = FnChkDBNull(.Item("ClosedDt"), "String")
                TTNWaiverAmt.Text = FnChkDBNull(.Item("WaiverAmt"), "Double")
                TTNWriteOffAmt.Text = FnChkDBNull(.Item("WriteOffAmt"), "Double")
                ' Clearing first leaves the stored status as the only selected item. The stored
                ' value must match an item's value: otherwise FindByValue returns Nothing and
                ' setting Selected on it throws.
                CBOOTSStatus.ClearSelection()
                CBOOTSStatus.Items.FindByValue(FnChkDBNull(.Item("OTSStatus"), "String")).Selected = True
                ' For these three columns, Decode is paired with the Encode used in
                ' FnAssignToDataset.
                MULBrRecomen.Text = objEncoder.Decode(FnChkDBNull(.Item("BrRecomen"), "String"))
                MULHORecomen.Text = objEncoder.Decode(FnChkDBNull(.Item("HORecomen"), "String"))
                MULRemarks.Text = objEncoder.Decode(FnChkDBNull(.Item("Remarks"), "String"))
                TXTAppROI.Text = FnChkDBNull(.Item("AppROI"), "String")
            End With
            If dsFlds.Tables("LON_tAcctIRDetl").Rows.Count <= 0 Then
                DRIRDetl = dsFlds.Tables("LON_tAcctIRDetl").NewRow()
                dsFlds.Tables("LON_tAcctIRDetl").Rows.Add(DRIRDetl)
            End If
            With dsFlds.Tables("LON_tAcctIRDetl").Rows(0)
                LBLROI.Text = FnChkDBNull(.Item("ROI"), "String")
            End With
            If dsFlds.Tables("LON_tAcctBaln").Rows.Count <= 0 Then
                DRLONBaln = dsFlds.Tables("LON_tAcctBaln").NewRow()
                dsFlds.Tables("LON_tAcctBaln").Rows.Add(DRLONBaln)
            End If
            With dsFlds.Tables("LON_tAcctBaln").Rows(0)
                LBLTotOS.Text = FnChkDBNull(.Item("TotOS"), "String")
            End With
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                DRTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(DRTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                LBLPrincipalDue.Text = FnChkDBNull(.Item("PrincipalDue"), "String")
                LBLInterestDue.Text = FnChkDBNull(.Item("InterestDue"), "String")
                LBLOtherDues.Text = FnChkDBNull(.Item("OtherDues"), "String")
                ' HDNOprBrID, HDNBusinessDt and HDNInterestAndOtherDues are refilled from
                ' TBLCONTROL, mirroring their copy in FnAssignToDataset.
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
                HDNBusinessDt.Value = FnChkDBNull(.Item("BusinessDt"), "String")
                HDNInterestAndOtherDues.Value = FnChkDBNull(.Item("InterestAndOtherDues"), "String")
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                DRTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DRTBLCONTROLDEF)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                DRTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(DRTBLOMTASK)
            End If
            ' The last step hands the whole DataSet, with its TBLOMTASK row ensured just above, to
            ' FnGetOMTaskGroup, after every control has been filled.
            FnGetOMTaskGroup(dsFlds)
        Catch
            Throw
        End Try
    End Function

    Function FnClearParentFrmCtls()
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Blanks the non-key fields, the labels and the TBLCONTROLDEF hidden fields. The branch,
    ''' product and account controls, HDNOprBrID and HDNBusinessDt keep their values; FnClearKeyCtls
    ''' handles product and account.
    ''' </summary>
    Function FnClearCtls()
        Try
            LBLROI.Text = ""
            LBLTotOS.Text = ""
            LBLPrincipalDue.Text = ""
            LBLInterestDue.Text = ""
            LBLOtherDues.Text = ""
            TTDProposaldt.Text = ""
            TTDSanctionDt.Text = ""
            TTDClosedDt.Text = ""
            TTNWaiverAmt.Text = ""
            TTNWriteOffAmt.Text = ""
            ' After this no status is chosen, so FnAssignToDataset will throw unless an item is
            ' selected first.
            CBOOTSStatus.ClearSelection()
            ' The multiline boxes are set from objEncoder.Decode of an empty string instead of a
            ' literal, the same way FnRetriveFromDs fills them.
            MULBrRecomen.Text = objEncoder.Decode("")
            MULHORecomen.Text = objEncoder.Decode("")
            MULRemarks.Text = objEncoder.Decode("")
            HDNInterestAndOtherDues.Value = ""
            TXTAppROI.Text = ""
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
            HDNDisableAll.Value = ""
        Catch
            Throw
        End Try
    End Function

    Function FnClearParentFrmKeyCtls()
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Blanks the product and account pairs but leaves DTXTBrID and TXTBrID alone, so the branch
    ''' stays filled.
    ''' </summary>
    Function FnClearKeyCtls()
        Try
            DTXTPrdID.Text = ""
            TXTPrdID.Text = ""
            DTXTAcctID.Text = ""
            TXTAcctID.Text = ""
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Puts focus on the inner text box of the proposal date, addressed by the id
    ''' TTDProposaldt_TEXT, but only while that control is enabled; after FnEnableCtls(False), for
    ''' example, no focus is set.
    ''' </summary>
    Function FnFocusToFirstCtl()
        Try
            If IsChildPage Then
                If TTDProposaldt.Enabled Then
                    SetFocus("TTDProposaldt_TEXT")
                    Exit Function
                End If
            Else
                If TTDProposaldt.Enabled Then
                    SetFocus("TTDProposaldt_TEXT")
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Switches the editable detail controls and the labels together, while the key controls are
    ''' left to FnEnableKeyCtls. BTNIRAnalysis exposes Disabled instead of Enabled, so the flag is
    ''' inverted: Enabled=True gives Disabled=False.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            LBLROI.Enabled = Enabled
            LBLTotOS.Enabled = Enabled
            LBLPrincipalDue.Enabled = Enabled
            LBLInterestDue.Enabled = Enabled
            LBLOtherDues.Enabled = Enabled
            TTDProposaldt.Enabled = Enabled
            TTDSanctionDt.Enabled = Enabled
            TTDClosedDt.Enabled = Enabled
            TTNWaiverAmt.Enabled = Enabled
            TTNWriteOffAmt.Enabled = Enabled
            CBOOTSStatus.Enabled = Enabled
            MULBrRecomen.Enabled = Enabled
            MULHORecomen.Enabled = Enabled
            MULRemarks.Enabled = Enabled
            BTNIRAnalysis.Disabled = Not (Enabled)
            TXTAppROI.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function

    Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Toggles only BTNIRAnalysis, inverted the same way as in FnEnableCtls.
    ''' </summary>
    Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try
            BTNIRAnalysis.Disabled = Not (Enabled)
        Catch
            Throw
        End Try
    End Function

    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Enables or disables the TXT key boxes. The matching DTXT boxes are not touched, and the
    ''' TTFTXT controls next to them are handled by FnEnableSubKeyCtls.
    ''' </summary>
    Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTBrID.Enabled = Enabled
            TXTPrdID.Enabled = Enabled
            TXTAcctID.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function

    Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sets the three TTFTXT controls through Disabled, the inverse of Enabled, and restyles them:
    ''' True gives the class find, False gives finddisabled.
    ''' </summary>
    Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTBrID.Disabled = Not (Enabled)
            TTFTXTPrdID.Disabled = Not (Enabled)
            TTFTXTAcctID.Disabled = Not (Enabled)
            ' The old class attribute is removed first, so each control ends up with just the
            ' class for its new state.
            TTFTXTBrID.Attributes.Remove("Class")
            TTFTXTPrdID.Attributes.Remove("Class")
            TTFTXTAcctID.Attributes.Remove("Class")
            If Enabled = True Then
                TTFTXTBrID.Attributes.Add("Class", "find")
                TTFTXTPrdID.Attributes.Add("Class", "find")
                TTFTXTAcctID.Attributes.Add("Class", "find")
            Else
                TTFTXTBrID.Attributes.Add("Class", "finddisabled")
                TTFTXTPrdID.Attributes.Add("Class", "finddisabled")
                TTFTXTAcctID.Attributes.Add("Class", "finddisabled")
            End If
        Catch
            Throw
        End Try
    End Function

    Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' When SetXml is True, copies one field of row 0 into Hdnxml, using CtlName as the column
    ''' name. For example, ("Remarks", "OTS_tAcctDetl", True) puts the encoded remarks stored by
    ''' FnAssignToDataset into Hdnxml. With SetXml False nothing happens.
    ''' </summary>
    Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml Then
                ' A table name that is not in dsFlds gives Nothing and throws here, and a column
                ' still holding DBNull cannot convert to the String Value and throws as well.
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Resets row 0 of every table without rebuilding dsFlds, so the table layout from
    ''' FnInitDataset is kept. Afterwards fields hold empty strings or 0 instead of DBNull, and
    ''' IRAnalysis is reset along with the rest of TBLCONTROL.
    ''' </summary>
    Function FnClearDataset()
        Try
            Dim DR As DataRow
            Dim DRIRDetl As DataRow
            Dim DRLONBaln As DataRow
            Dim DRTBLCONTROL As DataRow
            Dim DRTBLCONTROLDEF As DataRow
            Dim DRTBLOMTASK As DataRow
            If dsFlds.Tables("OTS_tAcctDetl").Rows.Count <= 0 Then
                DR = dsFlds.Tables("OTS_tAcctDetl").NewRow()
                dsFlds.Tables("OTS_tAcctDetl").Rows.Add(DR)
            End If
            With dsFlds.Tables("OTS_tAcctDetl").Rows(0)
                .Item("DBrID") = ""
                .Item("BrID") = ""
                .Item("DPrdID") = ""
                .Item("PrdID") = ""
                .Item("DAcctID") = ""
                .Item("AcctID") = ""
                .Item("Proposaldt") = ""
                .Item("SanctionDt") = ""
                .Item("ClosedDt") = ""
                .Item("WaiverAmt") = 0
                .Item("WriteOffAmt") = 0
                .Item("OTSStatus") = ""
                .Item("BrRecomen") = ""
                .Item("HORecomen") = ""
                .Item("Remarks") = ""
                .Item("AppROI") = ""
            End With
            If dsFlds.Tables("LON_tAcctIRDetl").Rows.Count <= 0 Then
                DRIRDetl = dsFlds.Tables("LON_tAcctIRDetl").NewRow()
                dsFlds.Tables("LON_tAcctIRDetl").Rows.Add(DRIRDetl)
            End If
            With dsFlds.Tables("LON_tAcctIRDetl").Rows(0)
                .Item("ROI") = ""
            End With
            If dsFlds.Tables("LON_tAcctBaln").Rows.Count <= 0 Then
                DRLONBaln = dsFlds.Tables("LON_tAcctBaln").NewRow()
                dsFlds.Tables("LON_tAcctBaln").Rows.Add(DRLONBaln)
            End If
            With dsFlds.Tables("LON_tAcctBaln").Rows(0)
                .Item("TotOS") = ""
            End With
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                DRTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(DRTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("PrincipalDue") = ""
                .Item("InterestDue") = ""
                .Item("OtherDues") = ""
                .Item("OprBrID") = ""
                .Item("BusinessDt") = ""
                .Item("IRAnalysis") = ""
                .Item("InterestAndOtherDues") = ""
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                DRTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DRTBLCONTROLDEF)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                DRTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(DRTBLOMTASK)
            End If
            ' As in FnAssignToDataset, ProcClearOMTaskDS receives dsFlds last, after every other
            ' table has been reset.
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace

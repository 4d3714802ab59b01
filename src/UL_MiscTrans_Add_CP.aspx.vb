' Code-behind for an ASP.NET page that keeps its form state in the dsFlds DataSet and the
' ColnEntVar collections and exchanges that state with objOMan as XML. Each round-trip method
' follows one sequence. It stamps evDateTime, serializes ColnEntVar and dsFlds with
' FuncSetXMLString, and passes the XML to an objOMan call. It then loads element 1 of the returned
' array back into the same collections and dataset, returns element 0, and calls FnExecuteTask.
' FnExecuteTask reads the pipe-separated evTaskName list, emits a client script for it, and
' dispatches each name to FnExeCuteServerTasks. FnClearDataset and FnShowNonKeyFlds reset the data
' and switch between key and non-key controls.
Option Infer On

Imports System.Web.UI.Page
Imports System.Web.HttpContext
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Web.Security

Imports THEMEBS.FRW
Imports THEMEBS.FRW.TTXMLMessage
Imports THEMEBS.OM.TTSnap
Imports THEMEBSFRW.FRW
Imports THEMEBSFRW.FRW.TTXMLMessage
Imports THEMEBSFRW.OM.TTSnap
Imports TTDateWeb
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.OM.TTSnapProc
Imports DAL_FAS
Imports OM_FAS
Imports OM_FAS.OMDBObjects
Imports OM_FAS.OMCommonMethods

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPVSO
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Receives the returned error text from every FuncGetXMLString call.
    ''' </summary>
    Dim StrRtnErrMsg As String
    ''' <summary>
    ''' Passed to FuncGetXMLString on every round trip, together with the dataset.
    ''' </summary>
    Dim StrDetXmlSchema As String
    ''' <summary>
    ''' Shared page state with tables TBLCONTROL, INT_tMiscTxnHdr, INT_tMiscTxnDet, TBLCONTROLDEF
    ''' and TBLOMTASK; every round trip reads it and writes the returned values back into it.
    ''' </summary>
    Dim dsFlds As DataSet
    ''' <summary>
    ''' Serialized with dsFlds in every request, and refilled from the reply.
    ''' </summary>
    Dim ColnEntVar() As Collection
    ''' <summary>
    ''' When True, FnShowNonKeyFlds disables all four parent-frame control groups, whatever mode is
    ''' asked for.
    ''' </summary>
    Dim IsChildPage As Boolean

#Region "Functions used across the page are added to Common Fns"
    ''' <summary>
    ''' Resets the first row of each table to blanks, creating that row when a table is empty; only
    ''' row 0 is touched, so any further rows keep their data.
    ''' </summary>
    Public Function FnClearDataset()
        Try

            Dim drControl As DataRow
            Dim drMIBTHdr As DataRow
            Dim drTranDet As DataRow
            Dim drCPRegVO As DataRow
            Dim drSOMTask As DataRow

            ' Adding a blank row first lets the With block below index Rows(0) on an empty table
            ' instead of failing.
            If dsFlds.Tables("TBLCONTROL").Rows.Count() <= 0 Then
                drControl = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drControl)
            End If

            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = ""
                .Item("TranDet_GrdXml") = ""
                .Item("TranDet_TotXml") = ""
                .Item("TranDet_DelRows") = ""
                ' The record count and both amounts are reset to 0, while every other field here
                ' gets an empty string.
                .Item("TranDet_GridRecCnt") = 0
                .Item("DrAmt") = 0
                .Item("CrAmt") = 0
                .Item("OprBrID") = ""
                .Item("BOID") = ""
            End With

            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count() <= 0 Then
                drMIBTHdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drMIBTHdr)
            End If

            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = ""
                .Item("IsRvrsl") = ""
                .Item("BusnDt") = ""
                .Item("InsGrpID") = ""
            End With

            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count() <= 0 Then
                drTranDet = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drTranDet)
            End If

            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                .Item("TxnType") = ""
                .Item("TxnCyID") = ""
                .Item("ValueDt") = ""
                .Item("DBrID") = ""
                .Item("BrID") = ""
                .Item("DPrdID") = ""
                .Item("PrdID") = ""
                .Item("DGlHeadID") = ""
                .Item("GlHeadID") = ""
                .Item("DAcctID") = ""
                .Item("AcctID") = ""
                .Item("Narration") = ""
                .Item("TxnInsGrpSlNo") = ""
                .Item("TxnIDHdr") = ""
                .Item("OptnType") = ""
                .Item("OptnTypeID") = ""
                .Item("OptnID") = ""
            End With


            ' Same create-if-empty step as above, so that Rows(0) of TBLCONTROLDEF exists before
            ' it is blanked.
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count() <= 0 Then
                drCPRegVO = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drCPRegVO)
            End If

            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With

            ' TBLOMTASK only gets its row ensured here; its fields are cleared by
            ' ProcClearOMTaskDS rather than inline.
            If dsFlds.Tables("TBLOMTASK").Rows.Count() <= 0 Then
                drSOMTask = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drSOMTask)
            End If

            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' True enables the non-key groups and disables the key groups; False reverses this. For
    ''' example, a child page with True disables all parent-frame groups, enables its own non-key
    ''' controls, disables its own key controls and focuses the first non-key control.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try

            If Me.IsChildPage = True Then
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

            ' The page's own control groups always follow ShwNonKeyflds, even on a child page.
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)

            ' Passing IsSetFocus as False switches the controls without moving focus.
            If IsSetFocus Then
                If ShwNonKeyflds Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If

        Catch
            Throw
        End Try
    End Function

    Public Function FnFocusToFirstKCtl()
        Try
            ' Both branches focus TXTFASTxnID, and only when it is enabled, so a disabled box
            ' leaves focus where it was.
            If Me.IsChildPage Then
                If TXTFASTxnID.Enabled = True Then SetFocus("TXTFASTxnID")
            Else
                If TXTFASTxnID.Enabled = True Then SetFocus("TXTFASTxnID")
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' FnAssignToDataset runs first so the serialized XML reflects the current controls;
    ''' FnExecuteTask runs last so it sees the evTaskName value returned in the reply.
    ''' </summary>
    Public Function FnExecuteValues()
        Dim strEnvelope As String()
        Try

            FnAssignToDataset()
            ' The stamp is the date in Global_asax.DateFormat, two spaces, then
            ' TimeOfDay.ToString, which gives hours:minutes:seconds with a seven-digit fraction
            ' when present, e.g. "14:05:09.1234567".
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            ' Element 1 of the returned array is the XML reply loaded below, and element 0 is the
            ' function's return value.
            strEnvelope = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(Me.ColnEntVar, Me.dsFlds, Me.StrErrMsg), Me.blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strEnvelope(1), Me.ColnEntVar, Me.dsFlds, Me.StrRtnErrMsg, Me.StrDetXmlSchema)
            FnExecuteValues = strEnvelope(0)
            Me.FnExecuteTask()

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs the same sequence as FnExecuteValues, also through FnSetToDB, so the two differ only in
    ''' name.
    ''' </summary>
    Public Function FnPrintValues()
        Dim strEnvelope As String()
        Try

            FnAssignToDataset()
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strEnvelope = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(Me.ColnEntVar, Me.dsFlds, Me.StrErrMsg), Me.blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strEnvelope(1), Me.ColnEntVar, Me.dsFlds, Me.StrRtnErrMsg, Me.StrDetXmlSchema)
            FnPrintValues = strEnvelope(0)
            Me.FnExecuteTask()

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs the same sequence, but sends the control and event names through FnCallFrmUIEvent so
    ''' the reply can depend on which UI event fired.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Dim strEnvelope As String()
        Try

            FnAssignToDataset()
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strEnvelope = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(Me.ColnEntVar, Me.dsFlds, Me.StrErrMsg), CtlName, EventName, Me.blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strEnvelope(1), Me.ColnEntVar, Me.dsFlds, Me.StrRtnErrMsg, Me.StrDetXmlSchema)
            FnUIEventRtnFuncs = strEnvelope(0)
            Me.FnExecuteTask()

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs without FnAssignToDataset, so the dataset is sent as it stands rather than refreshed
    ''' from the controls.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Dim strEnvelope As String()
        Try
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strEnvelope = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(Me.ColnEntVar, Me.dsFlds, Me.StrErrMsg), Me.blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strEnvelope(1), Me.ColnEntVar, Me.dsFlds, Me.StrRtnErrMsg, Me.StrDetXmlSchema)
            FnPageInitFuncs = strEnvelope(0)
            Me.FnExecuteTask()

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Splits Value on "|" and either builds a script string or runs server tasks. With Value "A|B"
    ''' and FnName "FnExecuteTasks" it returns "FnExecuteTasks('A');FnExecuteTasks('B');". With an
    ''' empty FnName it calls FnExeCuteServerTasks("A") and then FnExeCuteServerTasks("B"), and
    ''' returns Nothing because sbTaskGrp is never assigned.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Dim sbTaskGrp As String
        Dim strSplit() As String
        Dim iLoop As Integer
        Dim uBound As Integer
        Try

            strSplit = Split(Value, "|")

            uBound = strSplit.Length() - 1

            For iLoop = 0 To uBound

                If FnName <> "" Then
                    ' Each name is placed between single quotes exactly as given.
                    sbTaskGrp = sbTaskGrp & FnName & "('" & strSplit(iLoop) & "');"
                Else
                    FnExeCuteServerTasks(strSplit(iLoop))

                End If
            Next

            Return sbTaskGrp

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Turns the evTaskName list from the last reply into client and server work; IsFromPB only
    ''' chooses the startup-script key.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Dim sbTask As String
        Try

            ' The list is kept in ViewState, so it survives into the next postback of the page.
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' An empty list registers no script, runs no server tasks and skips
            ' AsgnEntColintoStorage.
            If ViewState("ScrTaskName") <> "" Then
                sbTask = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' RegisterStartupScript ignores a second script under a key already used in the
                ' same request, so the two keys let both scripts be emitted.
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", sbTask)
                Else
                    RegisterStartupScript("DefaultExecuteTask", sbTask)
                End If
                ' A second pass over the same list with an empty function name runs each task on
                ' the server.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns fixed XML pairing each page control name with its display caption; several entries
    ''' carry an empty caption element.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            Return "<DETAIL>  <Table>    <PageCtlName>AcctID</PageCtlName>    <PageCtlCaption>Account ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BOID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>BrID</PageCtlName>    <PageCtlCaption>Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BusnDt</PageCtlName>    <PageCtlCaption>Business Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CrAmt</PageCtlName>    <PageCtlCaption>Credit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DrAmt</PageCtlName>    <PageCtlCaption>Debit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FASTxnID</PageCtlName>    <PageCtlCaption>Transaction ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GlHeadID</PageCtlName>    <PageCtlCaption>GL Head ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>IBTNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>InsGrpID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>IsRvrsl</PageCtlName>    <PageCtlCaption>Reversal</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Narration</PageCtlName>    <PageCtlCaption>Narration</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OptnID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnType</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnTypeID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Miscellaneous Business Operation</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrdID</PageCtlName>    <PageCtlCaption>Product ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TranDet</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnCyID</PageCtlName>    <PageCtlCaption>Currency ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TxnIDHdr</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnInsGrpSlNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnType</PageCtlName>    <PageCtlCaption>Transaction Type</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ValueDt</PageCtlName>    <PageCtlCaption>Value Date</PageCtlCaption>  </Table></DETAIL>"
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Takes one name from the split evTaskName list; names that match no Case pass through with no
    ''' action.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)

        Try

            Select Case TaskName

                Case "CreditTxn"

                Case "DebitTxn"

                Case "HideKeyFlds"


            End Select

        Catch
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace

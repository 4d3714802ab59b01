' Code-behind for a branch task parameter link page that keeps its form state in the shared
' dataset dsFlds and exchanges it as XML with objOMan. FnClearDataset gives each table a blank
' first row, and FnShowNonKeyFlds switches between editing key fields and non-key fields. Save,
' UI-event and page-init calls all follow the same round trip: stamp evDateTime, serialize dsFlds
' with objXmlMsg, call objOMan, then parse the second element of the reply back into dsFlds. Each
' round trip ends with FnExecuteTask, which reads evTaskName from the refreshed dataset and turns
' its pipe-separated task names into client startup script and server-side task calls.
#Region "Imports"

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports WELNONOFRW.FRW
Imports System.Web
Imports WELNONO.FAS.OM

#End Region

Namespace WELNONO
Partial Public Class UL_BrTaskPrmLink_Add
    Inherits System.Web.UI.Page

#Region "Global Declarations"
#End Region

#Region "Screen level Functions"

    ''' <summary>
    ''' Only row 0 of each table is touched, and any further rows keep their values; each table is
    ''' first given a row when empty, because Rows(0) on an empty table would throw.
    ''' </summary>
    Function FnClearDataset() As Object
        Try
            Dim drTaskPrmLink As DataRow
            Dim drControl As DataRow
            Dim drTaskPrmEntity As DataRow
            Dim drControlDef As DataRow
            Dim drTBLOMTASK As DataRow
            If dsFlds.Tables("FAS_tTaskPrmLink").Rows.Count <= 0 Then
                drTaskPrmLink = dsFlds.Tables("FAS_tTaskPrmLink").NewRow()
                dsFlds.Tables("FAS_tTaskPrmLink").Rows.Add(drTaskPrmLink)
            End If
            With dsFlds.Tables("FAS_tTaskPrmLink").Rows(0)
                .Item("DBrId") = ""
                .Item("BrId") = ""
                .Item("DTaskId") = ""
                .Item("TaskId") = ""
                .Item("ExecTime") = ""
                .Item("PrmId") = ""
                .Item("Prmvalue") = ""
                .Item("TskBrLnk_FK") = ""
            End With
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drControl = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drControl)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                '----Child Grid Columns-----------
                .Item("PrmDet_GrdXml") = ""
                .Item("PrmDet_TotXml") = ""
                .Item("PrmDet_DelRows") = ""
                ' The record count is reset to the number 0 rather than an empty string, unlike
                ' the other control columns.
                .Item("PrmDet_GridRecCnt") = 0
                .Item("Note") = ""
                .Item("OprBrID") = ""
            End With
            If dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Count <= 0 Then
                drTaskPrmEntity = dsFlds.Tables("FAS_tTaskPrmEntity").NewRow()
                dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Add(drTaskPrmEntity)
            End If
            With dsFlds.Tables("FAS_tTaskPrmEntity").Rows(0)
                .Item("PrmName") = ""
                .Item("OptionalPrm") = ""
                .Item("OutputPrm") = ""
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drControlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drControlDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
            End With

            ' TBLOMTASK only gets a row here and none of its columns are blanked directly; the
            ' dataset is then handed to ProcClearOMTaskDS.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drTBLOMTASK)
            End If

            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' On a child page every parent-form control group is disabled whatever ShwNonKeyflds is;
    ''' otherwise parent and own controls follow the same split, non-key groups taking ShwNonKeyflds
    ''' and key groups its opposite. For example, False enables only the key groups and focuses the
    ''' first key control.
    ''' </summary>
    Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)

        Try
            If IsChildPage = True Then
                Call FnEnableParentFrmCtls(False)
                Call FnEnableParentFrmSubCtls(False)
                Call FnEnableParentFrmKeyCtls(False)
                Call FnEnableParentFrmSubKeyCtls(False)
            Else
                Call FnEnableParentFrmCtls(ShwNonKeyflds)
                Call FnEnableParentFrmSubCtls(ShwNonKeyflds)
                Call FnEnableParentFrmKeyCtls(Not ShwNonKeyflds)
                Call FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)
            End If
            Call FnEnableCtls(ShwNonKeyflds)
            Call FnEnableSubCtls(ShwNonKeyflds)
            Call FnEnableKeyCtls(Not ShwNonKeyflds)
            Call FnEnableSubKeyCtls(Not ShwNonKeyflds)
            If IsSetFocus = True Then
                If ShwNonKeyflds = True Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Both branches do the same thing, focusing TXTBrId only while it is enabled.
    ''' </summary>
    Function FnFocusToFirstKCtl()
        Try
            If IsChildPage = True Then
                If TXTBrId.Enabled = True Then SetFocus("TXTBrId")
            Else
                If TXTBrId.Enabled = True Then SetFocus("TXTBrId")
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' FnAssignToDataset runs before serialization so whatever it places in dsFlds is part of the
    ''' XML sent; the reply in arrMsg(1) is parsed back into dsFlds before FnExecuteTask reads
    ''' evTaskName from it, while arrMsg(0) is the return value.
    ''' </summary>
    Function FnExecuteValues()
        Try
            Dim arrMsg() As String
            Call FnAssignToDataset()
            ' The timestamp is the date in Global_asax.DateFormat, two spaces, then the time of
            ' day in TimeSpan string form.
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay().ToString, False)
            ' blnAllowOverride is passed through to FnSetToDB unchanged.
            arrMsg = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = arrMsg(0)
            Call FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same round trip as FnExecuteValues but through FnCallFrmUIEvent, which also gets the control
    ''' and event names; arrMsg(0) is taken as the result before the reply XML is parsed.
    ''' </summary>
    Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try

            Dim arrMsg() As String

            Call FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay().ToString, False)

            arrMsg = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName)
            FnUIEventRtnFuncs = arrMsg(0)
            objXmlMsg.FuncGetXMLString(arrMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Call FnExecuteTask()

        Catch

            Throw

        End Try

    End Function

    ''' <summary>
    ''' Unlike the other round trips, FnAssignToDataset is not called, so dsFlds is sent exactly as
    ''' it currently stands.
    ''' </summary>
    Function FnPageInitFuncs() As String
        Dim arrMsg() As String

        Try
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay().ToString, False)
            arrMsg = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(arrMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = arrMsg(0)
            Call FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Splits Value on "|". With a function name it returns one call per piece, so "A|B" with
    ''' "FnExecuteTasks" gives "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty name it
    ''' calls FnExeCuteServerTasks once per piece and returns Nothing. An empty Value still yields
    ''' one empty piece.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal [Value] As String, ByVal FnName As String) As String
        Dim arrString() As String
        Dim counter As Integer
        Dim Max As Integer
        Try
            arrString = Split([Value], "|")
            Max = arrString.Length - 1
            For counter = 0 To Max
                If FnName <> "" Then
                    FnSplitTaskGrp &= FnName & "('" & arrString(counter) & "');"
                Else
                    Call FnExeCuteServerTasks(arrString(counter))
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The task list is kept in ViewState under ScrTaskName, and nothing is registered or run when
    ''' it is empty.
    ''' </summary>
    Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Dim strScript As String
        Try
            Me.ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If Me.ViewState("ScrTaskName") <> "" Then
                strScript = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(Me.ViewState("ScrTaskName"), "FnExecuteTasks") & "</" & "SCRIPT>"
                If IsFromPB = False Then
                    ' RegisterStartupScript keeps only the first script per key in a request, so
                    ' the postback path uses its own key and can register alongside the normal
                    ' one.
                    Page.RegisterStartupScript("ExecuteTask", strScript)
                Else
                    Page.RegisterStartupScript("DefaultExecuteTask", strScript)
                End If
                ' The same names are then run server-side, after the client script has been built.
                Call FnSplitTaskGrp(Me.ViewState("ScrTaskName"), "")
                ' Called only when at least one task name was present.
                Call AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Maps each page control name to its display caption; PrmDet and TskBrLnk_FK have empty
    ''' captions and PGCaption holds the page title.
    ''' </summary>
    Function FnXMLforCaption() As String
        Try
            Return "<DETAIL>  <Table>    <PageCtlName>BrId</PageCtlName>    <PageCtlCaption>Branch Id</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ExecTime</PageCtlName>    <PageCtlCaption>Execute Time</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Note</PageCtlName>    <PageCtlCaption>Note :</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OptionalPrm</PageCtlName>    <PageCtlCaption>Optional Parameter</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OutputPrm</PageCtlName>    <PageCtlCaption>Output Parameter</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Branch Task Parameter Link</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrmDet</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>PrmId</PageCtlName>    <PageCtlCaption>Parameter Id</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrmName</PageCtlName>    <PageCtlCaption>Parameter Name</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Prmvalue</PageCtlName>    <PageCtlCaption>Parameter Value</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TaskId</PageCtlName>    <PageCtlCaption>Task Id</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TskBrLnk_FK</PageCtlName>    <PageCtlCaption />  </Table></DETAIL>"
        Catch
            Throw
        End Try
    End Function

    Private Function FnExeCuteServerTasks(ByVal TaskName As String) As Object
        Try
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace

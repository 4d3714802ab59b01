' Page code-behind for viewing and editing a task entity. The task's fields live in the DataSet
' dsFlds, which is sent as XML, with ColnEntVar, to objOMan and then reloaded from the XML it
' returns. Each round trip stamps evDateTime, serializes through objXmlMsg.FuncSetXMLString, calls
' objOMan, and reloads element 1 of the returned array into the same dsFlds and ColnEntVar. Only
' then does it call FnExecuteTask, so the evTaskName it reads is the value just returned.
' FnExecuteTask turns a "|"-separated task list into browser script calls and into server-side
' calls.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Web.HttpContext
Imports WELNONOFRW.FRW
Imports WELNONO.FAS.OM
Imports WELNONO.FAS.DAL
Imports System.Web.HttpServerUtility
Imports System.IO
Imports System.Web
Namespace WELNONO
Partial Public Class UL_TaskEntity_View
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Passed to FuncGetXMLString on every reload of the server response.
    ''' </summary>
    Private StrRtnErrMsg As String
    ''' <summary>
    ''' Passed with StrRtnErrMsg to FuncGetXMLString on every reload.
    ''' </summary>
    Private StrDetXmlSchema As String
    ''' <summary>
    ''' Holds the tables FAS_tTaskEntity, TBLCONTROL, FAS_tTaskPrmEntity, TBLCONTROLDEF and
    ''' TBLOMTASK; this class reads and writes only row 0 of each.
    ''' </summary>
    Private dsFlds As DataSet
    ''' <summary>
    ''' Serialized and reloaded together with dsFlds on every server round trip.
    ''' </summary>
    Private ColnEntVar() As Collection
    ''' <summary>
    ''' When True, FnShowNonKeyFlds disables every parent-frame control group whatever argument it
    ''' is given.
    ''' </summary>
    Private IsChildPage As Boolean
    ''' <summary>
    ''' The key control that FnFocusToFirstKCtl gives focus to.
    ''' </summary>
    Protected WithEvents TXTTaskId As Global.TTtext.FRW.TTtext
    ''' <summary>
    ''' Makes sure each table has a row 0, then blanks its fields. If a table already holds several
    ''' rows, only the first is cleared. A table name missing from dsFlds makes Tables return
    ''' Nothing, so the Rows access throws, and Catch rethrows that unchanged.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            Dim dr As DataRow
            Dim drControl As DataRow
            Dim drParamDet As DataRow
            Dim drControlDef As DataRow
            Dim drTaskMst As DataRow
            If (dsFlds.Tables("FAS_tTaskEntity").Rows.Count <= 0) Then
                dr = dsFlds.Tables("FAS_tTaskEntity").NewRow
                dsFlds.Tables("FAS_tTaskEntity").Rows.Add(dr)
            End If
            With dsFlds.Tables("FAS_tTaskEntity").Rows(0)
                .Item("TaskId") = ""
                .Item("TaskName") = ""
                .Item("TaskType") = ""
                .Item("QryTxt") = ""
                .Item("Path") = ""
                .Item("CompName") = ""
                .Item("CompNameSpace") = ""
                .Item("CompClass") = ""
                .Item("CompFnName") = ""
                .Item("CompFnRtnType") = ""

            End With
            If (dsFlds.Tables("TBLCONTROL").Rows.Count <= 0) Then
                drControl = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drControl)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)

                .Item("ParamDet_GrdXml") = ""
                .Item("ParamDet_TotXml") = ""
                .Item("ParamDet_DelRows") = ""
                ' The grid record count is reset to the number 0, not to an empty string like the
                ' other columns.
                .Item("ParamDet_GridRecCnt") = 0
                .Item("OprBrID") = ""
            End With
            If (dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Count <= 0) Then
                drParamDet = dsFlds.Tables("FAS_tTaskPrmEntity").NewRow
                dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Add(drParamDet)
            End If
            With dsFlds.Tables("FAS_tTaskPrmEntity").Rows(0)

                .Item("PrmName") = ""
                .Item("PrmType") = ""
                .Item("OptionalPrm") = ""
                .Item("OutputPrm") = ""
                .Item("PrmId") = ""
            End With
            If (dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0) Then
                drControlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drControlDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
            End With
            If (dsFlds.Tables("TBLOMTASK").Rows.Count <= 0) Then
                drTaskMst = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drTaskMst)
            End If
            ' The row added just above guarantees TBLOMTASK has a row before the whole DataSet is
            ' handed over for clearing.
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Key and non-key controls are always set to opposite states. With True, non-key and sub
    ''' controls are enabled and key controls disabled; False reverses this, for a key-entry state.
    ''' Focus follows whichever group ends up enabled.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try

            ' A child page locks all four parent-frame groups, while its own controls below are
            ' still toggled normally.
            If IsChildPage Then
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

            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)

            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)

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
    ''' <summary>
    ''' Either branch gives focus to TXTTaskId, and only when that control is enabled.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try

            If IsChildPage Then
                If TXTTaskId.Enabled Then
                    SetFocus("TXTTaskId")
                End If
            Else
                If TXTTaskId.Enabled Then
                    SetFocus("TXTTaskId")
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Control values go into dsFlds first, so the XML sent to FnSetToDB reflects what the user
    ''' entered.
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            Dim strVal As String()
            FnAssignToDataset()
            ' The stamp is the date in Global_asax.DateFormat, two spaces, then TimeSpan text; for
            ' 14:05:09.5 the time part reads "14:05:09.5000000".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            ' The returned array is used by position: element 1 is the XML reloaded into dsFlds,
            ' and element 0 is the value this function returns.
            strVal = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = strVal(0)
            ' Runs after the reload so it sees any evTaskName the server set.
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same round trip as FnExecuteValues, but it also sends the name of the control and event that
    ''' fired.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            Dim strVal As String()
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strVal = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName)
            objXmlMsg.FuncGetXMLString(strVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = strVal(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Unlike the other two round trips, it does not copy control values into dsFlds first, so
    ''' dsFlds is sent as it currently stands.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            Dim strVal As String()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strVal = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(strVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = strVal(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Splits Value on "|". With a function name, Value "A|B" and FnName "FnExecuteTasks" give
    ''' "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty FnName, each part goes to
    ''' FnExeCuteServerTasks and the result is Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim strval() As String
            Dim ICount As Integer
            Dim strServerTskName As String

            strval = Split(Value, "|")
            For ICount = 0 To strval.Length - 1
                If FnName <> "" Then
                    strServerTskName &= FnName & "('" & strval(ICount) & "');"
                Else
                    FnExeCuteServerTasks(strval(ICount))
                End If
            Next
            Return strServerTskName
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies evTaskName into ViewState so the task list survives to later postbacks. When it is
    ''' non-empty, the method emits one script block of JavaScript calls, runs the same names on the
    ''' server, and then calls AsgnEntColintoStorage.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            Dim strScrCode As String

            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If ViewState("ScrTaskName") <> "" Then
                strScrCode = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(CType(ViewState("ScrTaskName"), String), "FnExecuteTasks") & "</SCRIPT>"
                ' The two script keys let a push-button call and an ordinary call each register
                ' their own block. A second registration under a key already used in the same
                ' response is ignored.
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", strScrCode)
                Else
                    RegisterStartupScript("DefaultExecuteTask", strScrCode)
                End If
                FnSplitTaskGrp(CType(ViewState("ScrTaskName"), String), "")
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns fixed XML with 18 Table entries, each pairing a page control name with its caption.
    ''' PGCaption holds the page heading, and ParamDet has an empty caption.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try

            Return "<DETAIL>" & _
  "  <Table>" & _
  "    <PageCtlName>CompClass</PageCtlName>" & _
  "    <PageCtlCaption>Class Name</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>CompFnName</PageCtlName>" & _
  "    <PageCtlCaption>Function Name</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>CompFnRtnType</PageCtlName>" & _
  "    <PageCtlCaption>Function Return Type</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>CompName</PageCtlName>" & _
  "    <PageCtlCaption>Component Name</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>CompNameSpace</PageCtlName>" & _
  "    <PageCtlCaption>Namespace Name</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>OprBrID</PageCtlName>" & _
  "    <PageCtlCaption>OprBrID</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>OptionalPrm</PageCtlName>" & _
  "    <PageCtlCaption>Optional Parameter</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>OutputPrm</PageCtlName>" & _
  "    <PageCtlCaption>Output Parameter</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>ParamDet</PageCtlName>" & _
  "    <PageCtlCaption />" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>Path</PageCtlName>" & _
  "    <PageCtlCaption>Component Path</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>PGCaption</PageCtlName>" & _
  "    <PageCtlCaption>Task Entity Details</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>PrmId</PageCtlName>" & _
  "    <PageCtlCaption>Parameter Id</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>PrmName</PageCtlName>" & _
  "    <PageCtlCaption>Parameter Name</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>PrmType</PageCtlName>" & _
  "    <PageCtlCaption>Parameter Type</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>QryTxt</PageCtlName>" & _
  "    <PageCtlCaption>SP Name</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>TaskId</PageCtlName>" & _
  "    <PageCtlCaption>Task Id</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>TaskName</PageCtlName>" & _
  "    <PageCtlCaption>Task Name</PageCtlCaption>" & _
  "  </Table>" & _
  "  <Table>" & _
  "    <PageCtlName>TaskType</PageCtlName>" & _
  "    <PageCtlCaption>Task Type</PageCtlCaption>" & _
  "  </Table>" & _
  "</DETAIL>"


        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Called by FnSplitTaskGrp once for each task name. Its Try block holds no statements, so a
    ''' call does nothing beyond returning.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
        Try

        Catch
            Throw
        End Try
    End Function
End Class
End Namespace

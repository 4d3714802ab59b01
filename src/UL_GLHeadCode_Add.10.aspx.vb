' Code-behind for the GL head code page that exchanges the page's field data with objOMan as XML
' messages. Each public entry point stamps evDateTime, serializes ColnEntVar and dsFlds through
' objXmlMsg, and calls one objOMan method: FnSetToDB, FnCallFrmUIEvent or FnInitPage. The reply
' array's second element is read back into the same collections, and the first element becomes the
' return value. FnExecuteTask then reads the evTaskName value and runs each task it names, both as
' browser script and through the server-side task switch, so it must come after the reply is
' loaded.
Imports WELNONOFRW.FRW
Imports Microsoft.VisualBasic
Imports WELNONO.FAS.OM
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data

Namespace WELNONO
Partial Public Class UL_GLHeadCode_Add
    Inherits System.Web.UI.Page

    'Set Focus to First Key Control
    Public Function FnFocusToFirstKCtl()
        Try

            ' Both branches do the same thing, so focus moves to TXTGLHeadId whenever that control
            ' is enabled, whether or not the page is a child page.
            If IsChildPage Then
                If TXTGLHeadId.Enabled Then
                    SetFocus("TXTGLHeadId")
                End If
            Else
                If TXTGLHeadId.Enabled Then
                    SetFocus("TXTGLHeadId")
                End If
            End If

        Catch
            Throw
        End Try
    End Function


    '**************************************************
    'Added New Functions for Calling from toolbar
    'Added on 03-02-2009
    '**************************************************
    Public Function FnExecuteValues()
        Try
            ' Values are assigned to the dataset before the timestamp and serialization, so the
            ' outgoing message reflects the current controls. evDateTime is the date in
            ' Global_asax.DateFormat, two spaces, then the time of day.
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString(), False)
            ' The reply is indexed as ar(0) and ar(1), so objOMan must return at least two
            ' elements. Any exception is rethrown unchanged to the caller.
            Dim ar() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(ar(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = ar(0)
            ' Tasks are run only after FuncGetXMLString has loaded the reply, so evTaskName holds
            ' the value that came back.
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function


    Public Function FnPrintValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString(), False)

            ' Printing follows the same FnSetToDB path as FnExecuteValues.
            Dim ar() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(ar(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = ar(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString(), False)

            ' The control and event names travel alongside the message, letting objOMan tell which
            ' UI event fired.
            Dim ar() As String = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName)
            objXmlMsg.FuncGetXMLString(ar(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = ar(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    Public Function FnPageInitFuncs() As String
        Try
            ' Unlike the other entry points, FnAssignToDataset is not called here before the
            ' message is built.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString(), False)
            Dim ar() As String = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(ar(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = ar(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function


    'To Split the Task into groups
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            ' With FnName "FnExecuteTasks" and Value "A|B", the result is
            ' "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty FnName, each part goes to
            ' FnExeCuteServerTasks and nothing is appended, so the function returns Nothing.
            Dim StrArr() As String = Split(Value, "|")
            Dim IntMaxCnt As Integer = StrArr.Length - 1
            For IntCntr As Integer = 0 To IntMaxCnt
                If FnName <> "" Then
                    FnSplitTaskGrp += FnName + "('" + StrArr(IntCntr) + "');"
                Else
                    FnExeCuteServerTasks(StrArr(IntCntr))
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ' The task list is stored in ViewState and is processed only when it is non-empty.
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If ViewState("ScrTaskName") <> "" Then
                Dim StrJaveSCr As String = "<SCRIPT language='javascript'>" + FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") + "</SCRIPT>"
                ' The script key depends on IsFromPB. Registering a second script under the same
                ' key in one request has no effect.
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", StrJaveSCr)
                Else
                    RegisterStartupScript("DefaultExecuteTask", StrJaveSCr)
                End If
                ' A second pass with an empty FnName runs the same task names through the
                ' server-side switch.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function

    Public Function FnXMLforCaption() As String
        Try
            ' Each Table entry pairs a page control name with its caption. GLHeadDet has an empty
            ' caption.
            Return "<DETAIL>  <Table>    <PageCtlName>BALCATGID</PageCtlName>    <PageCtlCaption>BalSheet Category ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BALCatgName</PageCtlName>    <PageCtlCaption>BalSheet Category Name</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CatgId</PageCtlName>    <PageCtlCaption>CatgId</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CatgName</PageCtlName>    <PageCtlCaption>CatgName</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CyId</PageCtlName>    <PageCtlCaption>Currency Id</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DirectPosting</PageCtlName>    <PageCtlCaption>Direct Posting</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GLHeadDet</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>GLHeadId</PageCtlName>    <PageCtlCaption>GL Head ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>HasLwLvl</PageCtlName>    <PageCtlCaption>HasLwLvl</PageCtlCaption>  </Table>  <Table>    <PageCtlName>HeadCatg</PageCtlName>    <PageCtlCaption>Head Category</PageCtlCaption>  </Table>  <Table>    <PageCtlName>HeadName</PageCtlName>    <PageCtlCaption>Head Name</PageCtlCaption>  </Table>  <Table>    <PageCtlName>HeadType</PageCtlName>    <PageCtlCaption>Head Type</PageCtlCaption>  </Table>  <Table>    <PageCtlName>MultiCyId</PageCtlName>    <PageCtlCaption>Multi Currency(Y/N)</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Head Code Creation</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PostedHead</PageCtlName>    <PageCtlCaption>Posted Head</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TopLvlHeadId</PageCtlName>    <PageCtlCaption>Top Level Head ID</PageCtlCaption>  </Table></DETAIL>"
        Catch
            Throw
        End Try
    End Function

    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
        Try
            ' Only "Disable" and "Enable" are matched, and neither case has any statements. Any
            ' other task name matches no case.
            Select Case TaskName
                Case "Disable"

                Case "Enable"

            End Select
        Catch
            Throw
        End Try
    End Function

End Class
End Namespace

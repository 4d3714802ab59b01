Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Services


Imports FASTYPE

Imports FAS.CommFunctions
Imports WELNONO
Imports TTDateWeb
Imports FAS.OM
Imports System.Xml

Imports TTPLNET.TTlogger

Imports System.Web.HttpContext
Imports TTMessage

Imports WELNONOFRW
Imports System.DBNull
Imports System.DateTime
Imports System.Web.Hosting
Imports System.Web.UI.Page


Namespace WELNONO
Partial Public Class UL_GLHeadCode_View
    Inherits System.Web.UI.Page


#Region "ReqTran Declarations Space"

#End Region

#Region " Collection Enterprise variable Declaration and method "

#End Region

    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, _
           ByVal EventName As String) As String

        Try

            ''*** Move XML values to DataSet
            FnAssignToDataset()

            ''*** When this method is called on change of dropdown then update 
            ''   DateTime column value with current date and time for Incremental SQL

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & (Now.TimeOfDay.ToString), False)

            ' The evDateTime value set above is already in dsFlds when it is turned into XML, so
            ' the server sees the time of this call. ArrRes(0) is passed back to the page and
            ' ArrRes(1) holds the returned XML.
            Dim ArrRes() As String = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName)

            ''*** Move DataSet values to XML
            objXmlMsg.FuncGetXMLString(ArrRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            ' FnExecuteTask must run after FuncGetXMLString, because it reads evTaskName from the
            ' values the server just returned.
            FnUIEventRtnFuncs = ArrRes(0)

            ''*** This method is used for excuting task before or after server call
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' FnPageInitFuncs method  is used to retun Page Initials Functons to Aspx Page.
    ''' </summary>
    ''' <remarks></remarks>


    Public Function FnPageInitFuncs() As String
        Try

            ''*** When this method is called coming first for first page initialization 
            ''   then update DateTime column value with current date and time for Incremental SQL

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & (Now.TimeOfDay.ToString), False)

            ' Same order as FnUIEventRtnFuncs: stamp evDateTime, send the XML, load ArrRes(1)
            ' back, then run the returned tasks.
            Dim ArrRes() As String = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))

            ''*** Move DataSet values to XML
            objXmlMsg.FuncGetXMLString(ArrRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnPageInitFuncs = ArrRes(0)

            ''*** This method is used for excuting task before or after server call
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function

#Region "Task Group Function"


    ''' <summary>
    ''' FnSplitTaskGrp is used for spliting the task group
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <param name="FnName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>


    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String

        Try
            Dim ArrTaskXSD() As String
            Dim ScrptName As String
            Dim bd As Integer

            ' retrieve the task names as an array
            ArrTaskXSD = Split(Value, "|")

            ' Value "A|B" gives two tasks; with FnName "FnExecuteTasks" the result is
            ' "FnExecuteTasks('A');FnExecuteTasks('B');".
            Dim upperbnd As Integer = ArrTaskXSD.Length - 1
            For bd = 0 To upperbnd ' get each table values
                If FnName <> "" Then
                    ScrptName &= FnName & "('" & ArrTaskXSD(bd) & "');"

                Else
                    ' With an empty FnName nothing is appended, so the return value stays Nothing
                    ' and only the server-side calls take effect.
                    FnExeCuteServerTasks(ArrTaskXSD(bd))
                End If
            Next bd
            Return (ScrptName)

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' FnExecuteTask is used for execting task
    ''' </summary>
    ''' <param name="IsFromPB"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>


    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String

        Try
            ' Kept in ViewState so the last returned task list is still available on the next
            ' postback.
            Me.ViewState.Item("ScrTaskName") = FnRtnColValue("evTaskName")

            ' A missing or empty task name skips both the script and the server-side pass.
            If Me.ViewState.Item("ScrTaskName") <> "" Then
                Dim ScrptName As String = "<SCRIPT language='javascript'>" & _
                                          FnSplitTaskGrp(Me.ViewState.Item("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                If IsFromPB = False Then
                    ' Startup scripts are registered once per key in a request, so the IsFromPB
                    ' call uses its own key and is not dropped when the other key is already
                    ' registered.
                    RegisterStartupScript("ExecuteTask", ScrptName)
                Else
                    RegisterStartupScript("DefaultExecuteTask", ScrptName)
                End If

                ' Second pass over the same list, this time running each task on the server
                ' instead of building script.
                FnSplitTaskGrp(Me.ViewState.Item("ScrTaskName"), "")

                AsgnEntColintoStorage()


            End If

        Catch
            Throw
        End Try
    End Function

#End Region  'Task Group Function


    Public Function FnXMLforCaption() As String
        Try
            ' Each Table pairs a control name with its caption; GLHeadDet has an empty caption
            ' element and PGCaption holds the page title.
            Return "<DETAIL>  <Table>    <PageCtlName>CatgId</PageCtlName>    <PageCtlCaption>CatgId</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CatgName</PageCtlName>    <PageCtlCaption>CatgName</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CyId</PageCtlName>    <PageCtlCaption>Currency Id</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DirectPosting</PageCtlName>    <PageCtlCaption>Direct Posting</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GLHeadDet</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>GLHeadId</PageCtlName>    <PageCtlCaption>GL Head ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>HasLwLvl</PageCtlName>    <PageCtlCaption>HasLwLvl</PageCtlCaption>  </Table>  <Table>    <PageCtlName>HeadCatg</PageCtlName>    <PageCtlCaption>Head Category</PageCtlCaption>  </Table>  <Table>    <PageCtlName>HeadName</PageCtlName>    <PageCtlCaption>Head Name</PageCtlCaption>  </Table>  <Table>    <PageCtlName>HeadType</PageCtlName>    <PageCtlCaption>Head Type</PageCtlCaption>  </Table>  <Table>    <PageCtlName>MultiCyId</PageCtlName>    <PageCtlCaption>Multi Currency(Y/N)</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Head Code Creation</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PostedHead</PageCtlName>    <PageCtlCaption>Posted Head</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TopLvlHeadId</PageCtlName>    <PageCtlCaption>Top Level Head ID</PageCtlCaption>  </Table></DETAIL>"

        Catch
            Throw
        End Try
    End Function

#Region "ExecuteServerTasks - Functions"
    ''' <summary>
    ''' FNExeCuteServerTasks method is used for executing server task
    ''' </summary>
    ''' <param name="TaskName"></param>
    ''' <remarks></remarks>

    Private Function FnExeCuteServerTasks(ByVal TaskName As String)

    End Function

#End Region 'ExecuteServerTasks  - Functions
End Class
End Namespace

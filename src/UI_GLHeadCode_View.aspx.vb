' Code-behind for a page that, on each request, confirms the user session and menu access, then
' either builds the screen's entity collection, dataset (dsFlds) and caption XML on first load, or
' restores them from ViewState and Session on postback. Page_Init only runs InitializeComponent,
' and Page_Load does the rest. ViewState carries IsChildPage, IsFromPostBack, ScrType and the
' caption and schema strings between postbacks. Session carries the user identity, dsFlds and the
' hand-back from child screens through BtnTriggered and the page-prefixed PrntTlBarAXN and Dsflds
' keys. State is written back to storage only when Page_Load reaches its end.
Imports OM_FAS
Imports DAL_FAS
Imports WELNONOFRW.FRW

Namespace WELNONO
Partial Public Class UL_GLHeadCode_View
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Server controls from the markup; WithEvents lets handlers bind to their events through
    ''' Handles clauses.
    ''' </summary>
    Protected WithEvents tdBusDt As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedBy As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedDate As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecStatus As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecModifiedStatus As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbUsrPnl As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbDatePnl As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbOprTag As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbProcess As System.Web.UI.WebControls.Label
    Protected WithEvents HDN_HDU_PK_ID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_URL As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNDisableAll As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents CHKDirectPosting As System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKMultiCyId As System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKPostedHead As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DVLBTopLvlHeadId As System.Web.UI.WebControls.TextBox
    Protected WithEvents HDNOprBrID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LCBOCyId As System.Web.UI.WebControls.Label
    Protected WithEvents LCHKDirectPosting As System.Web.UI.WebControls.Label
    Protected WithEvents LCHKMultiCyId As System.Web.UI.WebControls.Label
    Protected WithEvents LCHKPostedHead As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTCatgId As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTCatgName As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGLHeadId As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTHasLwLvl As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBHeadCatg As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBHeadName As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBHeadType As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBTopLvlHeadId As System.Web.UI.WebControls.Label
    Protected WithEvents TREGLHeadDet As TTSelector.TTTreeView
    Protected WithEvents TTFTXTGLHeadId As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TXTCatgId As TTtext.FRW.TTtext
    Protected WithEvents TXTCatgName As TTtext.FRW.TTtext
    Protected WithEvents TXTHasLwLvl As TTtext.FRW.TTtext
    Protected WithEvents VLBHeadCatg As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBHeadName As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBHeadType As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBTopLvlHeadId As System.Web.UI.WebControls.TextBox
    Protected WithEvents VVLBHeadType As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBTopLvlHeadId As System.Web.UI.WebControls.Label

    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl
    '-----------------------------------
    'Procedure    : Page_Init
    'Purpose      : This event is triggered at the beginning of each
    '               individual control's initialization (Controls can 
    '               modify / add their attributes here)
    '------------------------------------
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        ' Any initialization failure is published, and the user is sent to the common error page
        ' instead of getting a partial page.
        Try
            InitializeComponent()
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            ' The message goes into Session because page state does not survive the redirect on
            ' the next line.
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strLang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    '-----------------------------------
    'Procedure    : Page_Load
    'Purpose      : This is the beginning of the Page object lifecycle
    '------------------------------------
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strScript As String
        Dim StratMnuAction() As String
        Dim StrCilentScript As String
        Dim objXML As System.Xml.XmlDocument
        Dim strOprRtn As String
        Dim objReturn As Object
        Dim ex As Exception
        Try
            ' Session.Timeout is in minutes, so it is scaled to milliseconds for setTimeout; a
            ' 20-minute timeout gives 20 * 60 * 1000 = 1,200,000 ms before FnSessionEnded runs in
            ' the browser.
            strScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & (Session.Timeout * 60 * 1000) & ")</script>"
            RegisterStartupScript("SessionExp", strScript)
            'If session has expired redirect to loginUI page
            If Session("evUsrId") = "" Then
                StrCilentScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", StrCilentScript)
                ' Leaving here also skips the storage writes at the end of the method.
                Exit Sub
            End If

            'If page is not post back generate new page id and set it to key form if page is called in Child View
            If Not IsPostBack Then
                ' Runs only on the first request, so child-page detection and screen session setup
                ' happen once per page instance.
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                'If Childview is not set already
                IsChildPage = Me.ViewState("IsChildPage")
            End If

            Session("UNQID") = Session.SessionID
            ' The first element of the returned array is the status, and "-1" lets loading
            ' continue; the second element is the message shown when it does not.
            StratMnuAction = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), Session("evBrId"), Session("evJobRole"), StrErrMsg)
            If StratMnuAction(0) <> "-1" Then
                ' IsFromPostBack lives in ViewState, so the first refused request shows the "PB"
                ' message page and every later postback of the same page goes to ProcBtnUp.
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    Exit Sub
                Else
                    Me.ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = StratMnuAction(1)
                    FnShowMsgPage("PB", False)
                    Exit Sub 'PB: page refreshed
                End If
            End If
            ' The screen type is taken from Session once, moved into ViewState and the hidden
            ' field, then cleared, so another page cannot pick it up.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then 'asgnScrType value to scrtyp view state var.
                Me.ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = "" 'clear Session evscrtype variable
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))
            End If

            ' The entity collection must be restored before ProcRefreshSessions and before any
            ' FnRtnColValue lookup below.
            GetEntColFrmStorage()
            ProcRefreshSessions()

            If Not IsPostBack Then 'Initialize default data in page load time
                If IsChildPage = False Then
                    BtnParent.Visible = False
                End If
                BtnClose.Visible = False

                ' An operation tag starting with "V" means view, so the existing dataset is loaded
                ' from Session instead of being initialized anew.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    FnInitDataset()

                    'Based on DS fields Entcolintilized
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If

                'Assign the EntityColl values to screen control
                ProcAsgnEntValues()

                ' The caption XML is built and filled once, then kept in both objOMan and
                ' ViewState so postbacks can restore it without rebuilding.
                StrXmlCaption = FnXMLforCaption()
                objXML = New System.Xml.XmlDocument
                objXML.LoadXml(StrXmlCaption)

                ProcAsgnValToCaptn(objXML)
                StrXmlCaption = objXML.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                Me.ViewState("StrXmlCaption") = StrXmlCaption
                ' GetXmlSchema gives the DataSet's schema as a string, which is kept in ViewState
                ' for the postback branch.
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema

                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                ' Fills the CBOCyId combo for the "CY" list.
                FnFillcombo(CBOCyId, "CY")

                'Page action for View
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then

                    ProcViewPgOpenAction()

                End If

                'code added to Retrieve from Session after Children Close
                If Session("BtnTriggered") Is Nothing = False Then

                    ' Child screens leave BtnTriggered in Session, and it is removed before acting
                    ' so the return is handled only once.
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then

                        Session.Remove("BtnTriggered")
                        ' Clears the parent ids left for the closed child.
                        Session.Remove("PrntIDs")

                        'If Child action is not triggered return
                        strOprRtn = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        ' With no stored parent action there is nothing to replay, and this early
                        ' exit also skips the final storage writes.
                        If strOprRtn = "" Then
                            Exit Sub
                        End If

                        'Set the Screen Action to Prent Screen Action
                        Call FnChangeColValues("evOprtnTag", strOprRtn, False)

                        'Asgn the stored PrntAct to Scrops.evOprtn Var
                        Call GetEntColFrmStorage()

                        'Call GetDsFl dsFlds frm hash eValCln
                        Call GetDsfldsFrmSession()

                        'Execute the (stored) PrntAXN return the results in the Collection
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")

                        ' The per-page copy of the dataset was placed in Session("Dsflds") just
                        ' above, so the replayed task runs against it.
                        FnExecuteTask(False)

                        'Retrieves the ds values to corresponding Controls (ie screen contorls)
                        FnRetriveFromDs()

                        'Restore the stored pgTlBar to the hidden ToolTxt Var
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        ' The parent's toolbar action is restored to ToolTxt and applied with
                        ' FnToolbarActions.
                        FnToolbarActions(ToolTxt.Value, True)

                        ' Reads the possibly updated dataset back from Session, then drops the
                        ' shared key so it does not leak to another page.
                        dsFlds = Session("Dsflds")

                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If


                End If


                'If Action is View, hide all buttons.

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                Else

                    ' A child page shows the parent button, starts a new dataset and takes the
                    ' values the parent passed through Session.
                    If IsChildPage = True Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        'Get values frm session passed from parent screen
                        '(for Qbehaviour)

                        FnRetSessionVar()

                    Else
                        ' Outside child mode, a toolbar value of "Z" or an empty value means a
                        ' fresh start, so ProcCancelAction runs.
                        BtnClose.Visible = True

                        'Execute function to make all input fields empty for if toolbar action is initialisation.
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then

                            ProcCancelAction()
                        End If

                    End If

                    'to call form fieldmodification initialilsation.
                    'eg disabling and enableing controls.
                    objReturn = FnPageInitFuncs()

                    ' objReturn is an Object compared to the string "-1"; any other result shows
                    ' the message page for the current operation letter and stops loading.
                    If objReturn <> "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"

                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If

                    FnRetriveFromDs()
                    ' Prepends the toolbar action with a "#" separator; ToolTxt "A" and an
                    ' existing value "X" give "A#X".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                    ' The current OM task group is kept as the default for later use.
                    Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")
                End If
            Else

                ' On postback the caption and schema saved in ViewState on first load are handed
                ' back to objOMan, and the entity collection and dataset are restored.
                StrDetXmlSchema = Me.ViewState("StrDetXmlSchema")
                StrXmlCaption = Me.ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()

            End If
            ' Writes the entity collection and dataset back to storage so the next request can
            ' restore them; this is reached only when no earlier Exit Sub ran.
            AsgnEntColintoStorage()
            'stores dsFlds in Session for Persistence across pages
            AsgnDsfldsintoSession()

        Catch ex
            ' The handler catches into the ex variable declared above and then follows the same
            ' publish-and-redirect path as Page_Init.
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strLang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
End Namespace

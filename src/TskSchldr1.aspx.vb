Imports WELNONOFRW.FRW.TTDeveloper
Imports System.Data
Namespace WELNONO
Partial Class TskSchldr1
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    Dim i As Integer
    Dim dsflds As DataSet
    Dim strExecEvry As String
    Dim strXML As String
    Dim objsys As StrManip
    Dim DSMap As New DataSet
    Dim objAddrDCol As DataColumn


    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim str As String
        ' Put user code to initialize the page here
        If Not IsPostBack Then
            ' Assumes the markup already holds one item, whose value is set here; the list order
            ' is then Monthly, Weekly, Daily.
            With CBOExecWhen
                .Items(0).Value = "Monthly"
                .Items.Add("Weekly")
                .Items.Add("Daily")
            End With
            With CBOExevMT
                For i = 1 To 12
                    .Items.Add(CStr(i))
                Next
            End With
            ' Days 1 to 31 come first, then "Last" as a 32nd entry.
            With CBODtMT
                For i = 1 To 31
                    .Items.Add(CStr(i))
                Next
                .Items.Add("Last")
            End With
            ' Initial state: option 1 is selected, so only the day-of-month list is enabled and
            ' the count and weekday lists start disabled.
            Me.Opt1.Checked = True
            Me.CBODtMT.Enabled = True
            Me.CBOCntMT.Enabled = False
            Me.CBODysMT.Enabled = False
            ' Every column is remapped to element mapping before being written back, so the hidden
            ' XML holds values as child elements rather than attributes.
            If Me.HDNstrxml.Value <> "" Then
                DSMap = objsys.FnXMLToDS(Me.HDNstrxml.Value, "")
                For Each objAddrDCol In DSMap.Tables(0).Columns
                    objAddrDCol.ColumnMapping = MappingType.Element
                Next
                Me.HDNstrxml.Value = objsys.FnDSToXML(DSMap)

            End If

            ' Registered only on the first request, so FnOnLoad does not rerun after a postback.
            str = "<script language='javascript'>FnOnLoad();closing=true;</script>"
            Me.RegisterStartupScript("", str)

        End If
    End Sub


End Class
End Namespace

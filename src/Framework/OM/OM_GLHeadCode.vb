Imports System.Xml

Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_GLHeadCode
    '   DESCRIPTION : OM of the GL head code screen (UL_GLHeadCode_Add). A GL head is one row of
    '                 FAS_tGLHead, key GLHeadId as typed. The screen's dataset holds it in three
    '                 tables: FAS_tGLHead (the head), Fas_tGlHead (HasLwLvl) and FAS_tGLCatgMst
    '                 (its category CatgId and balance sheet category BALCATGID, with their names
    '                 from the category master FAS_tGLCatgMst). A confirmed head needs a name, a type
    '                 and a category, a currency unless it is multi-currency (MultiCyId Y), and a
    '                 top level head (TopLvlHeadId), when given, that exists and is not the head
    '                 itself; DTopLvlHeadId shows that head's name. TBLCONTROL.GLHeadDet_TreeData
    '                 is the tree of all heads under their top level heads.
    '---------------------------------------------------------------------------
    Public Class OM_GLHeadCode
        Inherits OM_Base

        Private Const MainTable As String = "FAS_tGLHead"
        Private Const LwLvlTable As String = "Fas_tGlHead"
        Private Const CatgTable As String = "FAS_tGLCatgMst"

        Public Sub New()
            MyBase.New()
            FnSaveTable(MainTable, "GLHeadId")
            FnRequire(MainTable, "HeadName", "OM001")
            FnRequire(MainTable, "HeadType", "OM001")
            FnRequire(MainTable, "HeadCatg", "OM001")
            FnDefault(MainTable, "CyId", "evBrCyId")
            FnDefault("TBLCONTROL", "OprBrID", "evBrId")

            FnServeList("TXNTYP")
            FnServeList("HDCTG")
            FnServeList("CY")
        End Sub

        ' The head's row: FAS_tGLHead with HasLwLvl and the category ids of the other two tables
        ' (those the screen's dataset has; the others keep their stored values).
        Protected Overrides Function FnRowsToSave(ByVal objTbl As OMTable) As List(Of OMRow)
            Dim objList As List(Of OMRow) = MyBase.FnRowsToSave(objTbl)
            If objList.Count = 0 Then objList.Add(New OMRow)
            If FnDsRow(LwLvlTable).ContainsKey("HasLwLvl") Then objList(0)("HasLwLvl") = FnDsRow(LwLvlTable).FnText("HasLwLvl")
            If FnDsRow(CatgTable).ContainsKey("CatgId") Then objList(0)("CatgId") = FnDsRow(CatgTable).FnText("CatgId")
            If FnDsRow(CatgTable).ContainsKey("BALCATGID") Then objList(0)("BALCATGID") = FnDsRow(CatgTable).FnText("BALCATGID")
            Return objList
        End Function

        Protected Overrides Function FnValidate(ByVal objRows As Dictionary(Of String, List(Of OMRow))) As String
            Dim objHead As OMRow = objRows(MainTable)(0)
            If objHead.FnText("MultiCyId") <> "Y" AndAlso objHead.FnText("CyId") = "" Then Return FnMsg("OMGLH01", "VALIDATIONS")
            Dim StrTop As String = objHead.FnText("TopLvlHeadId")
            If StrTop <> "" Then
                If String.Compare(StrTop, objHead.FnText("GLHeadId"), True) = 0 Then Return FnMsg("OMGLH02", "VALIDATIONS", StrTop)
                If FnHeadName(StrTop) Is Nothing Then Return FnMsg("OMGLH03", "VALIDATIONS", StrTop)
            End If
            For Each StrCol As String In New String() {"CatgId", "BALCATGID"}
                If objHead.FnText(StrCol) <> "" AndAlso FnCatgName(objHead.FnText(StrCol)) Is Nothing Then Return FnMsg("OMGLH04", "VALIDATIONS", objHead.FnText(StrCol))
            Next
            Return ""
        End Function

        ' An opened head: HasLwLvl, the categories and the names of the top level head and categories.
        Protected Overrides Sub FnPutFetched(ByVal objTbl As OMTable, ByVal dtRows As DataTable)
            MyBase.FnPutFetched(objTbl, dtRows)
            If dtRows.Rows.Count = 0 Then Exit Sub
            Dim drDb As DataRow = dtRows.Rows(0)
            If DsFlds.Tables.Contains(LwLvlTable) Then FnSetCell(FnDsRow0(LwLvlTable), "HasLwLvl", drDb("HasLwLvl"))
            If DsFlds.Tables.Contains(CatgTable) Then
                Dim drCatg As DataRow = FnDsRow0(CatgTable)
                FnSetCell(drCatg, "CatgId", drDb("CatgId"))
                FnSetCell(drCatg, "CatgName", FnCatgName(FnStr(drDb("CatgId"))))
                FnSetCell(drCatg, "BALCATGID", drDb("BALCATGID"))
                FnSetCell(drCatg, "BALCatgName", FnCatgName(FnStr(drDb("BALCATGID"))))
            End If
            FnSetCell(FnDsRow0(MainTable), "DTopLvlHeadId", FnHeadName(FnStr(drDb("TopLvlHeadId"))))
        End Sub

        ' The page opens: the defaults and the tree of heads.
        Protected Overrides Function FnPageInit() As String
            MyBase.FnPageInit()
            If DsFlds.Tables.Contains("TBLCONTROL") Then FnSetCell(FnDsRow0("TBLCONTROL"), "GLHeadDet_TreeData", FnHeadTree())
            Return "-1"
        End Function

        ' Multi-currency ticked: a head of no one currency; unticked, the branch currency.
        Protected Overrides Function FnUIEvent(ByVal CtlName As String, ByVal EventName As String) As String
            If CtlName = "CHKMultiCyId" AndAlso DsFlds.Tables.Contains(MainTable) Then
                Dim drHead As DataRow = FnDsRow0(MainTable)
                FnSetCell(drHead, "CyId", If(FnStr(drHead("MultiCyId")) = "Y", "", FnEntVar("evBrCyId")))
            End If
            Return "-1"
        End Function

        Private Function FnHeadName(ByVal StrHeadId As String) As Object
            If StrHeadId = "" Then Return Nothing
            Dim objName As Object = objDb.FnExecScalar("SELECT IFNULL(HeadName, '') FROM FAS_tGLHead WHERE GLHeadId = @p0", StrHeadId)
            If IsDBNull(objName) Then Return Nothing
            Return objName
        End Function

        Private Function FnCatgName(ByVal StrCatgId As String) As Object
            If StrCatgId = "" Then Return Nothing
            Dim objName As Object = objDb.FnExecScalar("SELECT IFNULL(CatgName, '') FROM FAS_tGLCatgMst WHERE CatgId = @p0", StrCatgId)
            If IsDBNull(objName) Then Return Nothing
            Return objName
        End Function

        ' <GLHEADS><HEAD ID=".." TEXT="id - name">children</HEAD>..</GLHEADS>: a head without a top
        ' level head (or whose top level head is unknown) is a root.
        Private Function FnHeadTree() As String
            Dim dtHeads As DataTable = objDb.FnGetDataSet("SELECT GLHeadId, HeadName, IFNULL(TopLvlHeadId, '') AS TopLvlHeadId FROM FAS_tGLHead ORDER BY GLHeadId").Tables(0)
            Dim xmlDoc As New XmlDocument
            Dim nodRoot As XmlElement = xmlDoc.AppendChild(xmlDoc.CreateElement("GLHEADS"))
            Dim objNodes As New Dictionary(Of String, XmlElement)(StringComparer.OrdinalIgnoreCase)
            For Each dr As DataRow In dtHeads.Rows
                Dim nodHead As XmlElement = xmlDoc.CreateElement("HEAD")
                nodHead.SetAttribute("ID", FnStr(dr("GLHeadId")))
                nodHead.SetAttribute("TEXT", FnStr(dr("GLHeadId")) & " - " & FnStr(dr("HeadName")))
                objNodes(FnStr(dr("GLHeadId"))) = nodHead
            Next
            For Each dr As DataRow In dtHeads.Rows
                Dim nodParent As XmlElement = Nothing
                Dim StrTop As String = FnStr(dr("TopLvlHeadId"))
                If StrTop = "" OrElse String.Compare(StrTop, FnStr(dr("GLHeadId")), True) = 0 OrElse Not objNodes.TryGetValue(StrTop, nodParent) Then nodParent = nodRoot
                ' A head that is its own top level head through others goes to the root.
                Dim nodUp As XmlNode = nodParent
                While Not nodUp Is Nothing
                    If nodUp Is objNodes(FnStr(dr("GLHeadId"))) Then nodParent = nodRoot
                    nodUp = nodUp.ParentNode
                End While
                nodParent.AppendChild(objNodes(FnStr(dr("GLHeadId"))))
            Next
            Return xmlDoc.OuterXml
        End Function

    End Class

End Namespace

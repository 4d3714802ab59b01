Imports System.Globalization
Imports System.Xml
Imports Mono.Data.Sqlite
Imports TTDataAccess.FRW.TTDataAccess
Imports WELNONOFRW.FRW.TTXMLMessage

Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OMRow
    '   DESCRIPTION : One row the OM saves or reads: column name (any case) to value.
    '---------------------------------------------------------------------------
    Public Class OMRow
        Inherits Dictionary(Of String, Object)

        Private Shared ReadOnly arrPrefixes() As String = {"TXT", "TTN", "TTC", "TTD", "CBO", "CHK", "MUL", "HDN", "LBL"}

        Public Sub New()
            MyBase.New(StringComparer.OrdinalIgnoreCase)
        End Sub

        ' The value as trimmed text ("" for a missing column, Nothing or DBNull).
        Public Function FnText(ByVal StrCol As String) As String
            Dim objVal As Object = Nothing
            If Not TryGetValue(StrCol, objVal) OrElse objVal Is Nothing OrElse IsDBNull(objVal) Then Return ""
            Return Trim(Convert.ToString(objVal, CultureInfo.InvariantCulture))
        End Function

        ' The value as a number (0 when empty or not a number; thousands separators are ignored).
        Public Function FnNum(ByVal StrCol As String) As Double
            Dim dblVal As Double
            If Double.TryParse(FnText(StrCol).Replace(",", ""), NumberStyles.Any, CultureInfo.InvariantCulture, dblVal) Then Return dblVal
            Return 0
        End Function

        ' The value of a column given as StrCol or with one of the screens' control prefixes (TXTBrID for
        ' BrID); Nothing when the row has neither.
        Public Function FnLookup(ByVal StrCol As String) As Object
            If ContainsKey(StrCol) Then Return Item(StrCol)
            For Each StrPrefix As String In arrPrefixes
                If ContainsKey(StrPrefix & StrCol) Then Return Item(StrPrefix & StrCol)
            Next
            Return Nothing
        End Function
    End Class

    '---------------------------------------------------------------------------
    '	CLASS: 	OMTable
    '   DESCRIPTION : A dataset table that a screen's OM saves into a database table. The first one
    '                 declared is the record's main table: it holds the key and the record status and
    '                 audit columns. A detail table holds many rows a record, keyed by the main key
    '                 plus SlNo (1, 2, ...).
    '---------------------------------------------------------------------------
    Public Class OMTable
        Public DsTable As String
        Public DbTable As String
        Public KeyCols() As String = New String() {}
        Public RunNoCol As String = ""
        Public IsDetail As Boolean
        ' Columns that always hold the same value for this screen (saved, and required when a
        ' record is opened), e.g. the voucher type of a table that several screens share.
        Public FixedValues As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    End Class

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_Base
    '   DESCRIPTION : The object model behind a screen. Every call takes the screen's message
    '                 (clsXMLMessage: entity variables, dataset, ERRMSG) and returns String():
    '                 (0) "-1" on success or the code of the message that refused it, (1) the reply
    '                 message. What is done follows evOprtnTag (first letter the action, a last letter
    '                 C or F its confirm or draft):
    '                   N open a new record, NC/NF add it (a draft being confirmed is updated)
    '                   M, V, H open by key; G opens a draft, U an unauthorised record (the first one
    '                   when no key is given); MC/MF, GC/GF save the changes
    '                   D delete by key; A approve, R reject an unauthorised record
    '                 A screen's OM declares in its constructor the tables it saves (FnSaveTable,
    '                 FnSaveDetail, FnFixValue), the fields it requires (FnRequire), the defaults a new
    '                 record takes from the entity variables (FnDefault) and the list purposes it serves
    '                 (FnServeList); it overrides FnRowsToSave/FnPutFetched, FnValidate and FnUIEvent
    '                 only where its screen needs more.
    '                 Record status (RecStatus): F draft, U unauthorised, A authorised, R rejected.
    '---------------------------------------------------------------------------
    Public MustInherit Class OM_Base

        Protected Const SlNoCol As String = "SlNo"
        Private Shared ReadOnly arrAuditCols() As String = {"RecStatus", "CreatedBy", "CreatedDt", "ModifiedBy", "ModifiedDt", "AuthBy", "AuthDt"}
        Private Shared ReadOnly DbColCache As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)

        Private StrScrXmlSchema As String = ""
        Private StrScrXmlCaption As String = ""

        ' What the screen's OM declares
        Protected Tables As New List(Of OMTable)
        Private RequiredFlds As New List(Of String())   ' table, columns ("A|B": one of them), message code
        Private DefaultVals As New List(Of String())    ' table, column, entity variable
        Private ListSql As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ' The message being handled
        Protected ColnEntVar() As Collection
        Protected DsFlds As DataSet
        Protected blnAllowOverride As Boolean
        Private StrRtnErrMsg As String = "<ERRMSG></ERRMSG>"

        Protected objDb As New DAComCon
        Private objXmlMsg As New clsXMLMessage

#Region "Properties"

        ' Schema of the screen's dataset: the message's dataset is read with it.
        Public Property ScrXmlSchema() As String
            Get
                Return StrScrXmlSchema
            End Get
            Set(ByVal Value As String)
                StrScrXmlSchema = If(Value, "")
            End Set
        End Property

        ' The screen's captions (<DETAIL><Table><PageCtlName/><PageCtlCaption/></Table>...): messages
        ' name a field by its caption.
        Public Property ScrXmlCaption() As String
            Get
                Return StrScrXmlCaption
            End Get
            Set(ByVal Value As String)
                StrScrXmlCaption = If(Value, "")
            End Set
        End Property

#End Region

#Region "Declarations (called from a screen's OM constructor)"

        ' The record's main table (the first declared) or a table that holds one row a record with
        ' the same key. StrKeyCols: the key column(s), comma separated; StrRunNoCol: a key column that
        ' is given the next running number when a record is added without one.
        Protected Function FnSaveTable(ByVal StrDsTable As String, ByVal StrKeyCols As String, Optional ByVal StrRunNoCol As String = "", Optional ByVal StrDbTable As String = "") As OMTable
            Dim objTbl As New OMTable
            objTbl.DsTable = StrDsTable
            objTbl.DbTable = If(StrDbTable = "", StrDsTable, StrDbTable)
            objTbl.KeyCols = FnSplitList(StrKeyCols)
            objTbl.RunNoCol = StrRunNoCol
            Tables.Add(objTbl)
            Return objTbl
        End Function

        ' A table of many rows a record, keyed by the main table's key plus SlNo.
        Protected Function FnSaveDetail(ByVal StrDsTable As String, Optional ByVal StrDbTable As String = "") As OMTable
            Dim objTbl As New OMTable
            objTbl.DsTable = StrDsTable
            objTbl.DbTable = If(StrDbTable = "", StrDsTable, StrDbTable)
            objTbl.IsDetail = True
            Tables.Add(objTbl)
            Return objTbl
        End Function

        Protected Sub FnFixValue(ByVal StrDsTable As String, ByVal StrCol As String, ByVal objValue As Object)
            FnTable(StrDsTable).FixedValues(StrCol) = objValue
        End Sub

        ' A field a confirmed record must have, in every row saved into the table ("A|B": A or B).
        ' The message StrMsgCode (FRW_tResource) may use {0} for the field's caption and {1} for the
        ' row number.
        Protected Sub FnRequire(ByVal StrDsTable As String, ByVal StrCols As String, ByVal StrMsgCode As String)
            RequiredFlds.Add(New String() {StrDsTable, StrCols, StrMsgCode})
        End Sub

        ' A field that a new record (and the page when it opens) takes from an entity variable
        ' when it is empty.
        Protected Sub FnDefault(ByVal StrDsTable As String, ByVal StrCol As String, ByVal StrEntVar As String)
            DefaultVals.Add(New String() {StrDsTable, StrCol, StrEntVar})
        End Sub

        ' A combo list the OM serves: by default the FRW_tListItem rows of the purpose; else a query
        ' giving the columns text and value (@p0 is the purpose).
        Protected Sub FnServeList(ByVal StrPurpose As String, Optional ByVal StrSql As String = "")
            ListSql(StrPurpose) = StrSql
        End Sub

#End Region

#Region "Calls of the screens"

        Public Function FnInitPage(ByVal StrXml As String, Optional ByVal blnAllowOverride As Boolean = False) As String()
            Try
                Return FnRun(StrXml, blnAllowOverride, Function() FnPageInit())
            Catch
                Throw
            End Try
        End Function

        Public Function FnSetToDB(ByVal StrXml As String, Optional ByVal blnAllowOverride As Boolean = False) As String()
            Try
                Return FnRun(StrXml, blnAllowOverride, Function() FnDoOprtn())
            Catch
                Throw
            End Try
        End Function

        Public Function FnFetchFrmDB(ByVal StrXml As String, Optional ByVal blnAllowOverride As Boolean = False) As String()
            Try
                Return FnRun(StrXml, blnAllowOverride, Function() FnDoOprtn())
            Catch
                Throw
            End Try
        End Function

        Public Function FnDeleteFrmDB(ByVal StrXml As String, Optional ByVal blnAllowOverride As Boolean = False) As String()
            Try
                Return FnRun(StrXml, blnAllowOverride, Function() FnDoOprtn())
            Catch
                Throw
            End Try
        End Function

        Public Function FnCallFrmUIEvent(ByVal StrXml As String, ByVal CtlName As String, ByVal EventName As String, Optional ByVal blnAllowOverride As Boolean = False) As String()
            Try
                Return FnRun(StrXml, blnAllowOverride, Function() FnUIEvent(CtlName, EventName))
            Catch
                Throw
            End Try
        End Function

        ' The items of a combo list as XML (<NewDataSet><Table><text/><value/></Table>...</NewDataSet>);
        ' a purpose the OM does not serve gives no items.
        Public Function FnRtnListItem(ByVal strPurpose As String, ByVal StrXml As String, Optional ByVal blnAllowOverride As Boolean = False) As String
            Try
                Dim StrSql As String = Nothing
                If Not ListSql.TryGetValue(strPurpose, StrSql) Then Return New DataSet().GetXml()
                If StrSql = "" Then StrSql = "SELECT ItemText AS text, ItemValue AS value FROM FRW_tListItem WHERE Purpose = @p0 ORDER BY SortOrder"
                If StrSql.Contains("@p0") Then Return objDb.FnGetDataSet(StrSql, strPurpose).GetXml()
                Return objDb.FnGetDataSet(StrSql).GetXml()
            Catch
                Throw
            End Try
        End Function

        ' The LS AS (loan system) reference of a confirmed record: none is issued here, so "NO".
        Public Function FnLSASMSG(ByVal StrXml As String, Optional ByVal blnAllowOverride As Boolean = False) As String()
            Try
                Return New String() {"NO", ""}
            Catch
                Throw
            End Try
        End Function

#End Region

#Region "Overridable parts"

        ' The page opens: the defaults of a new record.
        Protected Overridable Function FnPageInit() As String
            FnApplyDefaults()
            Return "-1"
        End Function

        ' A control's event on the screen: nothing by default.
        Protected Overridable Function FnUIEvent(ByVal CtlName As String, ByVal EventName As String) As String
            Return "-1"
        End Function

        ' Checks of a confirmed record beyond the required fields: "" or the code of the message
        ' that refuses it (set it with FnMsg).
        Protected Overridable Function FnValidate(ByVal objRows As Dictionary(Of String, List(Of OMRow))) As String
            Return ""
        End Function

        ' The rows to save into a table: row 0 of its dataset table, or all rows of a detail table.
        Protected Overridable Function FnRowsToSave(ByVal objTbl As OMTable) As List(Of OMRow)
            Dim objList As New List(Of OMRow)
            If DsFlds Is Nothing OrElse Not DsFlds.Tables.Contains(objTbl.DsTable) Then Return objList
            For Each dr As DataRow In DsFlds.Tables(objTbl.DsTable).Rows
                objList.Add(FnRowOf(dr))
                If Not objTbl.IsDetail Then Exit For
            Next
            Return objList
        End Function

        ' Puts the rows read from a table into the dataset: row 0, or all rows of a detail table.
        Protected Overridable Sub FnPutFetched(ByVal objTbl As OMTable, ByVal dtRows As DataTable)
            If DsFlds Is Nothing OrElse Not DsFlds.Tables.Contains(objTbl.DsTable) Then Exit Sub
            Dim dt As DataTable = DsFlds.Tables(objTbl.DsTable)
            If objTbl.IsDetail Then
                dt.Rows.Clear()
                For Each drDb As DataRow In dtRows.Rows
                    Dim drNew As DataRow = dt.NewRow()
                    FnCopyRow(drDb, drNew)
                    dt.Rows.Add(drNew)
                Next
            ElseIf dtRows.Rows.Count > 0 Then
                FnCopyRow(dtRows.Rows(0), FnDsRow0(objTbl.DsTable))
            End If
        End Sub

#End Region

#Region "Operations"

        Private Function FnRun(ByVal StrXml As String, ByVal blnOverride As Boolean, ByVal objAction As Func(Of String)) As String()
            Dim StrRes As String
            ColnEntVar = Nothing
            DsFlds = Nothing
            Dim StrInErr As String = ""
            objXmlMsg.FuncGetXMLString(StrXml, ColnEntVar, DsFlds, StrInErr, StrScrXmlSchema)
            If DsFlds Is Nothing Then DsFlds = New DataSet
            blnAllowOverride = blnOverride
            StrRtnErrMsg = "<ERRMSG></ERRMSG>"
            StrRes = objAction()
            Return New String() {StrRes, objXmlMsg.FuncSetXMLString(ColnEntVar, DsFlds, StrRtnErrMsg)}
        End Function

        ' The operation evOprtnTag asks for (an OM that keeps no record of its own, an enquiry, overrides it).
        Protected Overridable Function FnDoOprtn() As String
            Dim StrTag As String = UCase(Trim(FnEntVar("evOprtnTag")))
            Dim StrAct As String = Left(StrTag, 1)
            Dim StrSub As String = If(StrTag.Length > 1, Right(StrTag, 1), "")
            ' A screen that saves no record (a list) has only the actions its OM does.
            If Tables.Count = 0 AndAlso StrAct <> "" AndAlso InStr("NMGVHUDAR", StrAct) > 0 Then Return FnOtherOprtn(StrTag)
            Select Case StrAct
                Case "N"
                    If StrSub = "" Then Return FnOpenNew()
                    Return FnAdd(StrSub = "F")
                Case "M", "G"
                    If StrSub = "" Then Return FnOpen(StrAct)
                    Return FnModify(StrAct, StrSub = "F")
                Case "V", "H", "U"
                    Return FnOpen(StrAct)
                Case "D"
                    Return FnDelete()
                Case "A", "R"
                    Return FnAuthorise(StrAct)
                Case "", "Z", "L"
                    Return "-1"
                Case Else
                    Return FnOtherOprtn(StrTag)
            End Select
        End Function

        ' Columns of the main table that an approval (A) or rejection (R) sets besides the status:
        ' none by default.
        Protected Overridable Sub FnAuthoriseValues(ByVal StrAct As String, ByVal objVals As OMRow)
        End Sub

        ' An action the base does not do (E execute, ...): refused unless the screen's OM does it.
        ' P (print) answers in TBLCONTROLDEF.URL the report of the record on the screen: the stand-in
        ' report page /Includes/Report.aspx with the screen's id (evScrId) and the record's key.
        Protected Overridable Function FnOtherOprtn(ByVal StrTag As String) As String
            If Left(StrTag, 1) <> "P" OrElse Tables.Count = 0 Then Return FnMsg("OM012", "VALIDATIONS")
            Dim Keys() As String = FnKeyValues()
            If FnIsBlank(Keys) Then Return FnMsg("OM001", "VALIDATIONS", FnKeyCaption())
            If FnFindRecord(Keys, "") Is Nothing Then Return FnMsg("OM002", "VALIDATIONS", Join(Keys, "/"))
            Dim StrUrl As String = "/Includes/Report.aspx?SCR=" & Uri.EscapeDataString(FnEntVar("evScrId"))
            For Each StrKey As String In Keys
                StrUrl &= "&KEY=" & Uri.EscapeDataString(StrKey)
            Next
            If DsFlds.Tables.Contains("TBLCONTROLDEF") Then FnSetCell(FnDsRow0("TBLCONTROLDEF"), "URL", StrUrl)
            Return "-1"
        End Function

        ' The rows that the OM reads for the record of the key (the main table first, then the other
        ' tables it declares), for the stand-in report page; Nothing when there is no such record.
        Public Function FnReadRecord(ByVal Keys() As String) As DataSet
            If Tables.Count = 0 OrElse Keys Is Nothing OrElse Keys.Length <> Tables(0).KeyCols.Length Then Return Nothing
            If FnFindRecord(Keys, "") Is Nothing Then Return Nothing
            Dim dsRec As New DataSet
            For Each objTbl As OMTable In Tables
                Dim dt As DataTable = FnReadTable(objTbl, Keys).Copy()
                dt.TableName = objTbl.DsTable
                dsRec.Tables.Add(dt)
            Next
            Return dsRec
        End Function

        ' N: a new record. A running-number key is made when it is saved; a key typed by the user
        ' must not exist yet.
        Private Function FnOpenNew() As String
            Dim objMain As OMTable = Tables(0)
            If objMain.RunNoCol <> "" Then
                FnSetCell(FnDsRow0(objMain.DsTable), objMain.RunNoCol, "")
            Else
                Dim Keys() As String = FnKeyValues()
                If Not FnIsBlank(Keys) AndAlso Not FnFindRecord(Keys, "") Is Nothing Then Return FnMsg("OM003", "VALIDATIONS", Join(Keys, "/"))
            End If
            FnSetRecVars(Nothing)
            FnApplyDefaults()
            Return "-1"
        End Function

        Private Function FnAdd(ByVal blnDraft As Boolean) As String
            Dim objMain As OMTable = Tables(0)
            Dim Keys() As String = FnKeyValues()
            If Not FnIsBlank(Keys) Then
                Dim drOld As DataRow = FnFindRecord(Keys, "")
                If Not drOld Is Nothing Then
                    ' A draft saved from this add is confirmed (or saved again).
                    If FnCol(drOld, "RecStatus") = "F" Then Return FnModify("N", blnDraft)
                    Return FnMsg("OM003", "VALIDATIONS", Join(Keys, "/"))
                End If
                If objMain.RunNoCol <> "" Then Keys = FnBlankKeys()
            ElseIf objMain.RunNoCol = "" Then
                Return FnMsg("OM001", "VALIDATIONS", FnKeyCaption())
            End If
            Dim objRows As Dictionary(Of String, List(Of OMRow)) = FnCollectRows()
            If Not blnDraft Then
                Dim StrRes As String = FnCheckRows(objRows)
                If StrRes <> "" Then Return StrRes
            End If
            FnStore(True, Keys, If(blnDraft, "F", "U"), objRows, True)
            Return FnSaved(Keys, If(blnDraft, "OM005", "OM004"))
        End Function

        ' MC/MF, GC/GF (and an add confirming its own draft, StrAct "N").
        Private Function FnModify(ByVal StrAct As String, ByVal blnDraft As Boolean) As String
            Dim Keys() As String = FnKeyValues()
            If FnIsBlank(Keys) Then Return FnMsg("OM001", "VALIDATIONS", FnKeyCaption())
            If FnFindRecord(Keys, If(StrAct = "G", "F", "")) Is Nothing Then
                Return FnMsg(If(StrAct = "G", "OM009", "OM002"), "VALIDATIONS", Join(Keys, "/"))
            End If
            Dim objRows As Dictionary(Of String, List(Of OMRow)) = FnCollectRows()
            If Not blnDraft Then
                Dim StrRes As String = FnCheckRows(objRows)
                If StrRes <> "" Then Return StrRes
            End If
            FnStore(False, Keys, If(blnDraft, "F", "U"), objRows, StrAct <> "N")
            Return FnSaved(Keys, If(blnDraft, "OM005", "OM004"))
        End Function

        ' M, V, H, G, U: the record of the key. G and U without a key open the first draft or
        ' unauthorised record; V without a key has nothing to open.
        Private Function FnOpen(ByVal StrAct As String) As String
            Dim StrStatus As String = If(StrAct = "G", "F", If(StrAct = "U", "U", ""))
            Dim Keys() As String = FnKeyValues()
            Dim drRec As DataRow
            If FnIsBlank(Keys) Then
                If StrAct = "V" Then Return "-1"
                If StrStatus = "" Then Return FnMsg("OM001", "VALIDATIONS", FnKeyCaption())
                drRec = FnFindFirst(StrStatus)
                If drRec Is Nothing Then Return FnMsg(If(StrAct = "G", "OM011", "OM013"), "VALIDATIONS")
                Keys = FnKeysOf(drRec)
            Else
                drRec = FnFindRecord(Keys, StrStatus)
                If drRec Is Nothing Then Return FnMsg(If(StrAct = "G", "OM009", If(StrAct = "U", "OM010", "OM002")), "VALIDATIONS", Join(Keys, "/"))
            End If
            FnLoad(Keys)
            FnSetRecVars(drRec)
            Return "-1"
        End Function

        Private Function FnDelete() As String
            Dim Keys() As String = FnKeyValues()
            If FnIsBlank(Keys) Then Return FnMsg("OM001", "VALIDATIONS", FnKeyCaption())
            If FnFindRecord(Keys, "") Is Nothing Then Return FnMsg("OM002", "VALIDATIONS", Join(Keys, "/"))
            Using objCon As SqliteConnection = objDb.FnGetConnection()
                Using objTxn As SqliteTransaction = objCon.BeginTransaction()
                    For i As Integer = Tables.Count - 1 To 0 Step -1
                        Dim objParams As New List(Of Object)
                        FnExec(objCon, objTxn, "DELETE FROM " & Tables(i).DbTable & FnKeyWhere(Keys, objParams), objParams.ToArray())
                    Next
                    objTxn.Commit()
                End Using
            End Using
            FnSetRecVars(Nothing)
            FnMsg("OM006", "PROCESS", Join(Keys, "/"))
            Return "-1"
        End Function

        ' A approves, R rejects an unauthorised record.
        Private Function FnAuthorise(ByVal StrAct As String) As String
            Dim Keys() As String = FnKeyValues()
            If FnIsBlank(Keys) Then Return FnMsg("OM001", "VALIDATIONS", FnKeyCaption())
            If FnFindRecord(Keys, "U") Is Nothing Then Return FnMsg("OM010", "VALIDATIONS", Join(Keys, "/"))
            Dim objVals As New OMRow
            objVals("RecStatus") = StrAct
            objVals("AuthBy") = FnEntVar("evUsrId")
            objVals("AuthDt") = FnNow()
            FnAuthoriseValues(StrAct, objVals)
            Using objCon As SqliteConnection = objDb.FnGetConnection()
                Using objTxn As SqliteTransaction = objCon.BeginTransaction()
                    FnUpdate(objCon, objTxn, Tables(0), objVals, Keys)
                    objTxn.Commit()
                End Using
            End Using
            FnSetRecVars(FnFindRecord(Keys, ""))
            FnMsg(If(StrAct = "A", "OM007", "OM008"), "PROCESS", Join(Keys, "/"))
            Return "-1"
        End Function

        Private Function FnSaved(ByVal Keys() As String, ByVal StrMsgCode As String) As String
            Dim objMain As OMTable = Tables(0)
            For Each objTbl As OMTable In Tables
                If objTbl.IsDetail OrElse DsFlds Is Nothing OrElse Not DsFlds.Tables.Contains(objTbl.DsTable) Then Continue For
                For i As Integer = 0 To objMain.KeyCols.Length - 1
                    FnSetCell(FnDsRow0(objTbl.DsTable), objMain.KeyCols(i), Keys(i))
                Next
            Next
            FnSetRecVars(FnFindRecord(Keys, ""))
            FnMsg(StrMsgCode, "PROCESS", Join(Keys, "/"))
            Return "-1"
        End Function

#End Region

#Region "Checks"

        Private Function FnCollectRows() As Dictionary(Of String, List(Of OMRow))
            Dim objRows As New Dictionary(Of String, List(Of OMRow))(StringComparer.OrdinalIgnoreCase)
            For Each objTbl As OMTable In Tables
                objRows(objTbl.DsTable) = FnRowsToSave(objTbl)
            Next
            Return objRows
        End Function

        Private Function FnCheckRows(ByVal objRows As Dictionary(Of String, List(Of OMRow))) As String
            For Each arrReq As String() In RequiredFlds
                Dim objList As List(Of OMRow) = Nothing
                If Not objRows.TryGetValue(arrReq(0), objList) Then
                    objList = New List(Of OMRow)
                    objList.Add(FnDsRow(arrReq(0)))
                End If
                Dim arrCols() As String = Split(arrReq(1), "|")
                For i As Integer = 0 To objList.Count - 1
                    Dim blnHas As Boolean = False
                    For Each StrCol As String In arrCols
                        If objList(i).FnText(StrCol) <> "" Then blnHas = True
                    Next
                    If Not blnHas Then Return FnMsg(arrReq(2), "VALIDATIONS", FnCaption(arrCols(0)), CStr(i + 1))
                Next
            Next
            Return FnValidate(objRows)
        End Function

#End Region

#Region "Database"

        ' The columns of a database table.
        Protected Function FnDbColumns(ByVal StrDbTable As String) As List(Of String)
            SyncLock DbColCache
                Dim objCols As List(Of String) = Nothing
                If DbColCache.TryGetValue(StrDbTable, objCols) Then Return objCols
                objCols = New List(Of String)
                For Each dr As DataRow In objDb.FnGetDataSet("PRAGMA table_info(" & StrDbTable & ")").Tables(0).Rows
                    objCols.Add(CStr(dr("name")))
                Next
                If objCols.Count = 0 Then Throw New ApplicationException("OM: table " & StrDbTable & " is not in the database.")
                DbColCache(StrDbTable) = objCols
                Return objCols
            End SyncLock
        End Function

        Private Function FnKeyWhere(ByVal Keys() As String, ByVal objParams As List(Of Object)) As String
            Dim arrParts As New List(Of String)
            Dim arrKeyCols() As String = Tables(0).KeyCols
            For i As Integer = 0 To arrKeyCols.Length - 1
                arrParts.Add(arrKeyCols(i) & " = @p" & objParams.Count)
                objParams.Add(Keys(i))
            Next
            Return " WHERE " & Join(arrParts.ToArray(), " AND ")
        End Function

        ' The main table's row of the key (with this screen's fixed values and, when given, the status).
        Private Function FnFindRecord(ByVal Keys() As String, ByVal StrStatus As String) As DataRow
            Dim objParams As New List(Of Object)
            Dim StrSql As String = "SELECT * FROM " & Tables(0).DbTable & FnKeyWhere(Keys, objParams) & FnFixedWhere(StrStatus, objParams)
            Dim dt As DataTable = objDb.FnGetDataSet(StrSql, objParams.ToArray()).Tables(0)
            If dt.Rows.Count = 0 Then Return Nothing
            Return dt.Rows(0)
        End Function

        Private Function FnFindFirst(ByVal StrStatus As String) As DataRow
            Dim objParams As New List(Of Object)
            Dim StrSql As String = "SELECT * FROM " & Tables(0).DbTable & " WHERE 1 = 1" & FnFixedWhere(StrStatus, objParams) & " ORDER BY rowid LIMIT 1"
            Dim dt As DataTable = objDb.FnGetDataSet(StrSql, objParams.ToArray()).Tables(0)
            If dt.Rows.Count = 0 Then Return Nothing
            Return dt.Rows(0)
        End Function

        Private Function FnFixedWhere(ByVal StrStatus As String, ByVal objParams As List(Of Object)) As String
            Dim StrSql As String = ""
            For Each kv As KeyValuePair(Of String, Object) In Tables(0).FixedValues
                StrSql &= " AND " & kv.Key & " = @p" & objParams.Count
                objParams.Add(kv.Value)
            Next
            If StrStatus <> "" Then
                StrSql &= " AND RecStatus = @p" & objParams.Count
                objParams.Add(StrStatus)
            End If
            Return StrSql
        End Function

        ' Reads the record of the key from every table into the dataset.
        Private Sub FnLoad(ByVal Keys() As String)
            For Each objTbl As OMTable In Tables
                FnPutFetched(objTbl, FnReadTable(objTbl, Keys))
            Next
        End Sub

        ' One table's rows of the key (detail lines in their order).
        Private Function FnReadTable(ByVal objTbl As OMTable, ByVal Keys() As String) As DataTable
            Dim objParams As New List(Of Object)
            Dim StrSql As String = "SELECT * FROM " & objTbl.DbTable & FnKeyWhere(Keys, objParams)
            If objTbl.IsDetail Then StrSql &= " ORDER BY " & SlNoCol
            Return objDb.FnGetDataSet(StrSql, objParams.ToArray()).Tables(0)
        End Function

        ' Saves the record in one transaction: the main table inserted or updated, the other tables'
        ' rows of the key replaced. A running-number key left blank is made here.
        Private Sub FnStore(ByVal blnInsert As Boolean, ByRef Keys() As String, ByVal StrStatus As String, ByVal objRows As Dictionary(Of String, List(Of OMRow)), ByVal blnModified As Boolean)
            Dim objMain As OMTable = Tables(0)
            Using objCon As SqliteConnection = objDb.FnGetConnection()
                Using objTxn As SqliteTransaction = objCon.BeginTransaction()
                    If blnInsert AndAlso objMain.RunNoCol <> "" Then
                        Dim intIdx As Integer = Array.FindIndex(objMain.KeyCols, Function(s) String.Compare(s, objMain.RunNoCol, True) = 0)
                        If Keys(intIdx) = "" Then
                            ' The last number given is kept in FRW_tRunNo: a number once given (its row since deleted) is not given again.
                            FnExec(objCon, objTxn, "INSERT INTO FRW_tRunNo VALUES (@p0, (SELECT IFNULL(MAX(CAST(" & objMain.RunNoCol & " AS INTEGER)), 0) + 1 FROM " & objMain.DbTable & ")) ON CONFLICT (DbTable) DO UPDATE SET LastNo = MAX(LastNo + 1, excluded.LastNo)", New Object() {objMain.DbTable})
                            Using objCmd As SqliteCommand = FnCmd(objCon, objTxn, "SELECT LastNo FROM FRW_tRunNo WHERE DbTable = @p0", New Object() {objMain.DbTable})
                                Keys(intIdx) = Convert.ToString(objCmd.ExecuteScalar(), CultureInfo.InvariantCulture)
                            End Using
                        End If
                    End If
                    For Each objTbl As OMTable In Tables
                        Dim objList As List(Of OMRow) = objRows(objTbl.DsTable)
                        If objTbl.IsDetail Then
                            Dim objParams As New List(Of Object)
                            FnExec(objCon, objTxn, "DELETE FROM " & objTbl.DbTable & FnKeyWhere(Keys, objParams), objParams.ToArray())
                            For i As Integer = 0 To objList.Count - 1
                                Dim objVals As OMRow = FnDbValues(objTbl, objList(i), Keys)
                                objVals(SlNoCol) = i + 1
                                FnInsert(objCon, objTxn, objTbl, objVals)
                            Next
                        Else
                            Dim objVals As OMRow = FnDbValues(objTbl, If(objList.Count > 0, objList(0), New OMRow), Keys)
                            If objTbl Is objMain Then
                                objVals("RecStatus") = StrStatus
                                If blnInsert Then
                                    objVals("CreatedBy") = FnEntVar("evUsrId")
                                    objVals("CreatedDt") = FnNow()
                                    FnInsert(objCon, objTxn, objTbl, objVals)
                                Else
                                    If blnModified Then
                                        objVals("ModifiedBy") = FnEntVar("evUsrId")
                                        objVals("ModifiedDt") = FnNow()
                                    End If
                                    FnUpdate(objCon, objTxn, objTbl, objVals, Keys)
                                End If
                            Else
                                Dim objParams As New List(Of Object)
                                FnExec(objCon, objTxn, "DELETE FROM " & objTbl.DbTable & FnKeyWhere(Keys, objParams), objParams.ToArray())
                                FnInsert(objCon, objTxn, objTbl, objVals)
                            End If
                        End If
                    Next
                    objTxn.Commit()
                End Using
            End Using
        End Sub

        ' A row's values for its database table: the table's columns the row has, the fixed values
        ' and the key (audit columns are set by the OM only).
        Private Function FnDbValues(ByVal objTbl As OMTable, ByVal objRow As OMRow, ByVal Keys() As String) As OMRow
            Dim objVals As New OMRow
            For Each StrCol As String In FnDbColumns(objTbl.DbTable)
                If Array.IndexOf(arrAuditCols, StrCol) >= 0 Then Continue For
                If objRow.ContainsKey(StrCol) Then objVals(StrCol) = objRow(StrCol)
            Next
            For Each kv As KeyValuePair(Of String, Object) In objTbl.FixedValues
                objVals(kv.Key) = kv.Value
            Next
            For i As Integer = 0 To Tables(0).KeyCols.Length - 1
                objVals(Tables(0).KeyCols(i)) = Keys(i)
            Next
            Return objVals
        End Function

        Private Sub FnInsert(ByVal objCon As SqliteConnection, ByVal objTxn As SqliteTransaction, ByVal objTbl As OMTable, ByVal objVals As OMRow)
            Dim objDbCols As List(Of String) = FnDbColumns(objTbl.DbTable)
            Dim arrCols As New List(Of String), arrPrms As New List(Of String), objParams As New List(Of Object)
            For Each kv As KeyValuePair(Of String, Object) In objVals
                If Not objDbCols.Exists(Function(s) String.Compare(s, kv.Key, True) = 0) Then Continue For
                arrCols.Add(kv.Key)
                arrPrms.Add("@p" & objParams.Count)
                objParams.Add(kv.Value)
            Next
            FnExec(objCon, objTxn, "INSERT INTO " & objTbl.DbTable & " (" & Join(arrCols.ToArray(), ", ") & ") VALUES (" & Join(arrPrms.ToArray(), ", ") & ")", objParams.ToArray())
        End Sub

        Private Sub FnUpdate(ByVal objCon As SqliteConnection, ByVal objTxn As SqliteTransaction, ByVal objTbl As OMTable, ByVal objVals As OMRow, ByVal Keys() As String)
            Dim objDbCols As List(Of String) = FnDbColumns(objTbl.DbTable)
            Dim arrSets As New List(Of String), objParams As New List(Of Object)
            For Each kv As KeyValuePair(Of String, Object) In objVals
                If Not objDbCols.Exists(Function(s) String.Compare(s, kv.Key, True) = 0) Then Continue For
                If Array.IndexOf(Tables(0).KeyCols, kv.Key) >= 0 Then Continue For
                arrSets.Add(kv.Key & " = @p" & objParams.Count)
                objParams.Add(kv.Value)
            Next
            FnExec(objCon, objTxn, "UPDATE " & objTbl.DbTable & " SET " & Join(arrSets.ToArray(), ", ") & FnKeyWhere(Keys, objParams), objParams.ToArray())
        End Sub

        Private Function FnCmd(ByVal objCon As SqliteConnection, ByVal objTxn As SqliteTransaction, ByVal StrSql As String, ByVal Params() As Object) As SqliteCommand
            Dim objCmd As New SqliteCommand(StrSql, objCon)
            objCmd.Transaction = objTxn
            For i As Integer = 0 To Params.Length - 1
                objCmd.Parameters.AddWithValue("@p" & i, If(Params(i) Is Nothing, DBNull.Value, Params(i)))
            Next
            Return objCmd
        End Function

        Private Sub FnExec(ByVal objCon As SqliteConnection, ByVal objTxn As SqliteTransaction, ByVal StrSql As String, ByVal Params() As Object)
            Using objCmd As SqliteCommand = FnCmd(objCon, objTxn, StrSql, Params)
                objCmd.ExecuteNonQuery()
            End Using
        End Sub

#End Region

#Region "Message, entity variables, dataset"

        ' Sets the reply's ERRMSG to the message StrCode (FRW_tResource, ResType MSG, in the user's
        ' language, else EN) of the type VALIDATIONS, BREXCEPTIONS or PROCESS; {0}, {1}... take the
        ' arguments. Returns the code.
        Protected Function FnMsg(ByVal StrCode As String, ByVal StrType As String, ByVal ParamArray Args() As String) As String
            Dim StrLang As String = FnEntVar("evUsrBrwLang")
            If StrLang = "" Then StrLang = FnEntVar("evBrDefLangId")
            Dim objText As Object = objDb.FnExecScalar("SELECT ResValue FROM FRW_tResource WHERE ResKey = @p0 AND ResType = 'MSG' AND LangId IN (@p1, 'EN') ORDER BY LangId = @p1 DESC LIMIT 1", StrCode, StrLang)
            Dim StrText As String = If(objText Is Nothing OrElse IsDBNull(objText), StrCode, CStr(objText))
            For i As Integer = 0 To Args.Length - 1
                StrText = StrText.Replace("{" & i & "}", Args(i))
            Next
            Dim xmlDoc As New XmlDocument
            Dim nodErr As XmlElement = xmlDoc.AppendChild(xmlDoc.CreateElement("ERRMSG"))
            nodErr.AppendChild(xmlDoc.CreateElement("MSGVALUE")).InnerText = StrText
            nodErr.AppendChild(xmlDoc.CreateElement(UCase(StrType)))
            StrRtnErrMsg = xmlDoc.OuterXml
            Return StrCode
        End Function

        ' A field's caption from ScrXmlCaption, else its name.
        Protected Function FnCaption(ByVal StrCol As String) As String
            If StrScrXmlCaption <> "" Then
                Dim xmlDoc As New XmlDocument
                xmlDoc.LoadXml(StrScrXmlCaption)
                For Each nodTbl As XmlNode In xmlDoc.DocumentElement.SelectNodes("Table")
                    Dim nodName As XmlNode = nodTbl.SelectSingleNode("PageCtlName")
                    Dim nodCap As XmlNode = nodTbl.SelectSingleNode("PageCtlCaption")
                    If Not nodName Is Nothing AndAlso nodName.InnerText = StrCol AndAlso Not nodCap Is Nothing AndAlso nodCap.InnerText <> "" Then Return nodCap.InnerText
                Next
            End If
            Return StrCol
        End Function

        Protected Function FnEntVar(ByVal StrName As String) As String
            If ColnEntVar Is Nothing Then Return ""
            For Each objCol As Collection In ColnEntVar
                If Not objCol Is Nothing AndAlso CStr(objCol.Item("NAME")) = StrName Then
                    If objCol.Contains("INNERTEXT") AndAlso Not IsDBNull(objCol.Item("INNERTEXT")) Then Return CStr(objCol.Item("INNERTEXT"))
                    Return ""
                End If
            Next
            Return ""
        End Function

        Protected Sub FnSetEntVar(ByVal StrName As String, ByVal StrValue As String)
            clsXMLMessage.FnSetEntVar(ColnEntVar, StrName, StrValue)
        End Sub

        ' evRecStatus, evRecModifiedStatus, evModifiedBy, evModifiedDate of the main table's row
        ' (all empty for Nothing).
        Private Sub FnSetRecVars(ByVal drRec As DataRow)
            If drRec Is Nothing Then
                FnSetEntVar("evRecStatus", "")
                FnSetEntVar("evRecModifiedStatus", "")
                FnSetEntVar("evModifiedBy", "")
                FnSetEntVar("evModifiedDate", "")
                Exit Sub
            End If
            Dim StrModBy As String = FnCol(drRec, "ModifiedBy")
            Select Case FnCol(drRec, "RecStatus")
                Case "F" : FnSetEntVar("evRecStatus", "Draft")
                Case "U" : FnSetEntVar("evRecStatus", "Unauthorised")
                Case "A" : FnSetEntVar("evRecStatus", "Authorised")
                Case "R" : FnSetEntVar("evRecStatus", "Rejected")
                Case Else : FnSetEntVar("evRecStatus", FnCol(drRec, "RecStatus"))
            End Select
            FnSetEntVar("evRecModifiedStatus", If(StrModBy = "", "N", "Y"))
            FnSetEntVar("evModifiedBy", If(StrModBy = "", FnCol(drRec, "CreatedBy"), StrModBy))
            FnSetEntVar("evModifiedDate", If(StrModBy = "", FnCol(drRec, "CreatedDt"), FnCol(drRec, "ModifiedDt")))
        End Sub

        ' A column of a database row as text ("" when the table has no such column).
        Private Shared Function FnCol(ByVal dr As DataRow, ByVal StrCol As String) As String
            If Not dr.Table.Columns.Contains(StrCol) Then Return ""
            Return FnStr(dr(StrCol))
        End Function

        Private Sub FnApplyDefaults()
            For Each arrDef As String() In DefaultVals
                If DsFlds Is Nothing OrElse Not DsFlds.Tables.Contains(arrDef(0)) OrElse Not DsFlds.Tables(arrDef(0)).Columns.Contains(arrDef(1)) Then Continue For
                Dim dr As DataRow = FnDsRow0(arrDef(0))
                If FnStr(dr(arrDef(1))) = "" Then FnSetCell(dr, arrDef(1), FnEntVar(arrDef(2)))
            Next
        End Sub

        ' The key of the record on the screen (row 0 of the main table).
        Private Function FnKeyValues() As String()
            Dim objRow As OMRow = FnDsRow(Tables(0).DsTable)
            Return Array.ConvertAll(Tables(0).KeyCols, Function(s) objRow.FnText(s))
        End Function

        Private Function FnKeysOf(ByVal dr As DataRow) As String()
            Return Array.ConvertAll(Tables(0).KeyCols, Function(s) FnStr(dr(s)))
        End Function

        Private Function FnBlankKeys() As String()
            Return Array.ConvertAll(Tables(0).KeyCols, Function(s) "")
        End Function

        Private Function FnIsBlank(ByVal Keys() As String) As Boolean
            Return Array.Exists(Keys, Function(s) s = "")
        End Function

        Private Function FnKeyCaption() As String
            Return Join(Array.ConvertAll(Tables(0).KeyCols, Function(s) FnCaption(s)), ", ")
        End Function

        Protected Function FnTable(ByVal StrDsTable As String) As OMTable
            Return Tables.Find(Function(t) String.Compare(t.DsTable, StrDsTable, True) = 0)
        End Function

        ' Row 0 of a dataset table (added when the table has none).
        Protected Function FnDsRow0(ByVal StrDsTable As String) As DataRow
            Dim dt As DataTable = DsFlds.Tables(StrDsTable)
            If dt.Rows.Count = 0 Then dt.Rows.Add(dt.NewRow())
            Return dt.Rows(0)
        End Function

        ' Row 0 of a dataset table as an OMRow (empty when there is none).
        Protected Function FnDsRow(ByVal StrDsTable As String) As OMRow
            If DsFlds Is Nothing OrElse Not DsFlds.Tables.Contains(StrDsTable) OrElse DsFlds.Tables(StrDsTable).Rows.Count = 0 Then Return New OMRow
            Return FnRowOf(DsFlds.Tables(StrDsTable).Rows(0))
        End Function

        Protected Function FnRowOf(ByVal dr As DataRow) As OMRow
            Dim objRow As New OMRow
            For Each dc As DataColumn In dr.Table.Columns
                objRow(dc.ColumnName) = dr(dc)
            Next
            Return objRow
        End Function

        ' Copies the columns the two rows share.
        Protected Sub FnCopyRow(ByVal drFrom As DataRow, ByVal drTo As DataRow)
            For Each dc As DataColumn In drTo.Table.Columns
                If drFrom.Table.Columns.Contains(dc.ColumnName) Then FnSetCell(drTo, dc.ColumnName, drFrom(dc.ColumnName))
            Next
        End Sub

        ' Sets a dataset cell, converting to the column's type (an empty value in a non-text column
        ' is DBNull).
        Protected Sub FnSetCell(ByVal dr As DataRow, ByVal StrCol As String, ByVal objValue As Object)
            If Not dr.Table.Columns.Contains(StrCol) Then Exit Sub
            Dim objType As Type = dr.Table.Columns(StrCol).DataType
            If objValue Is Nothing OrElse IsDBNull(objValue) Then
                dr(StrCol) = DBNull.Value
            ElseIf objType Is GetType(String) Then
                dr(StrCol) = Convert.ToString(objValue, CultureInfo.InvariantCulture)
            ElseIf Trim(Convert.ToString(objValue, CultureInfo.InvariantCulture)) = "" Then
                dr(StrCol) = DBNull.Value
            Else
                dr(StrCol) = Convert.ChangeType(objValue, objType, CultureInfo.InvariantCulture)
            End If
        End Sub

        Protected Shared Function FnStr(ByVal objValue As Object) As String
            If objValue Is Nothing OrElse IsDBNull(objValue) Then Return ""
            Return Trim(Convert.ToString(objValue, CultureInfo.InvariantCulture))
        End Function

        Private Shared Function FnNow() As String
            Return Format(Now, Global_asax.DateFormat & " HH:mm:ss")
        End Function

        Private Shared Function FnSplitList(ByVal StrList As String) As String()
            Dim objList As New List(Of String)
            For Each StrItem As String In Split(If(StrList, ""), ",")
                If Trim(StrItem) <> "" Then objList.Add(Trim(StrItem))
            Next
            Return objList.ToArray()
        End Function

#End Region

#Region "Grid XML (Grid control rows: <ROWS><ROW ID=..><Col>value</Col>..</ROW></ROWS>)"

        ' The rows of a grid's XML: each element under the root is a row, each element under a row a
        ' column. An empty text has no rows.
        Protected Function FnGridRows(ByVal StrGridXml As String) As List(Of OMRow)
            Dim objList As New List(Of OMRow)
            If StrGridXml Is Nothing OrElse Trim(StrGridXml) = "" Then Return objList
            Dim xmlDoc As New XmlDocument
            xmlDoc.LoadXml(StrGridXml)
            Dim objRowNodes As New List(Of XmlNode)
            If String.Compare(xmlDoc.DocumentElement.Name, "ROW", True) = 0 Then
                objRowNodes.Add(xmlDoc.DocumentElement)
            Else
                For Each nodRow As XmlNode In xmlDoc.DocumentElement.ChildNodes
                    If nodRow.NodeType = XmlNodeType.Element Then objRowNodes.Add(nodRow)
                Next
            End If
            For Each nodRow As XmlNode In objRowNodes
                Dim objRow As New OMRow
                For Each nodCol As XmlNode In nodRow.ChildNodes
                    If nodCol.NodeType = XmlNodeType.Element Then objRow(nodCol.Name) = nodCol.InnerText
                Next
                objList.Add(objRow)
            Next
            Return objList
        End Function

        ' An opened record's detail rows into the grid StrGrid of TBLCONTROL: its rows (ID = SlNo), totals over
        ' arrTotCols (none: ""), no deleted rows, the row count. Returns the rows.
        Protected Function FnPutGrid(ByVal StrGrid As String, ByVal dtRows As DataTable, ByVal arrCols() As String, Optional ByVal arrTotCols() As String = Nothing) As List(Of OMRow)
            Dim objRows As New List(Of OMRow)
            For Each dr As DataRow In dtRows.Rows
                objRows.Add(FnRowOf(dr))
            Next
            Dim drCtl As DataRow = FnDsRow0("TBLCONTROL")
            FnSetCell(drCtl, StrGrid & "_GrdXml", FnGridXml(objRows, arrCols))
            FnSetCell(drCtl, StrGrid & "_TotXml", If(arrTotCols Is Nothing, "", FnGridTotXml(objRows, arrTotCols)))
            FnSetCell(drCtl, StrGrid & "_DelRows", "")
            FnSetCell(drCtl, StrGrid & "_GridRecCnt", objRows.Count)
            Return objRows
        End Function

        ' The columns of dtRows but its key column and SlNo.
        Protected Function FnDetCols(ByVal dtRows As DataTable, ByVal StrKeyCol As String) As String()
            Dim objCols As New List(Of String)
            For Each dc As DataColumn In dtRows.Columns
                If dc.ColumnName <> StrKeyCol AndAlso dc.ColumnName <> SlNoCol Then objCols.Add(dc.ColumnName)
            Next
            Return objCols.ToArray()
        End Function

        ' A grid's XML of rows: the columns given, ID from StrIdCol; "" when there are no rows.
        Protected Function FnGridXml(ByVal objRows As List(Of OMRow), ByVal arrCols() As String, Optional ByVal StrIdCol As String = SlNoCol) As String
            If objRows.Count = 0 Then Return ""
            Dim xmlDoc As New XmlDocument
            Dim nodRoot As XmlElement = xmlDoc.AppendChild(xmlDoc.CreateElement("ROWS"))
            For Each objRow As OMRow In objRows
                Dim nodRow As XmlElement = nodRoot.AppendChild(xmlDoc.CreateElement("ROW"))
                If StrIdCol <> "" Then nodRow.SetAttribute("ID", objRow.FnText(StrIdCol))
                For Each StrCol As String In arrCols
                    nodRow.AppendChild(xmlDoc.CreateElement(StrCol)).InnerText = FnCellText(FnLookupOrNothing(objRow, StrCol))
                Next
            Next
            Return xmlDoc.OuterXml
        End Function

        ' The grid's totals XML (<TOTALS><Col>sum</Col>..</TOTALS>) over the columns given.
        Protected Function FnGridTotXml(ByVal objRows As List(Of OMRow), ByVal arrCols() As String) As String
            If objRows.Count = 0 Then Return ""
            Dim xmlDoc As New XmlDocument
            Dim nodRoot As XmlElement = xmlDoc.AppendChild(xmlDoc.CreateElement("TOTALS"))
            For Each StrCol As String In arrCols
                Dim dblSum As Double = 0
                For Each objRow As OMRow In objRows
                    dblSum += objRow.FnNum(StrCol)
                Next
                nodRoot.AppendChild(xmlDoc.CreateElement(StrCol)).InnerText = dblSum.ToString("0.00", CultureInfo.InvariantCulture)
            Next
            Return xmlDoc.OuterXml
        End Function

        Private Shared Function FnLookupOrNothing(ByVal objRow As OMRow, ByVal StrCol As String) As Object
            Dim objVal As Object = Nothing
            objRow.TryGetValue(StrCol, objVal)
            Return objVal
        End Function

        Private Shared Function FnCellText(ByVal objValue As Object) As String
            If objValue Is Nothing OrElse IsDBNull(objValue) Then Return ""
            If TypeOf objValue Is Double OrElse TypeOf objValue Is Decimal OrElse TypeOf objValue Is Single Then
                Return Convert.ToDouble(objValue).ToString("0.00", CultureInfo.InvariantCulture)
            End If
            Return Convert.ToString(objValue, CultureInfo.InvariantCulture)
        End Function

#End Region

    End Class

End Namespace

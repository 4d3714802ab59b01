Imports System.Web.UI.WebControls
Imports System.Collections.Specialized

Namespace WELNONOFRW.FRW.TTTableControl

    '---------------------------------------------------------------------------
    '	CLASS: 	Grid
    '   DESCRIPTION : Editable detail grid of the screens (GRD... controls). The rows are kept
    '                 on the page: the client script in /Includes/FAS.js adds a row from the
    '                 screen's entry fields when btnAddToGRD<Name> is clicked, deletes rows and
    '                 computes the totals, and keeps four hidden fields up to date. On postback
    '                 the control reads them back; when the server assigns the values, the grid
    '                 renders those rows.
    '
    '   Rows  (GetGridXml) : <ROWS><ROW ID="..."><Col1>value</Col1><Col2>value</Col2>...</ROW>...</ROWS>
    '                        ID is optional; rows added on the page have none. An empty grid is "".
    '   Totals (GetTotXml) : <TOTALS><Col>sum</Col>...</TOTALS> over the total columns, "" when empty.
    '   Deleted (GetDelRows): the IDs of the deleted rows that had one, comma separated.
    '   Hidden fields      : name UniqueID holds the rows, UniqueID_TotXml, UniqueID_DelRows and
    '                        UniqueID_RecCnt the rest.
    '   Markup attributes  : Columns="A,B,C" the row columns (if missing, the child names of the
    '                        first row); Fields="CTL1,CTL2,CTL3" the entry controls the add button
    '                        copies from (if missing, found by the column name with the usual
    '                        prefixes TXT, TTN, TTC, TTD, CBO, CHK, MUL, HDN, LBL); TotalColumns the
    '                        columns to total (if missing, those whose entry field is a TTN/TTC
    '                        one); Captions the column headings (if missing, the column names).
    '---------------------------------------------------------------------------
    <ToolboxData("<{0}:Grid runat=server></{0}:Grid>")> _
    Public Class Grid
        Inherits WebControl
        Implements IPostBackDataHandler

        ''' <summary>
        ''' These four fields mirror the four hidden inputs. LoadPostData fills them from the post
        ''' and Render writes them back out, so across a round trip they keep whatever the client
        ''' script last stored. The setters turn Nothing into "", so FnGetRows and Render never see
        ''' Nothing here.
        ''' </summary>
        Private StrGridXml As String = ""
        Private StrTotXml As String = ""
        Private StrDelRows As String = ""
        Private IntRecCnt As Integer = 0

        ''' <summary>
        ''' These markup settings are plain fields, not kept in ViewState, so a value set from code
        ''' lasts only for the current request. Only Columns and Captions are used on the server;
        ''' all four reach the client as data- attributes.
        ''' </summary>
        Private StrColumns As String = ""
        Private StrFields As String = ""
        Private StrTotalColumns As String = ""
        Private StrCaptions As String = ""

#Region "Properties"

        Public Property GetGridXml() As String
            Get
                Return StrGridXml
            End Get
            Set(ByVal Value As String)
                ' Storing "" instead of Nothing lets FnGetRows treat a cleared grid as empty and
                ' makes the hidden input render an empty value.
                StrGridXml = If(Value, "")
            End Set
        End Property

        Public Property GetTotXml() As String
            Get
                Return StrTotXml
            End Get
            Set(ByVal Value As String)
                StrTotXml = If(Value, "")
            End Set
        End Property

        Public Property GetDelRows() As String
            Get
                Return StrDelRows
            End Get
            Set(ByVal Value As String)
                StrDelRows = If(Value, "")
            End Set
        End Property

        ''' <summary>
        ''' Render writes this count as it stands; it is not counted again from StrGridXml. After
        ''' assigning GetGridXml from code, the posted count stays as it was unless this is set too.
        ''' </summary>
        Public Property GetRecCnt() As Integer
            Get
                Return IntRecCnt
            End Get
            Set(ByVal Value As Integer)
                IntRecCnt = Value
            End Set
        End Property

        ''' <summary>
        ''' Columns fixes which row elements are shown and the order of the cells in the header,
        ''' body and footer. When it is blank, FnColumnList uses the element names of the first row.
        ''' </summary>
        Public Property Columns() As String
            Get
                Return StrColumns
            End Get
            Set(ByVal Value As String)
                StrColumns = Value
            End Set
        End Property

        ''' <summary>
        ''' Passed unchanged to the client as data-fields; the server never reads it.
        ''' </summary>
        Public Property Fields() As String
            Get
                Return StrFields
            End Get
            Set(ByVal Value As String)
                StrFields = Value
            End Set
        End Property

        ''' <summary>
        ''' Passed unchanged to the client as data-totals; the server renders whatever totals
        ''' StrTotXml holds, whichever columns it names.
        ''' </summary>
        Public Property TotalColumns() As String
            Get
                Return StrTotalColumns
            End Get
            Set(ByVal Value As String)
                StrTotalColumns = Value
            End Set
        End Property

        ''' <summary>
        ''' Matched to Columns by position, so an empty entry such as "Amt,,Qty" leaves the second
        ''' column headed by its column name.
        ''' </summary>
        Public Property Captions() As String
            Get
                Return StrCaptions
            End Get
            Set(ByVal Value As String)
                StrCaptions = Value
            End Set
        End Property

#End Region

        '---------------------------------------------------------------------------
        '	PROPERTY: 	ClearGrid
        '   DESCRIPTION : Empties the rows, totals and deleted rows.
        '---------------------------------------------------------------------------
        Public Sub ClearGrid()
            ' The count is reset with the rows, so the next render posts 0 and matches the empty
            ' grid.
            Try
                StrGridXml = ""
                StrTotXml = ""
                StrDelRows = ""
                IntRecCnt = 0
            Catch
                Throw
            End Try
        End Sub

#Region "Postback"

        ''' <summary>
        ''' The rows field is named UniqueID, so its posted key is postDataKey and the other three
        ''' fields are found by adding their suffixes. Returning False means the page never calls
        ''' RaisePostDataChangedEvent, so the grid raises no change event.
        ''' </summary>
        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Try
                Dim StrCnt As String
                ' FnNz turns a missing key into "", for example on a post from a page that did not
                ' render the grid.
                StrGridXml = FnNz(postCollection(postDataKey))
                StrTotXml = FnNz(postCollection(postDataKey & "_TotXml"))
                StrDelRows = FnNz(postCollection(postDataKey & "_DelRows"))
                StrCnt = Trim(FnNz(postCollection(postDataKey & "_RecCnt")))
                ' Without a posted count the rows themselves are counted.
                If StrCnt = "" Then
                    IntRecCnt = FnRowCount()
                Else
                    ' CInt fails on text that is not a number, and the Catch passes the exception
                    ' on. For example, "3" gives 3, while "" is handled by the branch above, which
                    ' counts the ROW elements.
                    IntRecCnt = CInt(StrCnt)
                End If
                Return False
            Catch
                Throw
            End Try
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub

#End Region

#Region "Rendering"

        ''' <summary>
        ''' Rows and totals are parsed before anything is written, so malformed XML in either field
        ''' throws before any markup is sent.
        ''' </summary>
        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            Try
                Dim objRows As XmlNodeList = FnGetRows()
                Dim arrCols() As String = FnColumnList(objRows)
                Dim arrCaps() As String = FnSplitList(StrCaptions)
                Dim objTotals As XmlElement = Nothing
                Dim intCol, intRow As Integer
                Dim objNode As XmlNode

                ' Only the totals root element is kept. Its child elements are matched to columns
                ' by name in the footer.
                If Trim(StrTotXml) <> "" Then
                    Dim objTotDoc As New XmlDocument
                    objTotDoc.LoadXml(StrTotXml)
                    objTotals = objTotDoc.DocumentElement
                End If

                ' Markup attributes that don't map to properties go on the outer div first. The
                ' Id, class and data- attributes added after them go on the same tag.
                Attributes.AddAttributes(writer)
                writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
                ' Trim drops the trailing space left by an empty CssClass, turning "fasGrid " into
                ' "fasGrid".
                writer.AddAttribute(HtmlTextWriterAttribute.Class, Trim("fasGrid " & CssClass))
                writer.AddAttribute("data-fasgrid", "1")
                writer.AddAttribute("data-columns", String.Join(",", arrCols))
                writer.AddAttribute("data-fields", StrFields)
                writer.AddAttribute("data-totals", StrTotalColumns)
                writer.AddAttribute("data-captions", StrCaptions)
                ' The script reads this flag. The server also leaves out the Delete links below
                ' when the control is disabled.
                writer.AddAttribute("data-enabled", IIf(IsEnabled, "1", "0"))
                writer.RenderBeginTag(HtmlTextWriterTag.Div)

                ' These names must match the keys LoadPostData reads: UniqueID, then UniqueID with
                ' _TotXml, _DelRows and _RecCnt. The ids use ClientID with a suffix, so the script
                ' can find each field.
                FnRenderHidden(writer, UniqueID, ClientID & "_GrdXml", StrGridXml)
                FnRenderHidden(writer, UniqueID & "_TotXml", ClientID & "_TotXml", StrTotXml)
                FnRenderHidden(writer, UniqueID & "_DelRows", ClientID & "_DelRows", StrDelRows)
                FnRenderHidden(writer, UniqueID & "_RecCnt", ClientID & "_RecCnt", CStr(IntRecCnt))

                writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_tbl")
                writer.RenderBeginTag(HtmlTextWriterTag.Table)

                ' Each header cell takes the caption at the same position, or the column name when
                ' that caption is missing or empty. For example, Columns "A,B,C" with Captions
                ' "Amt" gives Amt, B, C.
                writer.RenderBeginTag(HtmlTextWriterTag.Thead)
                writer.RenderBeginTag(HtmlTextWriterTag.Tr)
                For intCol = 0 To arrCols.Length - 1
                    writer.RenderBeginTag(HtmlTextWriterTag.Th)
                    If intCol < arrCaps.Length AndAlso arrCaps(intCol) <> "" Then
                        writer.WriteEncodedText(arrCaps(intCol))
                    Else
                        writer.WriteEncodedText(arrCols(intCol))
                    End If
                    writer.RenderEndTag()
                Next
                ' The last, empty header cell sits over the Delete column, so the header has one
                ' cell more than arrCols, just like every body row.
                writer.RenderBeginTag(HtmlTextWriterTag.Th)
                writer.RenderEndTag()
                writer.RenderEndTag()
                writer.RenderEndTag()

                writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_body")
                writer.RenderBeginTag(HtmlTextWriterTag.Tbody)
                If Not objRows Is Nothing Then
                    For intRow = 0 To objRows.Count - 1
                        writer.RenderBeginTag(HtmlTextWriterTag.Tr)
                        For intCol = 0 To arrCols.Length - 1
                            writer.RenderBeginTag(HtmlTextWriterTag.Td)
                            ' The column name is used as an XPath name, and only the first child
                            ' element with that name is read. A row without that element gets an
                            ' empty cell, and elements not listed in Columns stay in StrGridXml
                            ' without being shown.
                            objNode = objRows(intRow).SelectSingleNode(arrCols(intCol))
                            If Not objNode Is Nothing Then writer.WriteEncodedText(objNode.InnerText)
                            writer.RenderEndTag()
                        Next
                        writer.RenderBeginTag(HtmlTextWriterTag.Td)
                        If IsEnabled Then
                            ' The link passes the row's zero-based position in this render.
                            ' Returning the script's result lets it cancel the jump to "#".
                            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_del_" & intRow)
                            writer.AddAttribute(HtmlTextWriterAttribute.Href, "#")
                            writer.AddAttribute(HtmlTextWriterAttribute.Onclick, "return FnGrdDelRow('" & ClientID & "'," & intRow & ");")
                            writer.RenderBeginTag(HtmlTextWriterTag.A)
                            writer.Write("Delete")
                            writer.RenderEndTag()
                        End If
                        writer.RenderEndTag()
                        writer.RenderEndTag()
                    Next
                End If
                writer.RenderEndTag()

                writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_foot")
                writer.RenderBeginTag(HtmlTextWriterTag.Tfoot)
                ' The footer row is drawn only when there are totals. If the totals have no
                ' element for the first column, that cell shows "Total". For example, Columns
                ' "Desc,Amt" with <TOTALS><Amt>150</Amt></TOTALS> gives "Total", "150".
                If Not objTotals Is Nothing Then
                    writer.RenderBeginTag(HtmlTextWriterTag.Tr)
                    For intCol = 0 To arrCols.Length - 1
                        writer.RenderBeginTag(HtmlTextWriterTag.Td)
                        objNode = objTotals.SelectSingleNode(arrCols(intCol))
                        If Not objNode Is Nothing Then
                            writer.WriteEncodedText(objNode.InnerText)
                        ElseIf intCol = 0 Then
                            writer.Write("Total")
                        End If
                        writer.RenderEndTag()
                    Next
                    writer.RenderBeginTag(HtmlTextWriterTag.Td)
                    writer.RenderEndTag()
                    writer.RenderEndTag()
                End If
                writer.RenderEndTag()

                ' These close the table and then the outer div, in the reverse order they were
                ' opened.
                writer.RenderEndTag()
                writer.RenderEndTag()
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Each hidden input carries both a name and an id: the name is the key the post uses, and
        ''' the id is how the script finds the field.
        ''' </summary>
        Private Sub FnRenderHidden(ByVal writer As HtmlTextWriter, ByVal StrName As String, ByVal StrId As String, ByVal StrValue As String)
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "hidden")
            writer.AddAttribute(HtmlTextWriterAttribute.Name, StrName)
            writer.AddAttribute(HtmlTextWriterAttribute.Id, StrId)
            writer.AddAttribute(HtmlTextWriterAttribute.Value, StrValue)
            writer.RenderBeginTag(HtmlTextWriterTag.Input)
            writer.RenderEndTag()
        End Sub

#End Region

#Region "Helpers"

        ''' <summary>
        ''' Each call parses StrGridXml again. Only direct ROW children of the root are returned,
        ''' whatever the root element is called.
        ''' </summary>
        Private Function FnGetRows() As XmlNodeList
            If Trim(StrGridXml) = "" Then Return Nothing
            Dim objDoc As New XmlDocument
            objDoc.LoadXml(StrGridXml)
            Return objDoc.DocumentElement.SelectNodes("ROW")
        End Function

        ''' <summary>
        ''' LoadPostData uses this only when no count was posted. A blank grid counts as 0.
        ''' </summary>
        Private Function FnRowCount() As Integer
            Dim objRows As XmlNodeList = FnGetRows()
            If objRows Is Nothing Then Return 0
            Return objRows.Count
        End Function

        ' The markup's Columns, or else the element names of the first row.
        Private Function FnColumnList(ByVal objRows As XmlNodeList) As String()
            ' A non-empty Columns wins even when the rows carry other elements. In the fallback
            ' only element children count, so for <ROW ID="7"><Desc>x</Desc><Amt>5</Amt></ROW> the
            ' columns are Desc and Amt, and the ID attribute is not one.
            Dim arrCols() As String = FnSplitList(StrColumns)
            If arrCols.Length = 0 AndAlso Not objRows Is Nothing AndAlso objRows.Count > 0 Then
                Dim colNames As New List(Of String)
                Dim objChild As XmlNode
                For Each objChild In objRows(0).ChildNodes
                    If objChild.NodeType = XmlNodeType.Element Then colNames.Add(objChild.Name)
                Next
                arrCols = colNames.ToArray()
            End If
            Return arrCols
        End Function

        ''' <summary>
        ''' Items are trimmed but empty ones are kept, so the positions stay aligned with Columns.
        ''' For example, "A, ,B" gives "A", "", "B". Nothing or a blank string gives an empty array.
        ''' </summary>
        Private Function FnSplitList(ByVal StrList As String) As String()
            If StrList Is Nothing OrElse Trim(StrList) = "" Then Return New String() {}
            Dim arrItems() As String = Split(StrList, ",")
            Dim intCnt As Integer
            For intCnt = 0 To arrItems.Length - 1
                arrItems(intCnt) = Trim(arrItems(intCnt))
            Next
            Return arrItems
        End Function

        Private Function FnNz(ByVal StrValue As String) As String
            If StrValue Is Nothing Then Return ""
            Return StrValue
        End Function

#End Region

    End Class

End Namespace

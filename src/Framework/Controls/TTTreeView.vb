Imports System.Web.UI.WebControls
Imports System.Collections.Specialized

Namespace TTSelector

    '---------------------------------------------------------------------------
    '	CLASS: 	TTTreeView
    '   DESCRIPTION : Tree of nodes drawn from XMLData (the GL head tree). Every element below
    '                 the root is a node and its child elements are its children. A node's text
    '                 is its TEXT/Text/NAME/Name attribute, else its own text, else the element
    '                 name; its value is its ID/Id/VALUE/Value attribute, else its text. Clicking
    '                 a node puts its value in the hidden field named by the UniqueID, which is
    '                 read back as SelectedNode on postback. XMLData is kept in ViewState.
    '---------------------------------------------------------------------------
    <ToolboxData("<{0}:TTTreeView runat=server></{0}:TTTreeView>")> _
    Public Class TTTreeView
        Inherits WebControl
        Implements IPostBackDataHandler

        ''' <summary>
        ''' Kept in ViewState, so a postback rebuilds the same tree without the page setting the XML
        ''' again.
        ''' </summary>
        Public Property XMLData() As String
            Get
                Return If(CStr(ViewState("XMLData")), "")
            End Get
            Set(ByVal Value As String)
                ViewState("XMLData") = Value
            End Set
        End Property

        ''' <summary>
        ''' LoadPostData overwrites this from the hidden field. Render writes it back into that
        ''' field and compares each node's value to it.
        ''' </summary>
        Public Property SelectedNode() As String
            Get
                Return If(CStr(ViewState("SelectedNode")), "")
            End Get
            Set(ByVal Value As String)
                ViewState("SelectedNode") = Value
            End Set
        End Property

        ''' <summary>
        ''' ASP.NET calls this because the hidden input is named by UniqueID, so postDataKey finds
        ''' the posted value. It always returns False, so RaisePostDataChangedEvent is never raised
        ''' and the change shows only through SelectedNode.
        ''' </summary>
        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Try
                Dim StrPosted As String = postCollection(postDataKey)
                ' A missing field keeps the ViewState value, while an empty posted string clears
                ' the selection.
                If Not StrPosted Is Nothing Then SelectedNode = StrPosted
                Return False
            Catch
                Throw
            End Try
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub

        Private Function FnAttr(ByVal objNode As XmlNode, ByVal ParamArray arrNames() As String) As String
            Dim StrName As String
            ' Non-element nodes have no attribute collection and give "". The names are tried in
            ' the order given, and the first one present wins even when its value is empty, which
            ' lets the caller fall back further.
            If objNode.Attributes Is Nothing Then Return ""
            For Each StrName In arrNames
                If Not objNode.Attributes(StrName) Is Nothing Then Return objNode.Attributes(StrName).Value
            Next
            Return ""
        End Function

        Private Function FnOwnText(ByVal objNode As XmlNode) As String
            Dim objChild As XmlNode
            Dim StrText As String = ""
            For Each objChild In objNode.ChildNodes
                ' Only the node's direct text and CDATA children count. For
                ' <H>Cash<H>Petty</H></H> the outer node's text is Cash.
                If objChild.NodeType = XmlNodeType.Text Or objChild.NodeType = XmlNodeType.CDATA Then StrText &= objChild.Value
            Next
            Return Trim(StrText)
        End Function

        Private Sub FnRenderNodes(ByVal writer As HtmlTextWriter, ByVal objParent As XmlNode)
            Dim objNode As XmlNode
            Dim StrText, StrValue As String
            ' The Ul opens only when the first element child appears, so a leaf writes no empty
            ' list. The same flag decides whether the list is closed after the loop.
            Dim blnOpen As Boolean = False
            For Each objNode In objParent.ChildNodes
                If objNode.NodeType = XmlNodeType.Element Then
                    If Not blnOpen Then
                        writer.RenderBeginTag(HtmlTextWriterTag.Ul)
                        blnOpen = True
                    End If
                    StrText = FnAttr(objNode, "TEXT", "Text", "text", "NAME", "Name", "name")
                    If StrText = "" Then StrText = FnOwnText(objNode)
                    If StrText = "" Then StrText = objNode.Name
                    StrValue = FnAttr(objNode, "ID", "Id", "id", "VALUE", "Value", "value")
                    ' The value can never end up empty, because the text falls back to the element
                    ' name. An empty SelectedNode therefore marks no node.
                    If StrValue = "" Then StrValue = StrText
                    writer.RenderBeginTag(HtmlTextWriterTag.Li)
                    ' Attributes added here attach to the next begin tag, which is the A below.
                    ' Moving them above the Li would put them on the Li instead.
                    writer.AddAttribute(HtmlTextWriterAttribute.Href, "#")
                    writer.AddAttribute("data-value", StrValue)
                    ' Every node whose value equals SelectedNode gets the class, so duplicate
                    ' values are all marked.
                    If StrValue = SelectedNode Then writer.AddAttribute(HtmlTextWriterAttribute.Class, "sel")
                    If IsEnabled Then
                        ' The script gets the ClientID, which is the div's id and, with _Sel
                        ' appended, the hidden input's id.
                        writer.AddAttribute(HtmlTextWriterAttribute.Onclick, "return FnTreeSelect('" & ClientID & "',this);")
                    Else
                        writer.AddAttribute(HtmlTextWriterAttribute.Onclick, "return false;")
                    End If
                    writer.RenderBeginTag(HtmlTextWriterTag.A)
                    writer.WriteEncodedText(StrText)
                    writer.RenderEndTag()
                    ' Recursing before the Li is closed nests the children's Ul inside their
                    ' parent's Li.
                    FnRenderNodes(writer, objNode)
                    writer.RenderEndTag()
                End If
            Next
            If blnOpen Then writer.RenderEndTag()
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            Try
                Attributes.AddAttributes(writer)
                writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
                ' Trim drops the trailing space when CssClass is empty, which leaves just fasTree.
                writer.AddAttribute(HtmlTextWriterAttribute.Class, Trim("fasTree " & CssClass))
                writer.AddAttribute("data-enabled", IIf(IsEnabled, "1", "0"))
                writer.RenderBeginTag(HtmlTextWriterTag.Div)

                writer.AddAttribute(HtmlTextWriterAttribute.Type, "hidden")
                writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
                writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_Sel")
                writer.AddAttribute(HtmlTextWriterAttribute.Value, SelectedNode)
                writer.RenderBeginTag(HtmlTextWriterTag.Input)
                writer.RenderEndTag()

                ' With blank XML, only the div and the hidden input are written. Malformed XML
                ' makes LoadXml throw, and that exception leaves Render.
                If Trim(XMLData) <> "" Then
                    Dim objDoc As New XmlDocument
                    objDoc.LoadXml(XMLData)
                    ' A root with attributes is a node itself; a bare root only wraps the nodes.
                    If objDoc.DocumentElement.Attributes.Count > 0 Then
                        ' Rendering from the document makes the root a top-level node. <Heads
                        ' Name="GL"><H ID="1"/></Heads> gives GL with H beneath it, while a bare
                        ' <Heads> puts H at the top.
                        FnRenderNodes(writer, objDoc)
                    Else
                        FnRenderNodes(writer, objDoc.DocumentElement)
                    End If
                End If

                writer.RenderEndTag()
            Catch
                Throw
            End Try
        End Sub

    End Class

End Namespace

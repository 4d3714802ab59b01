Imports System.Web.UI.WebControls
Namespace TTSelector

    '---------------------------------------------------------------------------
    '	CLASS: 	TTSelector
    '   DESCRIPTION : List of records the user picks from (query results, EOD logs). The
    '                 screens hand it a DataSet (its first table is shown), a DataTable or a
    '                 DataView as DataSource. Hidden names the columns that are not shown
    '                 (comma separated names or zero-based positions); their values stay on the
    '                 row. IsSeletion says how rows are picked. The picked rows' positions are
    '                 kept, comma separated, in the hidden field named by the UniqueID.
    '---------------------------------------------------------------------------
    <ToolboxData("<{0}:TTSelector runat=server></{0}:TTSelector>")> _
    Public Class TTSelector
        Inherits WebControl

        ''' <summary>
        ''' Render writes the selection mode as its number (0 to 3) in data-fassel. None adds no
        ''' click handler, DoubleClick adds ondblclick, and SingleSelect and MultiSelect both add
        ''' onclick, so the server does not tell those two apart.
        ''' </summary>
        Public Enum IsSelect
            None = 0
            SingleSelect = 1
            MultiSelect = 2
            DoubleClick = 3
        End Enum

        ''' <summary>
        ''' The source is a plain field, not kept in ViewState, so it must be set again on every
        ''' request that renders the list. A type other than DataSet, DataTable or DataView renders
        ''' no table.
        ''' </summary>
        Private objDataSource As Object
        Private StrHidden As String = ""
        Private enmSelection As IsSelect = IsSelect.None

        Public Property DataSource() As Object
            Get
                Return objDataSource
            End Get
            Set(ByVal Value As Object)
                objDataSource = Value
            End Set
        End Property

        ''' <summary>
        ''' Setting Nothing stores "", so the Split in FnIsHidden always gets a string.
        ''' </summary>
        Public Property Hidden() As String
            Get
                Return StrHidden
            End Get
            Set(ByVal Value As String)
                StrHidden = If(Value, "")
            End Set
        End Property

        Public Property IsSeletion() As IsSelect
            Get
                Return enmSelection
            End Get
            Set(ByVal Value As IsSelect)
                enmSelection = Value
            End Set
        End Property

        '---------------------------------------------------------------------------
        '	PROPERTY: 	DataBind
        '   DESCRIPTION : The list is drawn from DataSource when the page renders, so binding
        '                 only raises the DataBinding event.
        '---------------------------------------------------------------------------
        Public Overrides Sub DataBind()
            ' The base call raises DataBinding and binds child controls. Because FnGetTable reads
            ' DataSource only at Render, a source changed after DataBind is still the one shown.
            Try
                MyBase.DataBind()
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' A DataSet without tables gives Nothing, so nothing but the hidden input renders. A
        ''' DataView is copied with ToTable, keeping its filter and sort, so the row positions
        ''' follow the view's order.
        ''' </summary>
        Private Function FnGetTable() As DataTable
            If TypeOf objDataSource Is DataSet Then
                If CType(objDataSource, DataSet).Tables.Count = 0 Then Return Nothing
                Return CType(objDataSource, DataSet).Tables(0)
            ElseIf TypeOf objDataSource Is DataTable Then
                Return CType(objDataSource, DataTable)
            ElseIf TypeOf objDataSource Is DataView Then
                Return CType(objDataSource, DataView).ToTable()
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' An item hides a column when it matches the column name, ignoring case, or when it is
        ''' numeric and equals the zero-based ordinal. For example, Hidden "id, 2" hides a column
        ''' named ID and the third column.
        ''' </summary>
        Private Function FnIsHidden(ByVal objCol As DataColumn) As Boolean
            Dim StrItem As String
            For Each StrItem In Split(StrHidden, ",")
                StrItem = Trim(StrItem)
                If StrItem <> "" Then
                    If String.Compare(StrItem, objCol.ColumnName, True) = 0 Then Return True
                    If IsNumeric(StrItem) AndAlso CInt(StrItem) = objCol.Ordinal Then Return True
                End If
            Next
            Return False
        End Function

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            Try
                ' The table is chosen once here, and both the header and the body are drawn from
                ' it, so the two always agree on columns.
                Dim objTable As DataTable = FnGetTable()
                Dim objCol As DataColumn
                Dim intRow As Integer
                Dim arrValues As New List(Of String)

                Attributes.AddAttributes(writer)
                writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
                writer.AddAttribute(HtmlTextWriterAttribute.Class, Trim("fasSel " & CssClass))
                writer.AddAttribute("data-fassel", CStr(CInt(enmSelection)))
                writer.AddAttribute("data-enabled", IIf(IsEnabled, "1", "0"))
                writer.RenderBeginTag(HtmlTextWriterTag.Div)

                ' The selection field is always rendered empty, so positions picked on an earlier
                ' post are not drawn again as picked.
                writer.AddAttribute(HtmlTextWriterAttribute.Type, "hidden")
                writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
                writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_Sel")
                writer.AddAttribute(HtmlTextWriterAttribute.Value, "")
                writer.RenderBeginTag(HtmlTextWriterTag.Input)
                writer.RenderEndTag()

                ' Without a table, only the outer div and the hidden field are written.
                If Not objTable Is Nothing Then
                    writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_tbl")
                    writer.RenderBeginTag(HtmlTextWriterTag.Table)
                    writer.RenderBeginTag(HtmlTextWriterTag.Thead)
                    writer.RenderBeginTag(HtmlTextWriterTag.Tr)
                    For Each objCol In objTable.Columns
                        If Not FnIsHidden(objCol) Then
                            writer.RenderBeginTag(HtmlTextWriterTag.Th)
                            writer.WriteEncodedText(objCol.ColumnName)
                            writer.RenderEndTag()
                        End If
                    Next
                    writer.RenderEndTag()
                    writer.RenderEndTag()
                    writer.RenderBeginTag(HtmlTextWriterTag.Tbody)
                    For intRow = 0 To objTable.Rows.Count - 1
                        arrValues.Clear()
                        For Each objCol In objTable.Columns
                            ' Convert.ToString turns DBNull into "". The values follow the table's
                            ' column order and include the hidden columns, so a position in
                            ' data-values is the column's ordinal.
                            arrValues.Add(Convert.ToString(objTable.Rows(intRow)(objCol)))
                        Next
                        ' Every column's value, hidden ones too, travels with the row.
                        writer.AddAttribute("data-values", String.Join("|", arrValues.ToArray()))
                        ' Click handlers are added only when the control is enabled and a
                        ' selection mode is set. The handler receives the row's zero-based
                        ' position, the same position the hidden field keeps.
                        If IsEnabled And enmSelection <> IsSelect.None Then
                            If enmSelection = IsSelect.DoubleClick Then
                                writer.AddAttribute("ondblclick", "FnSelPick('" & ClientID & "'," & intRow & ");")
                            Else
                                writer.AddAttribute(HtmlTextWriterAttribute.Onclick, "FnSelPick('" & ClientID & "'," & intRow & ");")
                            End If
                        End If
                        ' The attributes added since the last tag, data-values and any handler, go
                        ' on this row tag.
                        writer.RenderBeginTag(HtmlTextWriterTag.Tr)
                        For Each objCol In objTable.Columns
                            If Not FnIsHidden(objCol) Then
                                writer.RenderBeginTag(HtmlTextWriterTag.Td)
                                ' The cells skip hidden columns through the same FnIsHidden test
                                ' as the header, so each cell stays under its heading.
                                writer.WriteEncodedText(Convert.ToString(objTable.Rows(intRow)(objCol)))
                                writer.RenderEndTag()
                            End If
                        Next
                        writer.RenderEndTag()
                    Next
                    writer.RenderEndTag()
                    writer.RenderEndTag()
                End If

                writer.RenderEndTag()
            Catch
                Throw
            End Try
        End Sub

    End Class

End Namespace

Imports System.IO
Imports System.Xml

Namespace WELNONOFRW.FRW.TTXMLMessage
    ''' <summary>
    ''' The message that passes between a screen and its OM: the entity variables, the screen's dataset and the
    ''' error message in one XML document,
    ''' &lt;TTMSG&gt;&lt;ENTVAR&gt;&lt;evUsrId&gt;…&lt;/evUsrId&gt;…&lt;/ENTVAR&gt;&lt;DSXML&gt;dataset&lt;/DSXML&gt;&lt;ERRMSG&gt;…&lt;/ERRMSG&gt;&lt;/TTMSG&gt;.
    ''' Each entity variable is a Collection holding the items "NAME" and "INNERTEXT".
    ''' </summary>
    Public Class clsXMLMessage

        Public Function FuncSetXMLString(ByVal ColnEntVar() As Collection, ByVal dsFlds As DataSet, ByVal StrErrMsg As String) As String
            Try
                Dim xmlDoc As New XmlDocument
                Dim nodRoot As XmlElement = xmlDoc.AppendChild(xmlDoc.CreateElement("TTMSG"))
                Dim nodEnt As XmlElement = nodRoot.AppendChild(xmlDoc.CreateElement("ENTVAR"))
                If Not ColnEntVar Is Nothing Then
                    ' Nothing entries are skipped. NAME becomes the element name, so it must be
                    ' present and a valid XML name or the call throws. A missing INNERTEXT gives
                    ' an empty element through FnItem.
                    For Each objCol As Collection In ColnEntVar
                        If objCol Is Nothing Then Continue For
                        nodEnt.AppendChild(xmlDoc.CreateElement(CStr(objCol.Item("NAME")))).InnerText = CStr(FnItem(objCol, "INNERTEXT"))
                    Next
                End If
                Dim nodDs As XmlElement = nodRoot.AppendChild(xmlDoc.CreateElement("DSXML"))
                ' GetXml gives the data without its schema, and that XML is parsed as DSXML's
                ' content. A Nothing dataset leaves DSXML empty.
                If Not dsFlds Is Nothing Then nodDs.InnerXml = dsFlds.GetXml()
                Dim nodErr As XmlElement = nodRoot.AppendChild(xmlDoc.CreateElement("ERRMSG"))
                ' StrErrMsg must be well-formed XML, and only its root's content is copied.
                ' <ERRMSG><E>x</E></ERRMSG> gives ERRMSG holding <E>x</E>, which is the form
                ' FuncGetXMLString hands back.
                If StrErrMsg <> "" Then
                    Dim xmlErr As New XmlDocument
                    xmlErr.LoadXml(StrErrMsg)
                    nodErr.InnerXml = xmlErr.DocumentElement.InnerXml
                End If
                Return xmlDoc.OuterXml
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Reads a message back: the entity variables into ColnEntVar (by name; new names are added), the dataset into
        ''' a new dsFlds (with StrSchema, when given, as its schema) and the ERRMSG element into StrErrMsg.
        ''' </summary>
        Public Function FuncGetXMLString(ByVal StrXml As String, ByRef ColnEntVar() As Collection, ByRef dsFlds As DataSet, ByRef StrErrMsg As String, Optional ByVal StrSchema As String = "") As String
            Try
                Dim xmlDoc As New XmlDocument
                xmlDoc.LoadXml(StrXml)
                Dim nodEnt As XmlNode = xmlDoc.DocumentElement.SelectSingleNode("ENTVAR")
                If Not nodEnt Is Nothing Then
                    ' Each child's name and full InnerText go through FnSetEntVar, which updates
                    ' known names and adds new ones.
                    For Each nodVar As XmlNode In nodEnt.ChildNodes
                        FnSetEntVar(ColnEntVar, nodVar.Name, nodVar.InnerText)
                    Next
                End If
                Dim nodDs As XmlNode = xmlDoc.DocumentElement.SelectSingleNode("DSXML")
                ' An absent or childless DSXML leaves the caller's dsFlds untouched.
                If Not nodDs Is Nothing AndAlso Not nodDs.FirstChild Is Nothing Then
                    Dim dsNew As New DataSet
                    ' A given schema wins. Otherwise the caller's dataset is cloned, which copies
                    ' its tables and columns without rows, so the data keeps those types. With
                    ' neither, the schema is inferred from the data. IgnoreSchema drops data that
                    ' has no place in the schema.
                    If StrSchema <> "" Then
                        dsNew.ReadXmlSchema(New StringReader(StrSchema))
                        dsNew.ReadXml(New StringReader(nodDs.InnerXml), XmlReadMode.IgnoreSchema)
                    ElseIf Not dsFlds Is Nothing Then
                        dsNew = dsFlds.Clone()
                        dsNew.ReadXml(New StringReader(nodDs.InnerXml), XmlReadMode.IgnoreSchema)
                    Else
                        dsNew.ReadXml(New StringReader(nodDs.InnerXml))
                    End If
                    ' The caller gets a new DataSet, and the one passed in is not filled.
                    dsFlds = dsNew
                End If
                Dim nodErr As XmlNode = xmlDoc.DocumentElement.SelectSingleNode("ERRMSG")
                ' A message without ERRMSG still yields an empty ERRMSG element, so the result can
                ' go straight back into FuncSetXMLString.
                StrErrMsg = If(nodErr Is Nothing, "<ERRMSG></ERRMSG>", nodErr.OuterXml)
                Return StrErrMsg
            Catch
                Throw
            End Try
        End Function

        Private Shared Function FnItem(ByVal objCol As Collection, ByVal StrKey As String) As Object
            ' Absent keys give "" instead of the exception Collection.Item throws.
            If objCol.Contains(StrKey) Then Return objCol.Item(StrKey)
            Return ""
        End Function

        ''' <summary>Sets an entity variable by name; a name not yet there is added.</summary>
        Friend Shared Sub FnSetEntVar(ByRef ColnEntVar() As Collection, ByVal StrName As String, ByVal StrValue As String)
            If Not ColnEntVar Is Nothing Then
                For Each objCol As Collection In ColnEntVar
                    ' The first entry with the same NAME is updated. Nothing entries are skipped,
                    ' and an entry without NAME throws.
                    If Not objCol Is Nothing AndAlso CStr(objCol.Item("NAME")) = StrName Then
                        ' A Collection cannot replace an item in place, so the old INNERTEXT is
                        ' removed before the new value is added under that key.
                        If objCol.Contains("INNERTEXT") Then objCol.Remove("INNERTEXT")
                        objCol.Add(StrValue, "INNERTEXT")
                        Exit Sub
                    End If
                Next
                ' ReDim Preserve to index Length grows the array by one. Three entries become
                ' four, and the new one goes at index 3; ByRef hands the new array back to the
                ' caller.
                ReDim Preserve ColnEntVar(ColnEntVar.Length)
            Else
                ' A Nothing array becomes a one-element array holding the new entry.
                ReDim ColnEntVar(0)
            End If
            Dim objNew As New Collection
            objNew.Add(StrValue, "INNERTEXT")
            objNew.Add(StrName, "NAME")
            ColnEntVar(ColnEntVar.Length - 1) = objNew
        End Sub
    End Class
End Namespace

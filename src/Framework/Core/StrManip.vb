Imports System.IO
Imports TTDataAccess.FRW.TTDataAccess

Namespace WELNONOFRW.FRW.TTDeveloper
    ''' <summary>Resource texts and DataSet/XML conversions for the screens.</summary>
    Public Class StrManip

        ''' <summary>
        ''' The text of resource StrResKey in language StrLang of type StrResType ("CAPTION" or "MSG") from
        ''' FRW_tResource; "" when there is none (the screens then keep their own caption).
        ''' </summary>
        Public Function FNReadResource(ByVal StrResKey As String, ByVal StrLang As String, Optional ByVal StrResType As String = "CAPTION") As String
            Try
                Dim objDb As New DAComCon
                Dim objVal As Object = objDb.FnExecScalar("SELECT ResValue FROM FRW_tResource WHERE ResKey = @p0 AND LangId = @p1 AND ResType = @p2", StrResKey, StrLang, StrResType)
                If objVal Is Nothing OrElse IsDBNull(objVal) Then Return ""
                Return CStr(objVal)
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' A new DataSet read from DataSet XML (an inline schema in it is used); StrSchema, when given, is the XSD the
        ''' data is read into. An empty string gives an empty DataSet.
        ''' </summary>
        Public Shared Function FnXMLToDS(ByVal StrXml As String, Optional ByVal StrSchema As String = "") As DataSet
            Try
                Dim dsNew As New DataSet
                If Trim(StrXml) = "" Then Return dsNew
                If Trim(StrSchema) <> "" Then
                    dsNew.ReadXmlSchema(New StringReader(StrSchema))
                    dsNew.ReadXml(New StringReader(StrXml), XmlReadMode.IgnoreSchema)
                Else
                    dsNew.ReadXml(New StringReader(StrXml))
                End If
                Return dsNew
            Catch
                Throw
            End Try
        End Function

        ''' <summary>The DataSet's data as XML (DataSet.GetXml).</summary>
        Public Shared Function FnDSToXML(ByVal dsData As DataSet) As String
            Try
                Return dsData.GetXml()
            Catch
                Throw
            End Try
        End Function
    End Class
End Namespace

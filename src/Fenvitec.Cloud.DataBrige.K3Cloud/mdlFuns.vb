''' <summary>
''' Helpers for the replies and settings strings used across the bridge. GetReturn parses a remote
''' XML reply into a DataSet, puts the first row's FInfo into info and returns FStatus as an
''' integer: 0 for an empty reply, and an exception when parsing gives Nothing. GetItemValue looks
''' up a key in "name=value;name=value" text, ignoring case, and returns "" when the key is absent.
''' Empty parts after "=" are restored as "=", so "Key=ab==" returns "ab==".
''' </summary>
Module mdlFuns
    Public Function GetReturn(ByRef xml As String, ByRef info As String) As Integer
        Try
            '获取返回值
            Dim xmldata As DataSet = BOS35.Translator.XmlDataset.ToDataSet(xml)
            If Not (xmldata Is Nothing) Then
                If xmldata.Tables(0).Rows.Count > 0 Then
                    Dim RowValue As DataRow = xmldata.Tables(0).Rows(0)
                    info = RowValue.Item("FInfo").ToString
                    Return CInt(Val(RowValue.Item("FStatus").ToString))
                Else
                    Return 0
                End If
            Else
                Throw New Exception("XML格式错误！")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' 获取在字符串中指定的索引值
    ''' </summary>
    ''' <param name="Items"></param>
    ''' <param name="ItemName" ></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetItemValue(ByVal [Items] As String, ByVal [ItemName] As String) As String
        Try
            GetItemValue = ""
            Dim MyReturn() As String = [Items].Split(";"c)
            For Each S As String In MyReturn
                Dim VS As String() = S.Split("="c)
                If VS(0).Trim.ToUpper = [ItemName].ToUpper Then
                    For ni = 1 To VS.Length - 1
                        GetItemValue &= IIf(VS(ni) = "", "=", VS(ni))
                    Next
                    Exit Function
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
    End Function
End Module

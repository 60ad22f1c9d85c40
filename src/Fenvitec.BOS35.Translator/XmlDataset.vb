''' <summary>
''' Converts between XML text and DataSet twice over, as shared functions and as instance methods,
''' and each one only forwards to mdlFun.Xml_DataSet or mdlFun.Dataset_Xml. The one-argument writers
''' pass XmlWriteMode.WriteSchema, so their output carries the schema along with the data, while the
''' two-argument overloads let the caller choose the mode. The class keeps no state, so instance and
''' shared calls give the same results.
''' </summary>
Public Class XmlDataset
    ''' <summary>
    ''' Xml 转为 DataSet
    ''' </summary>
    Public Shared Function ToDataSet(ByVal xmlData As String) As System.Data.DataSet
        Return mdlFun.Xml_DataSet(xmlData)
    End Function

    ''' <summary>
    ''' DataSet 转为 Xml
    ''' </summary>
    Public Shared Function ToXml(ByVal ds As System.Data.DataSet) As String
        Return mdlFun.Dataset_Xml(ds, System.Data.XmlWriteMode.WriteSchema)
    End Function

    Public Shared Function ToXml(ByVal ds As System.Data.DataSet, ByVal mode As System.Data.XmlWriteMode) As String
        Return mdlFun.Dataset_Xml(ds, mode)
    End Function

    ''' <summary>
    ''' Xml 转为 DataSet
    ''' </summary>
    Public Function XmlToDataset(ByVal xmlData As String) As System.Data.DataSet
        Return mdlFun.Xml_DataSet(xmlData)
    End Function

    ''' <summary>
    ''' DataSet 转为 Xml
    ''' </summary>
    Public Function DatasetToXml(ByVal ds As System.Data.DataSet) As String
        Return mdlFun.Dataset_Xml(ds, System.Data.XmlWriteMode.WriteSchema)
    End Function

    Public Function DatasetToXml(ByVal ds As System.Data.DataSet, ByVal mode As System.Data.XmlWriteMode) As String
        Return mdlFun.Dataset_Xml(ds, mode)
    End Function

End Class

'替身（stand-in）：DataBridgeCertificater 服务（登录、同步方案、表注册、日志与邮件）的替身，数据存于数据文件。
'方法名与参数名同生成的代理（DataBridgeCertificater/Reference.vb），返回值为 FStatus/FInfo 的 DataSet XML。
Public Class Certificater
    Private Shared ReadOnly TableCols As String() = {"FTableID", "FRowTagField_Name", "FRowTagFieldType_Name", "FTimeStampField_Name", "FLastTimeStamp", "FPageSize", "FFieldsMD5", "FIndexesMD5"}

    Public Shared Function Login(UserName As String, Password As String, ProjectCode As String) As String
        Dim users As List(Of DataRow) = Find("T_User", "FUserName", UserName).FindAll(Function(r) r("FPassword").ToString = Password)
        If users.Count = 0 Then Return Ret(0, "登录用户或密码错误！")
        Dim projects As List(Of DataRow) = Find("T_Project", "FProjectCode", ProjectCode)
        If projects.Count = 0 Then Return Ret(0, String.Format("同步项目[{0}]不存在！", ProjectCode))
        Return Ret(Pick("T_User", "T_User", users, "FUserID", "FOrganizationID"),
                   Pick("T_Project", "T_Project", projects, "FProjectID", "FProjectName", "FSoftWareID", "FDataSystemID", "FConnectionStringTo",
                        "FSynchroThreads", "FLogLevel", "FReadDataCells", "FSendDataSize", "FIsSynchroBinary", "FIsSynchroIndexes", "FErrorSendMail", "FEmail"))
    End Function

    Public Shared Function Logout() As String
        Return Ret(1, "已退出")
    End Function

    Public Shared Function GetVisitorIP() As String
        Return VisitorIP
    End Function

    Public Shared Function GetDeleteLogParams() As String
        Return Ret(Pick("T_Param", "T_Param", Find("T_Param"), "FKeyName", "FKeyValue"))
    End Function

    Public Shared Function WriteLog(UserName As String, ProjectCode As String, ProjectName As String, Level As Integer, Info As String) As String
        Dim r As DataRow = Store.Tables("T_Log").NewRow
        r("FTime") = Now : r("FUserName") = UserName : r("FProjectCode") = ProjectCode : r("FProjectName") = ProjectName : r("FLevel") = Level : r("FInfo") = Info
        Store.Tables("T_Log").Rows.Add(r)
        Save()
        Console.WriteLine("{0:yyyy-MM-dd HH:mm:ss} [{1}] {2}", Now, Level, Info)
        Return Ret(1, "")
    End Function

    '无邮件服务器：邮件只记在控制台输出里
    Public Shared Function SendEMail(ReceiverEmails As String, Info As String) As String
        Console.WriteLine("{0:yyyy-MM-dd HH:mm:ss} [邮件] 收件人：{1}{2}{3}", Now, ReceiverEmails, Environment.NewLine, Info)
        Return Ret(1, "")
    End Function

    Public Shared Function CheckProjectStatus(ProjectID As String) As String
        Dim projects As List(Of DataRow) = Find("T_Project", "FProjectID", ProjectID)
        If projects.Count = 0 OrElse Not Flag(projects(0)("FIsActive")) Then Return Ret(0, String.Format("同步项目[{0}]已停用！", ProjectID))
        Return Ret(1, "")
    End Function

    Public Shared Function GetSynchroSchemes(ProjectID As String) As String
        Dim rows = Find("T_Scheme", "FProjectID", ProjectID).OrderBy(Function(r) Val(r("FRowIndex").ToString))
        Return Ret(Pick("T_Scheme", "T_Scheme", rows, "FSchemeID", "FSchemeName", "FTableNames", "FSynchroType", "FRowIndex"))
    End Function

    Public Shared Function GetExcludeTables(SoftWareID As String, ProjectID As String) As String
        Return Ret(Pick("T_ExcludeTable", "T_ExcludeTable", Find("T_ExcludeTable"), "FTableNames"))
    End Function

    '表自身的同步类型，未设置为 -1
    Public Shared Function GetTableSynchroType(ProjectID As String, TableName As String) As String
        Dim rows As List(Of DataRow) = Find("T_TableSynchroType", "FProjectID", ProjectID, "FTableName", TableName)
        Return Ret(1, If(rows.Count > 0, rows(0)("FSynchroType").ToString, "-1"))
    End Function

    '全部重建（3）的方案执行后改为增量（1）
    Public Shared Function SetSchemeSynchroType(SchemeID As String) As String
        For Each r As DataRow In Find("T_Scheme", "FSchemeID", SchemeID)
            If Val(r("FSynchroType").ToString) = 3 Then r("FSynchroType") = 1
        Next
        Save()
        Return Ret(1, "")
    End Function

    Public Shared Function GetToTableInfo(ProjectID As String, TableName As String) As String
        Return Ret(Pick("T_Table", "T_Table", Find("T_Table", "FProjectID", ProjectID, "FTableName", TableName), TableCols))
    End Function

    '按来源表结构注册表：字段、行标识（单列唯一索引的字段，否则自增列）、时间戳字段（类型 189），时间戳从 0 开始
    Public Shared Function SetTableAndFields(ProjectID As String, TableName As String, dsFrom As DataSet, FieldsMD5 As String, TableSynchroType As Integer) As String
        Dim fields As DataTable = dsFrom.Tables("Table_Fields")
        Dim rows As List(Of DataRow) = Find("T_Table", "FProjectID", ProjectID, "FTableName", TableName)
        Dim t As DataRow
        If rows.Count > 0 Then
            t = rows(0)
        Else
            t = Store.Tables("T_Table").NewRow
            t("FTableID") = (Store.Tables("T_Table").Rows.Count + 1).ToString
            t("FProjectID") = ProjectID : t("FTableName") = TableName
            Store.Tables("T_Table").Rows.Add(t)
        End If
        Dim tableID As String = t("FTableID").ToString
        For Each r As DataRow In Find("T_TableField", "FTableID", tableID)
            Store.Tables("T_TableField").Rows.Remove(r)
        Next
        Dim types As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each f As DataRow In fields.Rows
            types(f("FFieldName").ToString) = SqlTypeName(f("FFieldType").ToString)
            Store.Tables("T_TableField").Rows.Add(tableID, f("FFieldName").ToString, types(f("FFieldName").ToString))
        Next
        Dim rowTag As String = ""
        Dim idx() As DataRow = dsFrom.Tables("Table_Indexes").Select("FIsUnique=1 And FColumns=1", "FIndexID")
        If idx.Length > 0 Then
            rowTag = dsFrom.Tables("Index_Fields").Select("FIndexID=" & idx(0)("FIndexID").ToString)(0)("FFieldName").ToString
        ElseIf fields.Select("FColStat=1").Length > 0 Then
            rowTag = fields.Select("FColStat=1")(0)("FFieldName").ToString
        End If
        Dim ts() As DataRow = fields.Select("FFieldType='189'")
        Dim timeStamp As String = If(ts.Length > 0, ts(0)("FFieldName").ToString, "")
        t("FRowTagField_Name") = rowTag
        t("FRowTagFieldType_Name") = If(rowTag = "", "", types(rowTag))
        t("FTimeStampField_Name") = timeStamp
        t("FTimeStampFieldType_Name") = If(timeStamp = "", "", "timestamp")
        t("FLastTimeStamp") = 0
        t("FPageSize") = Find("T_Project", "FProjectID", ProjectID)(0)("FPageSize")
        t("FFieldsMD5") = FieldsMD5
        t("FIndexesMD5") = ""
        t("FDatasMD5") = ""
        Save()
        Return Ret(1, tableID)
    End Function

    '来源字段类型（SQL Server 的 xusertype）转为目标 SQLite 的列类型
    Public Shared Function ConvertFielType(dsFrom As DataSet) As String
        Dim t As New DataTable("Table_Fields")
        t.Columns.Add("FFieldName") : t.Columns.Add("FFieldType")
        For Each f As DataRow In dsFrom.Tables("Table_Fields").Rows
            Dim target As String
            Select Case SqlTypeName(f("FFieldType").ToString)
                Case "tinyint", "smallint", "int", "bigint", "bit", "timestamp" : target = "INTEGER"
                Case "real", "float" : target = "REAL"
                Case "decimal", "numeric" : target = String.Format("NUMERIC({0},{1})", f("FLength"), f("FScale"))
                Case "money", "smallmoney" : target = "NUMERIC"
                Case "binary", "varbinary", "image" : target = "BLOB"
                Case Else : target = "TEXT"
            End Select
            t.Rows.Add(f("FFieldName"), target)
        Next
        Return Ret(t)
    End Function

    Public Shared Function SetTableIndexesMD5(ProjectID As String, TableName As String, IndexesMD5 As String) As String
        Return SetTable(Find("T_Table", "FProjectID", ProjectID, "FTableName", TableName), "FIndexesMD5", IndexesMD5)
    End Function

    Public Shared Function GetSynchroTable_Fields(TableID As String) As String
        Return Ret(Pick("T_TableField", "T_TableField", Find("T_TableField", "FTableID", TableID), "FFieldName", "FFieldType"))
    End Function

    Public Shared Function UpdateTimeStamp(TableID As String, TableName As String, LastTimeStamp As Long) As String
        Return SetTable(Find("T_Table", "FTableID", TableID), "FLastTimeStamp", LastTimeStamp)
    End Function

    Public Shared Function GetToTableDatasMD5(ProjectID As String, TableName As String) As String
        Dim rows As List(Of DataRow) = Find("T_Table", "FProjectID", ProjectID, "FTableName", TableName)
        Return Ret(1, If(rows.Count > 0, rows(0)("FDatasMD5").ToString, ""))
    End Function

    Public Shared Function SetToTableDatasMD5(ProjectID As String, TableName As String, DatasMD5 As String) As String
        Return SetTable(Find("T_Table", "FProjectID", ProjectID, "FTableName", TableName), "FDatasMD5", DatasMD5)
    End Function

    '改已注册表的一列并保存
    Private Shared Function SetTable(rows As List(Of DataRow), col As String, value As Object) As String
        If rows.Count = 0 Then Return Ret(0, "表尚未注册！")
        rows(0)(col) = value
        Save()
        Return Ret(1, "")
    End Function

    'SQL Server 的 xusertype 代码转为类型名
    Private Shared Function SqlTypeName(code As String) As String
        Select Case code
            Case "34" : Return "image"
            Case "35" : Return "text"
            Case "36" : Return "uniqueidentifier"
            Case "40" : Return "date"
            Case "41" : Return "time"
            Case "42" : Return "datetime2"
            Case "43" : Return "datetimeoffset"
            Case "48" : Return "tinyint"
            Case "52" : Return "smallint"
            Case "56" : Return "int"
            Case "58" : Return "smalldatetime"
            Case "59" : Return "real"
            Case "60" : Return "money"
            Case "61" : Return "datetime"
            Case "62" : Return "float"
            Case "99" : Return "ntext"
            Case "104" : Return "bit"
            Case "106" : Return "decimal"
            Case "108" : Return "numeric"
            Case "122" : Return "smallmoney"
            Case "127" : Return "bigint"
            Case "165" : Return "varbinary"
            Case "167" : Return "varchar"
            Case "173" : Return "binary"
            Case "175" : Return "char"
            Case "189" : Return "timestamp"
            Case "231" : Return "nvarchar"
            Case "239" : Return "nchar"
            Case "241" : Return "xml"
            Case Else : Return code
        End Select
    End Function
End Class

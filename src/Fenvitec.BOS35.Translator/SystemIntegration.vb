''' <summary>
''' Carries a request and its reply as ADO.NET DataSets: a parameter set with one-row tables
''' T_Description and T_ConnectString, and a reply set with a one-row T_Return table. The
''' constructor builds every table with a single row, which all properties rely on, because GetValue
''' and SetValue touch only row 0. Each scalar property maps its name to a column by prefixing "F",
''' so Mode reads FMode. Parameter and ReturnValue expose the DataSets themselves, and assigning
''' ReturnValue redirects ReturnStatus and ReturnInfo to the newly assigned set.
''' </summary>
Public Class SystemIntegration

#Region " 私有成员 "
    ''' <summary>
    ''' Parameter set, created with the instance and never replaced; it is reachable from outside
    ''' only through the read-only Parameter property.
    ''' </summary>
    Private dsParameter As New DataSet("SystemIntegration")
    ''' <summary>
    ''' Reply set, built in New but replaceable through ReturnValue, so any set assigned there must
    ''' contain a T_Return table with at least one row and FStatus and FInfo columns for
    ''' ReturnStatus and ReturnInfo to work.
    ''' </summary>
    Private dsReturnValue As DataSet

    Public Sub New()
        Dim dt As DataTable
        Dim dr As DataRow
        dt = New DataTable("T_Description")
        dsParameter.Tables.Add(dt)
        '创建table [描述]
        dt.Columns.Add("FMode", GetType(String))
        dt.Columns.Add("FAPP", GetType(String))
        dt.Columns.Add("FTransactionType", GetType(String))
        dt.Columns.Add("FCommand", GetType(String))
        '创建列[描述]
        dr = dt.NewRow
        ' The single row is required because the property accessors index Rows(0) and would throw
        ' on an empty table. Its columns start as DBNull, which GetValue turns into an empty
        ' string.
        dt.Rows.Add(dr)
        dt = New DataTable("T_ConnectString")
        dsParameter.Tables.Add(dt)
        dt.Columns.Add("FProvider", GetType(String))
        dt.Columns.Add("FDataSource", GetType(String))
        dt.Columns.Add("FDataUser", GetType(String))
        dt.Columns.Add("FDataPassword", GetType(String))
        dt.Columns.Add("FDataBase", GetType(String))
        dt.Columns.Add("FAppUser", GetType(String))
        dt.Columns.Add("FAppPassword", GetType(String))
        dt.Columns.Add("FOtherInfo", GetType(String))
        '创建列[数据连接字符串]
        dr = dt.NewRow
        ' Same single-row requirement for the connection fields, which also start as DBNull.
        dt.Rows.Add(dr)

        dsReturnValue = New DataSet("ReturnValue")
        dt = New DataTable("T_Return")
        dt.Columns.Add("FStatus", GetType(Integer))
        dt.Columns.Add("FInfo", GetType(String))
        dsReturnValue.Tables.Add(dt)
        '创建table [返回值]
        dr = dt.NewRow
        dt.Rows.Add(dr)
        ' Seeds the reply row with status 0 and empty info so that ReturnStatus can be read before
        ' anything sets it; an unset FStatus would come back as empty text, which cannot be
        ' converted to Integer.
        dr.BeginEdit()
        dr("FStatus") = 0
        dr("FInfo") = ""
        dr.EndEdit()
        '创建列[状态 信息]

    End Sub
#End Region

#Region " DataSet 传入参数 "
    '初始化[描述]

    Public Property Mode() As String
        Get
            ' Keys are written without the F prefix because GetValue and SetValue add it, so
            ' "Mode" resolves to column FMode.
            Return GetValue(dsParameter.Tables("T_Description"), "Mode")
        End Get
        Set(ByVal Value As String)
            SetValue(dsParameter.Tables("T_Description"), "Mode", Value)
        End Set
    End Property

    Public Property APP() As String
        Get
            Return GetValue(dsParameter.Tables("T_Description"), "APP")
        End Get
        Set(ByVal Value As String)
            SetValue(dsParameter.Tables("T_Description"), "APP", Value)
        End Set
    End Property

    Public Property TransactionType() As String
        Get
            Return GetValue(dsParameter.Tables("T_Description"), "TransactionType")
        End Get
        Set(ByVal Value As String)
            SetValue(dsParameter.Tables("T_Description"), "TransactionType", Value)
        End Set
    End Property

    Public Property Command() As String
        Get
            Return GetValue(dsParameter.Tables("T_Description"), "Command")
        End Get
        Set(ByVal Value As String)
            SetValue(dsParameter.Tables("T_Description"), "Command", Value)
        End Set
    End Property


    '初始化[数据连接字符串]

    Public Property Provider() As String
        Get
            Return GetValue(dsParameter.Tables("T_ConnectString"), "Provider")
        End Get
        Set(ByVal Value As String)
            SetValue(dsParameter.Tables("T_ConnectString"), "Provider", Value)
        End Set
    End Property

    Public Property DataSource() As String
        Get
            Return GetValue(dsParameter.Tables("T_ConnectString"), "DataSource")
        End Get
        Set(ByVal Value As String)
            SetValue(dsParameter.Tables("T_ConnectString"), "DataSource", Value)
        End Set
    End Property

    Public Property DataUser() As String
        Get
            Return GetValue(dsParameter.Tables("T_ConnectString"), "DataUser")
        End Get
        Set(ByVal Value As String)
            SetValue(dsParameter.Tables("T_ConnectString"), "DataUser", Value)
        End Set
    End Property

    Public Property DataPassword() As String
        Get
            Return GetValue(dsParameter.Tables("T_ConnectString"), "DataPassword")
        End Get
        Set(ByVal Value As String)
            SetValue(dsParameter.Tables("T_ConnectString"), "DataPassword", Value)
        End Set
    End Property

    Public Property DataBase() As String
        Get
            Return GetValue(dsParameter.Tables("T_ConnectString"), "DataBase")
        End Get
        Set(ByVal Value As String)
            SetValue(dsParameter.Tables("T_ConnectString"), "DataBase", Value)
        End Set
    End Property

    Public Property AppUser() As String
        Get
            Return GetValue(dsParameter.Tables("T_ConnectString"), "AppUser")
        End Get
        Set(ByVal Value As String)
            SetValue(dsParameter.Tables("T_ConnectString"), "AppUser", Value)
        End Set
    End Property

    Public Property AppPassword() As String
        Get
            Return GetValue(dsParameter.Tables("T_ConnectString"), "AppPassword")
        End Get
        Set(ByVal Value As String)
            SetValue(dsParameter.Tables("T_ConnectString"), "AppPassword", Value)
        End Set
    End Property

    Public Property OtherInfo() As String
        Get
            Return GetValue(dsParameter.Tables("T_ConnectString"), "OtherInfo")
        End Get
        Set(ByVal Value As String)
            SetValue(dsParameter.Tables("T_ConnectString"), "OtherInfo", Value)
        End Set
    End Property

#End Region

#Region " DataSet 返回值 "
    '初始化[返回值]
    Public Property ReturnStatus() As Integer
        Get
            ' GetValue returns text, which is implicitly converted to Integer here; the setter
            ' likewise passes the Integer as text, and the Integer column converts it back on
            ' assignment.
            Return GetValue(dsReturnValue.Tables("T_Return"), "Status")
        End Get
        Set(ByVal Value As Integer)
            SetValue(dsReturnValue.Tables("T_Return"), "Status", Value)
        End Set
    End Property

    Public Property ReturnInfo() As String
        Get
            Return GetValue(dsReturnValue.Tables("T_Return"), "Info")
        End Get
        Set(ByVal Value As String)
            SetValue(dsReturnValue.Tables("T_Return"), "Info", Value)
        End Set
    End Property

    Public ReadOnly Property Parameter() As DataSet
        Get
            ' Returns the live DataSet rather than a copy, so edits made through it are seen by
            ' the properties, and the reverse.
            Return dsParameter
        End Get
    End Property

    Public Property ReturnValue() As DataSet
        Get
            Return dsReturnValue
        End Get
        Set(ByVal Value As DataSet)
            dsReturnValue = Value
        End Set
    End Property

#End Region

#Region "私有方法"
    '从dt时中取列值
    Private Function GetValue(ByVal dt As DataTable, ByVal Key As String) As String
        ' Reads only the first row of dt and turns the column value into text with ToString. A
        ' missing row or an unknown column raises an exception, which the Catch rethrows unchanged
        ' to the caller.
        Try
            Dim dr As DataRow
            dr = dt.Rows(0) '只取第一行
            Return dr("F" & Key).ToString
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Sub SetValue(ByVal dt As DataTable, ByVal Key As String, ByVal Value As String)
        ' Writes Value into column "F" & Key of the first row. BeginEdit and EndEdit bracket the
        ' change so it is committed at once, and the column's own type conversion (text to Integer
        ' for FStatus) happens on assignment. Any failure propagates through the rethrow.
        Try
            Dim dr As DataRow
            dr = dt.Rows(0) '只取第一行
            dr.BeginEdit()
            dr("F" & Key) = Value
            dr.EndEdit()
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

End Class

Option Strict Off
Imports System
Imports System.Text
Imports System.Data
Imports System.Threading

Imports Fenvitec.BOS35.Translator

Imports Kingdee.BOS.Contracts
Imports Kingdee.BOS.Core
Imports Kingdee.BOS.App

''' <summary>
''' Runs as a scheduled service: Run reads its settings from the schedule, logs in to the
''' certificate server, loads the project's sync schemes and starts each one as a SynchroScheme,
''' keeping at most ThreadsCount of them in a SynchroSchemes collection until all have finished or
''' IsEnd is set.
''' </summary>
Public Class Executor
    Implements IScheduleService

    ''' <summary>
    ''' Order matters: the parameters are parsed and checked, then Login fills the project settings
    ''' that GetExcludeTablesSql and GetSynchroSchemes read, and only then are schemes started.
    ''' </summary>
    Public Sub Run(ctx As Kingdee.BOS.Context, schedule As Kingdee.BOS.Core.Schedule) Implements IScheduleService.Run
        Dim stopWatch As New Stopwatch
        stopWatch.Start()
        Try
            ' The shared database helpers at the end of this class run against this context, so it
            ' must be set before any scheme starts.
            Context = ctx

            IsLogin = False
            IsEnd = False
            Dim Parameters As String = schedule.ParameterFormId
            ' Full-width semicolons, full-width commas and ASCII commas are all turned into ";",
            ' so GetItemValue sees one separator whichever one the user typed.
            Parameters = Parameters.Replace("；", ";").Replace("，", ";").Replace(",", ";")
            CertificateServer = GetItemValue(Parameters, "S").Trim '参数：同步服务器
            UserName = GetItemValue(Parameters, "U").Trim '参数：登陆用户
            Password = GetItemValue(Parameters, "P").Trim '参数：加密密码
            ProjectCode = GetItemValue(Parameters, "I").Trim '参数：同步项目
            ' Each of the four keys is required; because IsLogin is still False here, the Catch
            ' block rethrows these errors to the scheduler instead of logging them.
            If CertificateServer.Length = 0 Then Throw New Exception("缺少[S]参数(Server:私有云服务器)！")
            If UserName.Length = 0 Then Throw New Exception("缺少[U]参数(User:登录用户)！")
            If Password.Length = 0 Then Throw New Exception("缺少[P]参数(Password:加密登录密码)！")
            If ProjectCode.Length = 0 Then Throw New Exception("缺少[I]参数(Item:同步项目编号)！")
            ' Sync calls go to the same host as the certificate server.
            SynchroServer = CertificateServer

            If Login() Then
                IsLogin = True
                If ThreadsCount < 1 Then ThreadsCount = 1
                ' The pause grows with the thread count, e.g. 3 threads give 15000 ms after each
                ' serial start and after each pass of the loop.
                Dim aaThreadTime As Integer = 5000 * ThreadsCount
                ' The excluded-table filter is built once, before any scheme is started.
                ExcludedTablesSql = GetExcludeTablesSql()
                Dim aaSynchroSchemesDataSet As DataSet = GetSynchroSchemes()
                Dim aaTable As DataTable = aaSynchroSchemesDataSet.Tables(0)
                Dim aaView As DataView = New DataView(aaTable)
                ' Because the view is sorted by FRowIndex and filtered to unexecuted rows,
                ' aaView(0) is always the next pending scheme, and setting FIsExecuted to True
                ' drops that row from the view.
                aaView.Sort = "FRowIndex"
                aaView.RowFilter = "FIsExecuted=False"
                Dim aaSynchroSchemes As New SynchroSchemes
                '前n方案，串行运行，处理集群服务器之间的表锁等同步锁问题
                For i As Integer = 1 To ThreadsCount
                    ' Only the first ThreadsCount schemes start here, one at a time with a full
                    ' pause after each; with 2 schemes and 3 threads, only i = 1 and 2 start a
                    ' scheme.
                    If i <= aaTable.Rows.Count Then
                        Dim aaRow As DataRow = aaView(0).Row
                        aaRow.BeginEdit()
                        ' Once EndEdit commits the change, the row leaves the filtered view, so
                        ' the next aaView(0) is a different scheme.
                        aaRow.Item("FIsExecuted") = True
                        aaRow.EndEdit()
                        ' Val turns FSynchroType into a number here, while the loop below passes
                        ' the text; under Option Strict Off both are converted at the call.
                        Dim aaSynchroScheme As New SynchroScheme(
                                            aaRow.Item("FSchemeID").ToString,
                                            aaRow.Item("FSchemeName").ToString,
                                            aaRow.Item("FTableNames").ToString,
                                            Val(aaRow.Item("FSynchroType").ToString))
                        aaSynchroSchemes.Add(aaSynchroScheme)
                        aaSynchroScheme.Start()
                        Thread.Sleep(aaThreadTime)
                    End If
                Next
                '2023.02.06 后n方案，并行运行
                Do While (aaView.Count > 0 Or aaSynchroSchemes.Count > 0) And Not IsEnd
                    ' At most one new scheme starts per pass, and only while fewer than
                    ' ThreadsCount are running; the running count drops when SynchroSchemes
                    ' removes a scheme on its complete or error event. With 2 threads and 2
                    ' running, a pass only sleeps.
                    If aaSynchroSchemes.Count < ThreadsCount Then
                        If aaView.Count > 0 Then
                            Dim aaRowView As DataRowView = aaView(0)
                            aaRowView.BeginEdit()
                            aaRowView.Item("FIsExecuted") = True
                            aaRowView.EndEdit()
                            Dim aaSynchroScheme As New SynchroScheme(
                                                aaRowView.Item("FSchemeID").ToString,
                                                aaRowView.Item("FSchemeName").ToString,
                                                aaRowView.Item("FTableNames").ToString,
                                                aaRowView.Item("FSynchroType").ToString)
                            aaSynchroSchemes.Add(aaSynchroScheme)
                            aaSynchroScheme.Start()
                        End If
                    End If
                    ' Forces a collection on every pass of the loop.
                    GC.Collect() '强制回收资源
                    Thread.Sleep(aaThreadTime)
                Loop
                ' The normal exit time is given in minutes to one decimal, e.g. 90000 ms gives
                ' 1.5.
                Dim EndMessage As String = String.Format(
                    "正常退出同步项目：[{0}]，用时{1}分钟",
                    ProjectName,
                    Math.Round(stopWatch.ElapsedMilliseconds / 60000, 1))
                WriteLog(EndMessage, 2)
                Logout()
            End If
        Catch ex As Exception
            ' After a successful login, errors are logged at level 1, the exit time is reported in
            ' seconds to three decimals and the session is logged out without rethrowing; before
            ' login, the error goes back to the scheduler unchanged.
            If IsLogin Then
                WriteLog(ex.Message, 1)
                Dim EndMessage As String = String.Format(
                                "异常退出同步项目：[{0}]，用时{1}秒",
                                ProjectName,
                                Math.Round(stopWatch.ElapsedMilliseconds / 1000, 3))
                WriteLog(EndMessage, 2)
                Logout()
            Else
                Throw
            End If
        Finally
            stopWatch.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether the Catch block in Run logs the error and logs out, or rethrows it.
    ''' </summary>
    Private IsLogin As Boolean
    ''' <summary>
    ''' Login clamps this value to the range 1 to 9.
    ''' </summary>
    Private ThreadsCount As Integer '并行执行的线程（方案）数

    ''' <summary>
    ''' Login creates the certificate client with a cookie container, so later calls on the same
    ''' client (schemes, excluded tables, logout) reuse the login session. A return code of 1 means
    ''' the message holds a dataset with the T_User and T_Project tables; any other code throws with
    ''' the server's message.
    ''' </summary>
    Function Login() As Boolean '登陆同步项目
        Try
            Dim stopWatch As New Stopwatch
            stopWatch.Start()

            Certificater = New Fenvitec.Cloud.DataBrige.K3Cloud.DataBridgeCertificater.DataBridgeCertificater()
            Certificater.Url = String.Format("http://{0}/DCS/WebAPI/DataBridge/DataBridgeCertificater.asmx", CertificateServer)
            Certificater.CookieContainer = New System.Net.CookieContainer()
            ' 20 minutes, i.e. 1,200,000 ms.
            Certificater.Timeout = 20 * 60 * 1000

            Dim ResultString As String
            ResultString = Certificater.Login(UserName, Password, ProjectCode)
            Dim ReturnValue As Integer
            Dim ReturnMessage As String = ""
            ReturnValue = GetReturn(ResultString, ReturnMessage)
            If ReturnValue = 1 Then
                Dim aaDataSet As DataSet
                aaDataSet = XmlDataset.ToDataSet(ReturnMessage)
                Dim aaDataRow As DataRow
                ' Only the first row of each table is read.
                aaDataRow = aaDataSet.Tables("T_User").Rows(0)
                UserID = aaDataRow.Item("FUserID").ToString.Trim
                OrganizationID = aaDataRow.Item("FOrganizationID").ToString.Trim
                aaDataRow = aaDataSet.Tables("T_Project").Rows(0)
                ProjectID = aaDataRow.Item("FProjectID").ToString
                ProjectName = aaDataRow.Item("FProjectName").ToString
                SoftWareID = aaDataRow.Item("FSoftWareID").ToString
                DataSystemID = aaDataRow.Item("FDataSystemID").ToString
                ConnectionStringTo = aaDataRow.Item("FConnectionStringTo").ToString
                ThreadsCount = Val(aaDataRow.Item("FSynchroThreads").ToString)
                LogLevel = Val(aaDataRow.Item("FLogLevel").ToString)
                ' Missing or zero values become 1, and anything above 9 becomes 9, e.g. 12 gives
                ' 9.
                If ThreadsCount < 1 Then
                    ThreadsCount = 1
                ElseIf ThreadsCount > 9 Then
                    ThreadsCount = 9
                End If
                ' The setting is in units of 10000 cells, e.g. 5 gives 50000; a result below 1000,
                ' including 0, is raised to 1000.
                ReadDataCells = Val(aaDataRow.Item("FReadDataCells").ToString) * 10000
                If ReadDataCells < 1000 Then ReadDataCells = 1000
                ' The setting is in megabytes less 1 KB, e.g. 4 gives 4193280 bytes; 0 or 1 gives
                ' less than 1 MB and is raised to 1048576.
                SendDataSize = 1024 * 1024 * Val(aaDataRow.Item("FSendDataSize").ToString) - 1024
                If SendDataSize < 1024 * 1024 Then SendDataSize = 1024 * 1024
                ' Any nonzero value turns these flags on.
                IsSynchroBinary = (Val(aaDataRow.Item("FIsSynchroBinary").ToString) <> 0)
                IsSynchroIndexes = (Val(aaDataRow.Item("FIsSynchroIndexes").ToString) <> 0)
                ErrorSendMail = (Val(aaDataRow.Item("FErrorSendMail").ToString) <> 0)
                Email = aaDataRow.Item("FEmail").ToString
                ' Error mail stays off unless the address contains "@".
                If InStr(Email, "@") < 1 Then ErrorSendMail = False

                ' The sync client has its own cookie container and a 60-minute timeout (3,600,000
                ' ms).
                Synchronizer = New Fenvitec.Cloud.DataBrige.K3Cloud.DataBridgeSynchronizer.DataBridgeSynchronizer
                Synchronizer.Url = String.Format("http://{0}/DCS/WebAPI/DataBridge/DataBridgeSynchronizer.asmx", SynchroServer)
                Synchronizer.CookieContainer = New System.Net.CookieContainer()
                Synchronizer.Timeout = 60 * 60 * 1000

                '2021-06-25 删除日志
                ResultString = Certificater.GetDeleteLogParams()
                ' Log cleanup uses keys '300' and '301', which default to 1 and 7 when a key is
                ' absent; if the parameter call fails, cleanup is skipped without an error.
                If GetReturn(ResultString, ReturnMessage) = 1 Then
                    aaDataSet = XmlDataset.ToDataSet(ReturnMessage)
                    Dim L300 As Integer = 1
                    Dim L301 As Integer = 7
                    Dim aaView As New DataView(aaDataSet.Tables(0))
                    aaView.RowFilter = "FKeyName='300'"
                    If aaView.Count > 0 Then L300 = Val(aaView(0).Item("FKeyValue").ToString)
                    aaView.RowFilter = "FKeyName='301'"
                    If aaView.Count > 0 Then L301 = Val(aaView(0).Item("FKeyValue").ToString)

                    Synchronizer.DeleteLog(ProjectID, ConnectionStringTo, L300, L301)
                End If

                ' The login log entry records the visitor IP the server reports.
                Dim visitor_ip As String = Certificater.GetVisitorIP
                WriteLog(String.Format("[{1}]登录同步项目[{0}]成功", ProjectName, visitor_ip), 2)
                Dim LogMessage As String = String.Format(
                    "登录同步项目：[{0}]，用时{1}秒",
                    ProjectName,
                    Math.Round((stopWatch.ElapsedMilliseconds) / 1000, 3))
                stopWatch.Stop()
                WriteLog(LogMessage, 3)

                Return True
            Else
                stopWatch.Stop()
                Throw New Exception(ReturnMessage)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns True for any nonzero return code; Run does not use the result.
    ''' </summary>
    Function Logout() As Boolean '登出同步服务器
        Try
            Dim ResultString As String
            ResultString = Certificater.Logout
            Dim ReturnValue As Integer
            Dim ReturnMessage As String = ""
            ReturnValue = GetReturn(ResultString, ReturnMessage)
            Return (ReturnValue <> 0)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Loads the project's schemes and adds an FIsExecuted flag, which Run filters and sets to hand
    ''' out each scheme once; a failed call throws with the server's message.
    ''' </summary>
    Public Function GetSynchroSchemes() As DataSet
        Try
            Dim stopWatch As New Stopwatch
            stopWatch.Start()

            Dim ResultString As String
            ResultString = Certificater.GetSynchroSchemes(ProjectID)
            Dim ReturnValue As Integer
            Dim ReturnMessage As String = ""
            ReturnValue = GetReturn(ResultString, ReturnMessage)
            If ReturnValue = 1 Then
                Dim aaDataSet As DataSet
                aaDataSet = XmlDataset.ToDataSet(ReturnMessage)
                ' A new column starts as DBNull, which the filter "FIsExecuted=False" would not
                ' match, so every row is set to False here.
                aaDataSet.Tables(0).Columns.Add("FIsExecuted", GetType(Boolean))
                For Each aaRow As DataRow In aaDataSet.Tables(0).Rows
                    aaRow.Item("FIsExecuted") = False
                Next
                ' Accepting the changes leaves the rows Unchanged before Run starts editing them.
                aaDataSet.AcceptChanges()
                WriteLog(
                    String.Format("同步项目[{0}]下共有[{1}]个同步方案",
                    ProjectName,
                    aaDataSet.Tables(0).Rows.Count), 2)

                Dim LogMessage As String = String.Format(
                    "获取同步项目：[{0}]的同步方案集，用时{1}秒",
                    ProjectName,
                    Math.Round((stopWatch.ElapsedMilliseconds) / 1000, 3))
                stopWatch.Stop()
                WriteLog(LogMessage, 3)

                Return aaDataSet
            Else
                Throw New Exception(ReturnMessage)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds a list of AND conditions on t.name, one per line, for each excluded table; no rows
    ''' give an empty string.
    ''' </summary>
    Function GetExcludeTablesSql() As String
        Try
            Dim stopWatch As New Stopwatch
            stopWatch.Start()

            Dim ResultString As String
            ResultString = Certificater.GetExcludeTables(SoftWareID, ProjectID)
            Dim ReturnValue As Integer
            Dim ReturnMessage As String = ""
            ReturnValue = GetReturn(ResultString, ReturnMessage)
            If ReturnValue = 1 Then
                Dim aaDataSet As DataSet
                aaDataSet = XmlDataset.ToDataSet(ReturnMessage)
                Dim aaTableName As String
                Dim aaBuilder As New StringBuilder
                For Each aaRow As DataRow In aaDataSet.Tables(0).Rows
                    ' Single quotes are doubled so each name stays one SQL string literal.
                    aaTableName = aaRow.Item("FTableNames").ToString.Replace("'", "''")
                    ' A name containing % becomes a NOT LIKE pattern with "_" written as "[_]", so
                    ' "T_BD%" gives "And t.name Not Like 'T[_]BD%'", while "T_ABC" gives "And
                    ' t.name <> 'T_ABC'".
                    If InStr(aaTableName, "%") <> 0 Then
                        aaTableName = aaTableName.Replace("_", "[_]")
                        aaBuilder.AppendFormat("And t.name Not Like '{0}'", aaTableName).AppendLine()
                    Else
                        aaBuilder.AppendFormat("And t.name <> '{0}'", aaTableName).AppendLine()
                    End If
                Next
                Dim LogMessage As String = String.Format(
                    "获取同步项目：[{0}]的排除表集合，用时{1}秒",
                    ProjectName,
                    Math.Round((stopWatch.ElapsedMilliseconds) / 1000, 3))
                stopWatch.Stop()
                WriteLog(LogMessage, 3)

                Return aaBuilder.ToString
            Else
                stopWatch.Stop()
                Throw New Exception(ReturnMessage)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' These shared wrappers run through Kingdee's DBUtils with the Context that Run assigned, so
    ''' they depend on Run having set it first.
    ''' </summary>
    Public Shared Function ExecuteDataSet(ByVal sql As String) As DataSet
        Try
            Return Kingdee.BOS.App.Data.DBUtils.ExecuteDataSet(Context, sql)
        Catch ex As Exception
            Throw
        End Try

    End Function

    Public Shared Function ExecuteDataSet(Sqls As List(Of String), Tables As String()) As DataSet
        Try
            Return Kingdee.BOS.App.Data.DBUtils.ExecuteDataSet(Context, Sqls, Tables)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Shared Sub Execute(ByVal sql As String)
        Try
            Kingdee.BOS.App.Data.DBUtils.Execute(Context, sql)
        Catch ex As Exception
            Throw
        End Try
    End Sub

End Class

''' <summary>
''' Holds the running schemes keyed by SchemeID; Add subscribes to each scheme's complete and error
''' events, and both handlers remove the scheme, which lowers the Count that Run throttles on.
''' </summary>
Public Class SynchroSchemes
    Public Sub New()
        MyBase.New()
    End Sub

    Private Sub Add_Handler(ByRef aaSynchroScheme As SynchroScheme)
        AddHandler aaSynchroScheme.ThreadComplete, AddressOf Me_ThreadComplete
        AddHandler aaSynchroScheme.ThreadRunError, AddressOf Me_ThreadRunError
    End Sub

    ''' <summary>
    ''' The sender arrives as Object, so under Option Strict Off the Remove overload is chosen at
    ''' run time from the sender's actual type.
    ''' </summary>
    Private Sub Me_ThreadComplete(ByVal sender As Object, ByVal e As Fenvitec.Cloud.DataBrige.K3Cloud.ThreadEventArgs)
        Try
            Remove(sender)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub Me_ThreadRunError(ByVal sender As Object, ByVal e As Fenvitec.Cloud.DataBrige.K3Cloud.ThreadEventArgs)
        Try
            ' A failed scheme is logged at level 1 and removed, which frees its slot; the run goes
            ' on with the remaining schemes.
            WriteLog(e.Exception.Message, 1)
            Remove(sender)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' A Visual Basic Collection, so numeric indexes start at 1 and keys must be unique.
    ''' </summary>
    Private Schemes As New Collection

    ''' <summary>
    ''' Out-of-range indexes return Nothing instead of throwing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As SynchroScheme
        Get
            Try
                Return CType(Schemes.Item(Index), SynchroScheme)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the key is not present.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Guid As String) As SynchroScheme
        Get
            Try
                If Schemes.Contains(Guid) Then
                    Return CType(Schemes.Item(Guid), SynchroScheme)
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Public Sub Add(ByVal aSynchroScheme As SynchroScheme)
        Try
            Add_Handler(aSynchroScheme)
            ' Keyed by SchemeID, so adding an ID that is already present makes Collection.Add
            ' throw, and the error is rethrown.
            Schemes.Add(aSynchroScheme, aSynchroScheme.SchemeID)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        Try
            ' The index starts at 1; an invalid index throws.
            Schemes.Remove(Index)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub Remove(ByVal Guid As String)
        Try
            Schemes.Remove(Guid)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub Remove(ByVal aSynchroScheme As SynchroScheme)
        Try
            ' Throws if no scheme with that SchemeID is stored.
            Schemes.Remove(aSynchroScheme.SchemeID)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub Clear()
        Try
            ' Replaces the store with an empty collection instead of removing items one by one.
            Schemes = New Collection
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            ' Run's parallel loop reads this value on every pass to decide whether to start
            ' another scheme.
            Count = Schemes.Count
        End Get
    End Property
End Class

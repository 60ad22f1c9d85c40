' Holds process-wide state: the remote Certificater and Synchronizer clients, login, project and
' connection settings, and the IsEnd stop flag that the scheme loops read. WriteLog filters
' messages by LogLevel and also mails those at level 1 or below. CheckProjectStatus sets IsEnd and
' throws when the remote check returns status 0.
Imports Fenvitec.Cloud.DataBrige.K3Cloud.DataBridgeCertificater
Imports Fenvitec.Cloud.DataBrige.K3Cloud.DataBridgeSynchronizer
Module mdlPublic
    Public Certificater As DataBridgeCertificater.DataBridgeCertificater
    Public Synchronizer As DataBridgeSynchronizer.DataBridgeSynchronizer
    Public CertificateServer As String
    Public SynchroServer As String
    Public UserID As String
    Public UserName As String
    Public Password As String
    Public OrganizationID As String
    Public SoftWareID As String
    Public DataSystemID As String
    Public ConnectionStringTo As String
    Public ReadDataCells As Integer
    Public SendDataSize As Integer

    Public ProjectID As String
    Public ProjectCode As String
    Public ProjectName As String

    Public IsSynchroBinary As Boolean
    Public IsSynchroIndexes As Boolean

    Public ErrorSendMail As Boolean
    Public Email As String

    Public Context As Kingdee.BOS.Context

    Public ExcludedTablesSql As String

    Public IsEnd As Boolean = False
    Public LogLevel As Integer = 2

    '写日志
    Public Sub WriteLog(ByVal Info As String, ByVal Level As Integer)
        Try
            ' With the default threshold of 2, level 3 messages are dropped, while levels 1 and
            ' below are both logged and mailed; any failure is swallowed so that logging does not
            ' interrupt a sync.
            If Level <= LogLevel Then
                Certificater.WriteLog(UserName, ProjectCode, ProjectName, Level, Info)
            End If
            If Level <= 1 Then
                SendEmail(Info)
            End If

        Catch ex As Exception

        End Try
    End Sub
    Public Sub SendEmail(ByVal Info As String)
        Try
            If ErrorSendMail Then
                Dim sbInfo As New System.Text.StringBuilder
                sbInfo.AppendFormat("登录用户：{0}           ", UserName).AppendLine().AppendLine()
                sbInfo.AppendFormat("项目编号：{0}           ", ProjectCode).AppendLine()
                sbInfo.AppendFormat("项目名称：{0}           ", ProjectName).AppendLine()
                sbInfo.AppendLine("错误信息：")
                sbInfo.AppendLine(Info)
                Certificater.SendEMail(Email, sbInfo.ToString())
            End If
        Catch ex As Exception
            ' A mail failure falls back to a level 2 log entry, which does not call SendEmail
            ' again, so the two methods cannot loop.
            WriteLog(Info, 2)
        End Try

    End Sub
    Public Sub CheckProjectStatus()
        Try
            Dim ret As String = Certificater.CheckProjectStatus(ProjectID)

            Dim info As String = ""
            If GetReturn(ret, info) = 0 Then
                ' The shared flag is set before throwing, so every scheme loop that reads it stops
                ' before its next table.
                IsEnd = True
                Throw New Exception(info)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
End Module

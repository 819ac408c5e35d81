Option Strict On
Option Explicit On

Imports System.Environment
Imports System.IO
Imports System.Text

''' <summary>
''' Optional trace log. Lines go to calsync.log in the user temp folder, but only while
''' CALSYNC_TRACE is exactly "1".
''' </summary>
Module modFileLog

    ''' <summary>
    ''' name of environment variable defining trace behavior
    ''' values: set to 1 by default on post build action, set to 0 by user if log is not needed
    ''' </summary>
    ''' <remarks></remarks>
    Private Const CALSYNC_TRACE As String = "CALSYNC_TRACE"

    ''' <summary>
    ''' name of currently written to log file
    ''' </summary>
    ''' <remarks></remarks>
    Private Const CURRENT_LOG_FILE_NAME As String = "calsync.log"
    ''' <summary>
    ''' name of saved log file
    ''' </summary>
    ''' <remarks></remarks>
    Private Const SAVED_LOG_FILE_NAME As String = "calsync-saved.log"

    ''' <summary>
    ''' maximum length of CURRENT_LOG_FILE_NAME
    ''' </summary>
    ''' <remarks></remarks>
    Private Const MAX_LENGTH As Long = 512000

    ''' <summary>
    ''' Once set, this flag holds for the life of the process. Setting the variable to "1" later
    ''' does not turn logging on.
    ''' </summary>
    Dim nolog As Boolean = False

    Public Sub FLog(strMsg As String)
        Dim infoOld As FileInfo = Nothing
        Dim streamOld As FileStream = Nothing
        Dim streamLogWriter As StreamWriter = Nothing
        Dim envv As String

        If nolog Then          ' log once decided not needed => do not check again
            Exit Sub
        End If

        ' check if this is active
        envv = Environment.GetEnvironmentVariable(CALSYNC_TRACE)

        ' Or evaluates both sides. The string comparison treats Nothing as an empty string, so an
        ' unset variable raises no exception.
        If envv Is Nothing _
          Or envv <> "1" Then
            nolog = True
            Exit Sub
        End If
        nolog = False           ' not yet decided nolog

        infoOld = New FileInfo(Path.Combine(Path.GetTempPath(), CURRENT_LOG_FILE_NAME))
        Try
            If infoOld.Exists Then
                ' Rollover: past 512000 bytes the log is copied over calsync-saved.log and then
                ' truncated. At most two logs of about 500 KB each remain.
                If infoOld.Length > MAX_LENGTH Then
                    Try
                        ' If the copy fails, the log is still truncated, so the lines it held are
                        ' lost.
                        infoOld.CopyTo(Path.Combine(Path.GetTempPath, SAVED_LOG_FILE_NAME), True)
                    Catch
                        ' ignore FlogFile not accessible here
                    End Try
                    streamOld = New FileStream(infoOld.FullName, FileMode.Create)
                Else
                    streamOld = New FileStream(infoOld.FullName, FileMode.Append)
                End If
            Else
                streamOld = New FileStream(infoOld.FullName, FileMode.Create)
            End If
            Try
                streamLogWriter = New StreamWriter(streamOld, Encoding:=Encoding.UTF8)
                Try
                    ' Write failures are swallowed, but a failure to open the file above
                    ' propagates to the caller.
                    streamLogWriter.WriteLine(Now.ToString("yyyy-MM-dd HH:mm:ss ") + strMsg)
                Catch
                End Try
            Finally
                ' Disposing the writer also closes streamOld, so the outer Dispose then has
                ' nothing left to do.
                If Not IsNothing(streamLogWriter) Then
                    Try
                        streamLogWriter.Flush()
                    Catch
                    End Try
                    Try
                        streamLogWriter.Dispose()
                    Catch
                    End Try
                    streamLogWriter = Nothing
                End If
            End Try
        Finally
            If Not IsNothing(streamOld) Then
                Try
                    streamOld.Dispose()
                Catch
                End Try
                streamOld = Nothing
            End If
        End Try
    End Sub

End Module

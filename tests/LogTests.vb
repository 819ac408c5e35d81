Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Imports CalBase
Imports Xunit

' The trace log, the registry and the keyboard table are shared by the whole process.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class LogTests
    ''' <summary>
    ''' The trace log is the file calsync.log in the temp folder, and the tests read it back to
    ''' check what the library traced.
    ''' </summary>
    Private ReadOnly strLog As String = Path.Combine(Path.GetTempPath(), "calsync.log")

    <Fact>
    Public Sub GetEncodingTracesEnteringAndLeaving()
        Dim strFile As String = Path.GetTempFileName()
        ' Deleting the log first means the file holds only the lines this call writes.
        File.Delete(strLog)
        Tools.GetEncoding(strFile)
        Dim strText As String = File.ReadAllText(strLog)
        Assert.Contains("Tools.GetEncoding: entering", strText)
        Assert.Contains("Tools.GetEncoding: leaving", strText)
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub LockedFileGivesDefaultAndLogsTheError()
        Dim strFile As String = Path.GetTempFileName()
        File.Delete(strLog)
        ' FileShare.None keeps GetEncoding from opening the file, so it falls back to
        ' Encoding.Default and reports the exception.
        Using New FileStream(strFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Assert.Equal(Encoding.Default, Tools.GetEncoding(strFile))
        End Using
        ' The prefix comes from sapError passing the message through utils.Log as
        ' "Tools.GetEncoding: error: ...".
        Assert.Contains("Tools.GetEncoding: error: ", File.ReadAllText(strLog))
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub LogRollsOverPastMaxLength()
        Dim strSaved As String = Path.Combine(Path.GetTempPath(), "calsync-saved.log")
        ' Each "x" is one byte in the default UTF-8, so the log starts at 512001 bytes.
        File.WriteAllText(strLog, New String("x"c, 512001))
        utils.Log("after rollover", "LogTests", "Roll")
        ' On rollover the whole old log is kept as calsync-saved.log.
        Assert.Equal(512001, New FileInfo(strSaved).Length)
        Assert.Contains("LogTests.Roll: after rollover", File.ReadAllText(strLog))
        ' The new log starts over and holds only the one new line.
        Assert.True(New FileInfo(strLog).Length < 100)
    End Sub
End Class

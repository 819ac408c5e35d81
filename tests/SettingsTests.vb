Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Imports CalBase
Imports Microsoft.Win32
Imports Xunit

Public Class SettingsTests
    ''' <summary>
    ''' The GUID suffix gives each test its own application key, so runs do not see each other's
    ''' settings.
    ''' </summary>
    Private ReadOnly strApp As String = "CalBaseTest" & Guid.NewGuid().ToString("N")

    <Fact>
    Public Sub SettingIsSavedInFreshAppAndMissingValueGetsDefault()
        modRegistry.SaveSAPSetting(strApp, REG_INISECTION, REG_USER, "anna")
        Assert.Equal("anna", modRegistry.GetSAPSetting(strApp, REG_INISECTION, REG_USER))
        ' A value that was never saved comes back as the default "False" rather than as an empty
        ' string.
        Assert.Equal("False", modRegistry.GetSAPSetting(strApp, REG_INISECTION, REG_ONLINERECURR))
        ' Settings are kept under HKEY_CURRENT_USER at HKEY_SAP followed by the application name,
        ' so this removes everything the test wrote.
        Registry.CurrentUser.DeleteSubKeyTree(HKEY_SAP & strApp)
    End Sub

    <Fact>
    Public Sub AppPathIsSetAndReadBack()
        Dim strExe As String = strApp & ".exe"
        ' App paths live under HKEY_LOCAL_MACHINE, so this needs write access there.
        Assert.True(modRegistry.SetAppPath(strExe, "/opt/calsync"))
        Assert.Equal("/opt/calsync", modRegistry.GetAppPathPath(strExe))
        Registry.LocalMachine.DeleteSubKeyTree(APP_PATH & "\" & strExe)
        ' Once the key is gone, GetAppPathPath gives "" instead of failing.
        Assert.Equal("", modRegistry.GetAppPathPath(strExe))
    End Sub

    <Fact>
    Public Sub EncodingHeaderIsWrittenDetectedAndSkipped()
        Dim strFile As String = Path.GetTempFileName()
        ' The writer puts no byte order mark in the file, so GetEncoding can only find UTF-8
        ' through the header that WriteUTF8EncodingText writes.
        Using objWriter As New StreamWriter(strFile, False, New UTF8Encoding(False))
            Tools.WriteUTF8EncodingText(objWriter)
            objWriter.WriteLine("<appointment/>")
        End Using
        Assert.Equal(Encoding.UTF8.WebName, Tools.GetEncoding(strFile).WebName)
        Using objReader As New StreamReader(strFile, Encoding.UTF8)
            ' IgnoreUTF8EncodingText consumes exactly the header, so the next read returns the
            ' first data line.
            Tools.IgnoreUTF8EncodingText(objReader)
            Assert.Equal("<appointment/>", objReader.ReadLine())
        End Using
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub DeclaredEncodingIsReadWhileOthersReadAndMissingFileGivesDefault()
        Dim strFile As String = Path.GetTempFileName()
        ' A declaration encoding="windows-1252" on the first line must map to code page 1252.
        File.WriteAllText(strFile, "encoding=""windows-1252""" & vbCrLf & "<x/>")
        ' Another reader holds the file with FileShare.Read, so GetEncoding must open it for
        ' reading only and share it.
        Using New FileStream(strFile, FileMode.Open, FileAccess.Read, FileShare.Read)
            Assert.Equal(1252, Tools.GetEncoding(strFile).CodePage)
        End Using
        File.Delete(strFile)
        ' A file that does not exist gives Encoding.Default, the same fallback as a locked file.
        Assert.Equal(Encoding.Default, Tools.GetEncoding(strFile))
    End Sub
End Class

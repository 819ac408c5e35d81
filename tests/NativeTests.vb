Option Strict On
Option Explicit On

Imports System.IO
Imports CalBase
Imports Xunit

Public Class NativeTests
    Private Declare Function GetKeyState Lib "user32" (ByVal vk As Integer) As Short

    <Fact>
    Public Sub EnvVarIsSetAndRead()
        ' SetEnvVar reports success as True, and the variable must also be visible through
        ' Environment, not only through GetEnvVar.
        Assert.True(Tools.SetEnvVar("CALBASE_TEST", "C:\T"))
        Assert.Equal("C:\T", Tools.GetEnvVar("CALBASE_TEST"))
        Assert.Equal("C:\T", Environment.GetEnvironmentVariable("CALBASE_TEST"))
        ' An empty name reads back as "" and cannot be set, so SetEnvVar returns False.
        Assert.Equal("", Tools.GetEnvVar(""))
        Assert.False(Tools.SetEnvVar("", "x"))
        ' A 300-character value must round-trip whole, so neither call may cut it short.
        Dim strLong As String = New String("p"c, 300)
        Assert.True(Tools.SetEnvVar("CALBASE_TEST", strLong))
        Assert.Equal(strLong, Tools.GetEnvVar("CALBASE_TEST"))
    End Sub

    <Fact>
    Public Sub TmpFileNamesAreNewEmptyFiles()
        ' A fresh folder with a GUID name holds nothing else, so the two new names can only differ
        ' because of makeTmpFileName itself.
        Dim strDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim strFirst As String = Tools.makeTmpFileName("CALB", strDir)
        Dim strSecond As String = Tools.makeTmpFileName("CALB", strDir)
        Assert.NotEqual(strFirst, strSecond)
        Assert.Equal(strDir, Path.GetDirectoryName(strFirst))
        ' Only the first three letters of the prefix are checked.
        Assert.StartsWith("CAL", Path.GetFileName(strFirst))
        ' Each call creates the file, empty, as well as naming it.
        Assert.Equal(0, New FileInfo(strFirst).Length)
        Directory.Delete(strDir, True)
        ' The folder argument is passed by reference. An empty one is filled in with the system
        ' temp path, and the file is made there.
        Dim strEmpty As String = ""
        Dim strTemp As String = Tools.makeTmpFileName("SAP", strEmpty)
        Assert.Equal(Path.GetTempPath(), strEmpty)
        Assert.True(File.Exists(strTemp))
        File.Delete(strTemp)
    End Sub

    <Fact>
    Public Sub WinVersionIsNT()
        Dim strVer As String = ""
        ' getWinVersion returns 2 and writes a text such as "Windows NT 10.0" into strVer.
        Assert.Equal(2, Tools.getWinVersion(strVer))
        Assert.Matches("^Windows NT \d+\.\d+$", strVer)
    End Sub

    <Fact>
    Public Sub ShiftIsPressedAndReleasedOnlyWhenItWasUp()
        Tools.shiftDown()
        ' 16 is the Shift virtual key, and bit 128 of GetKeyState is set while the key is down.
        Assert.Equal(128, GetKeyState(16) And 128)
        Tools.shiftRelease()
        Assert.Equal(0, GetKeyState(16) And 128)
        ' The second shiftDown finds Shift already down and presses nothing, so the one release
        ' leaves it down.
        Tools.shiftDown()
        Tools.shiftDown()
        Tools.shiftRelease()
        Assert.Equal(128, GetKeyState(16) And 128)
    End Sub
End Class

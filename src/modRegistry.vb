Option Strict On
Option Explicit On 


Imports Microsoft.Win32

''' <summary>
''' Per-user settings are read and written below HKCU\HKEY_SAP\&lt;AppName&gt;\&lt;section&gt;.
''' Executable paths are kept below HKLM App Paths.
''' </summary>
Public Module modRegistry
    Public Const HKEY_SAP As String = "Software\SAP\"

    Public Const APP_PATH As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths"

    Private Const MODULE_NAME As String = "modRegistry"

    Public Function GetSAPSetting(AppName As String, section As String, ValueName As String) As String

        Dim objRegKey As RegistryKey
        Dim Result As String

        ' The key is opened read-only.
        objRegKey = Registry.CurrentUser.OpenSubKey(HKEY_SAP & AppName & "\" & section, False)
        Result = Nothing
        If objRegKey IsNot Nothing Then
            Result = CStr(objRegKey.GetValue(ValueName))
            objRegKey.Close()
        End If
        If Result Is Nothing Then
            ' Defaults apply when the section key or the value is missing. They depend on
            ' ValueName, not section: "False" for the online recurrence and simulation names, ""
            ' for all others.
            Select Case ValueName
                Case REG_ONLINERECURR
                    Return "False"
                Case REG_HISTORY
                    Return ""
                Case REG_FILE
                    Return ""
                Case REG_PROFILE
                    Return ""
                Case REG_USER
                    Return ""
                Case REG_SIMULATION
                    Return "False"
                Case Else
                    Return ""
            End Select
        End If
        Return Result
    End Function


    Public Sub SaveSAPSetting(AppName As String, section As String, ValueName As String, ValueData As String)

        Dim objRegKey As RegistryKey

        ' The section key is opened for writing, and created when it is missing.
        objRegKey = Registry.CurrentUser.CreateSubKey(HKEY_SAP & AppName & "\" & section)

        objRegKey.SetValue(ValueName, ValueData)
        objRegKey.Close()
        Return
    End Sub

    ''' <summary>
    ''' gets the path attribute from the App Paths key of the system registry
    ''' </summary>
    ''' <param name="pstrExe">name of the executable</param>
    ''' <returns>the Path</returns>
    ''' <remarks></remarks>
    Public Function GetAppPathPath(ByRef pstrExe As String) As String
        Dim lobjRegKey As RegistryKey

        GetAppPathPath = ""

        ' Returns "" when the executable has no App Paths entry.
        lobjRegKey = Registry.LocalMachine.OpenSubKey(APP_PATH & "\" & pstrExe, False)
        If lobjRegKey Is Nothing Then
            GetAppPathPath = ""
        Else
            Try
                GetAppPathPath = CStr(lobjRegKey.GetValue("Path"))
            Catch ex As Exception
                ' The error is reported and the function still returns "".
                ErrorHandler.sapError(ex, MODULE_NAME, "GetAppPath")
            End Try
            lobjRegKey.Close()
        End If

    End Function


    ''' <summary>
    ''' sets the path attribute in the App Paths key of the system registry,
    ''' creating the key for the executable if it does not exist
    ''' </summary>
    ''' <param name="pstrExe">name of the executable</param>
    ''' <param name="pstrPath">value of path to be set</param>
    ''' <returns>true if the path was set</returns>
    ''' <remarks></remarks>
    Public Function SetAppPath(ByRef pstrExe As String, pstrPath As String) As Boolean
        Dim lobjRegKey As RegistryKey

        SetAppPath = True
        Try
            ' Any exception, such as missing write access to HKEY_LOCAL_MACHINE, ends in the Catch
            ' and returns False.
            lobjRegKey = Registry.LocalMachine.OpenSubKey(APP_PATH & "\" & pstrExe, True)
            If lobjRegKey Is Nothing Then
                ' The key returned by CreateSubKey is closed, and the new key is opened again
                ' with write access.
                Registry.LocalMachine.CreateSubKey(APP_PATH & "\" & pstrExe).Close()
                lobjRegKey = Registry.LocalMachine.OpenSubKey(APP_PATH & "\" & pstrExe, True)
            End If
            lobjRegKey.SetValue("Path", pstrPath)
            lobjRegKey.Close()
        Catch ex As Exception
            SetAppPath = False
            ErrorHandler.sapError(ex, MODULE_NAME, "SetAppPath")
        End Try
    End Function

End Module

Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text


''' <summary>
''' General helpers: environment variables, text encodings, temporary files, simulated Shift key and
''' error message boxes.
''' </summary>
Public Module Tools

    Const MODULE_NAME As String = "Tools"

    ''' <summary>
    ''' One 255-character buffer size serves both environment values and temporary file names.
    ''' </summary>
    Const TMP_FNAME_BUFSIZE As Integer = 255
    Const TMP_FNAME_PREFIX As String = "SAP"
    Private Const VER_PLATFORM_WIN32_NT As Integer = 2
    Private Const VER_PLATFORM_WIN32_WINDOWS As Integer = 1
    Private Const VK_SHIFT As Byte = 16

    ''' <summary>
    ''' The "A" entry points marshal strings in the ANSI code page. Characters outside that code
    ''' page cannot pass through these calls.
    ''' </summary>
    Private Declare Function GetVersionEx Lib "kernel32" _
          Alias "GetVersionExA" _
          (ByRef lpVersionInformation As OSVERSIONINFO) _
          As Integer

    ''' <summary>
    ''' With wUnique 0 the API also creates the empty file, so the caller owns deleting it.
    ''' </summary>
    Private Declare Function GetTempFileName Lib "kernel32" Alias "GetTempFileNameA" _
          (ByVal lpszPath As String, lpPrefixString As String,
 ByVal wUnique As Integer,
 ByVal lpTempFileName As String) As Integer

    Private Declare Function keybd_event Lib "user32" _
          (ByVal vk As Byte,
           ByVal sc As Byte, ByVal flags As Integer,
           ByVal extra As Integer) As Short

    Private Declare Function GetKeyState Lib "user32" _
          (ByVal vk As Integer) _
          As Short

    Public Declare Function GetEnvironmentVariable Lib "kernel32" _
          Alias "GetEnvironmentVariableA" (ByVal lpName As String,
 ByVal lpBuffer As String, ByVal nSize As Integer) As Integer

    Public Declare Function SetEnvironmentVariable Lib "kernel32" _
          Alias "SetEnvironmentVariableA" (ByVal lpName As String,
 ByVal lpValue As String) As Integer

    ''' <summary>
    ''' The field order and the 128-character CSD buffer must match the Win32 OSVERSIONINFO layout.
    ''' </summary>
    Public Structure OSVERSIONINFO
        Dim dwOSVersionInfoSize As Integer
        Dim dwMajorVersion As Integer
        Dim dwMinorVersion As Integer
        Dim dwBuildNumber As Integer
        Dim dwPlatformId As Integer
        <VBFixedString(128), System.Runtime.InteropServices.MarshalAs(
  System.Runtime.InteropServices.UnmanagedType.ByValArray,
  SizeConst:=128)>
        Dim szCSDVersion() As Char
    End Structure

    ''' <summary>
    ''' Records whether Shift was already down when shiftDown ran, so shiftRelease only releases a
    ''' press made by shiftDown. The two calls must be paired.
    ''' </summary>
    Private isshift As Boolean
    ' the user specified file name was already in use. He was asked, if it
    ' should be overwritten and he said no
    ' code to substitute
    Const ERR_VIEW_MODE As Short = 0

    ''' <summary>
    ''' showErr treats Err numbers from 500 upward as this module's own errors.
    ''' </summary>
    Const ERR_START_RANGE As Integer = 500

    Public Const Err_NoFormName As Integer = 500
    Public Const Err_NoOutlook As Integer = Err_NoFormName + 1
    Public Const Err_NoItemFound As Integer = Err_NoFormName + 2
    Public Const Err_TempFileOpenFailed As Integer = Err_NoFormName + 3


    Const CTL_LABEL As String = "Label"
    ' comment menu, toolbar, listview, tab strip, frame and button)
    Const CTL_MENU As String = "Menu"
    Const CTL_TOOLBAR As String = "Toolbar"
    Const CTL_LISTVIEW As String = "ListView"
    Const CTL_TABSTRIP As String = "TabStrip"
    Const CTL_FRAME As String = "Frame"
    Const CTL_BUTTON As String = "CommandButton"

    ''' <summary>
    ''' String inserted into an XML String as prefix before the encoding is defined
    ''' </summary>
    ''' <remarks></remarks>
    Const ENCODING_PREFIX As String = "encoding=" & Chr(34)

    ''' <summary>
    ''' String inserted into an XML String as suffix after the encoding is defined
    ''' </summary>
    ''' <remarks></remarks>
    Const ENCODING_SUFFIX As String = Chr(34)

    ''' <summary>
    ''' Text Resource Numbers
    ''' Error Message Display
    ''' </summary>
    ''' <remarks></remarks>
    Const Text_Err_Msg As Integer = 1103
    Const Text_Private_Err_Msg As Integer = Text_Err_Msg + 1

    ''' <summary>
    ''' The message texts, Messages.resx, embedded in this library.
    ''' </summary>
    Private ReadOnly MessageTexts As New Resources.ResourceManager("CalBase.Messages", GetType(Tools).Assembly)

    ' all following settings are used to get environment variables
    ' values are returned as strings


    ' methods to send key strokes within SAP ActiveX Control 
    ' unfortunately the Shift Down functions only work for User Releases >= 40 
    Public Function GetEnvVar(ByRef strName As String) As String
        Dim lstrValue As String
        Dim lintLen As Integer
        GetEnvVar = ""

        If Len(strName) = 0 Then Exit Function

        lstrValue = Space(TMP_FNAME_BUFSIZE)
        lintLen = GetEnvironmentVariable(strName, lstrValue, TMP_FNAME_BUFSIZE - 1)
        ' A longer value returns the size it needs, and is read again into a buffer of that size.
        If lintLen >= TMP_FNAME_BUFSIZE - 1 Then
            lstrValue = Space(lintLen)
            lintLen = GetEnvironmentVariable(strName, lstrValue, lintLen)
        End If
        ' A return of 0 (variable missing or empty) yields "". For example, a value "C:\T" returns
        ' 4 and Left keeps those 4 characters.
        If lintLen > 0 Then
            GetEnvVar = Left(lstrValue, lintLen)
        End If
    End Function

    Public Function SetEnvVar(ByRef strName As String, ByRef strValue As String) As Boolean
        SetEnvVar = False

        If Len(strName) = 0 Then Exit Function
        ' A nonzero return means success. Only the current process environment changes.
        SetEnvVar = SetEnvironmentVariable(strName, strValue) <> 0
    End Function

    ''' <summary>
    ''' Gets the encoding used if not UTF-8 or Default for the XML file provided.
    ''' Analyses the first line of the XML file. If available, line indicating encoding 
    ''' will be parsed to find a code page name, which is used to create the new 
    ''' System.Text.Encoding object and return it to the called.
    ''' </summary>
    ''' <param name="strFileName">Complete path to file to be accessed</param>
    ''' <returns>if code page is found, this encoding for the file, otherwise UTF-8
    ''' if the file does not exist the default encoding is returned </returns>
    ''' <remarks>This procedure parses a file, might be called a lot and therefor is
    ''' optimized for small code size. It should check for codepage only.</remarks>
    Public Function GetEncoding(strFileName As String) As Encoding
        Dim objStream As FileStream = Nothing
        Dim objStreamReader As StreamReader = Nothing
        Dim strEncoding As String
        Dim strStart As String
        Const PROCEDURE_NAME As String = "GetEncoding"
        ' initialize return by declaration
        GetEncoding = Encoding.Default

        Try
            utils.Log("entering", MODULE_NAME, PROCEDURE_NAME)
            ' A missing file returns Encoding.Default, the system ANSI code page, and not UTF-8.
            If File.Exists(strFileName) Then
                Try
                    ' The file is opened for reading only, so a read-only file or one that others
                    ' hold open for reading is read too. A file locked against reading goes to the
                    ' outer Catch and returns Encoding.Default.
                    objStream = New System.IO.FileStream(strFileName, FileMode.Open, FileAccess.Read)
                    Try

                        objStreamReader = New StreamReader(objStream, Encoding.ASCII)
                        ' only check first line, because it conatains encoding tag only
                        If objStreamReader.EndOfStream = False Then
                            strStart = Trim(objStreamReader.ReadLine)
                            ' <encoding="WINDOWS-1252">
                            If Len(strStart) > (Len(ENCODING_PREFIX) + Len(ENCODING_SUFFIX)) Then
                                ' Only a trimmed first line that is exactly encoding="..."
                                ' matches. A standard XML declaration line does not match and
                                ' yields Encoding.Default.
                                If Left(strStart, Len(ENCODING_PREFIX)) = ENCODING_PREFIX _
                              AndAlso Right(strStart, Len(ENCODING_SUFFIX)) = ENCODING_SUFFIX Then
                                    ' Example: encoding="windows-1252" has 23 characters. The
                                    ' prefix is 10 and the suffix 1, so Mid(…, 11, 12) gives
                                    ' windows-1252.
                                    strEncoding = Mid(strStart, Len(ENCODING_PREFIX) + 1,
                                    Len(strStart) - Len(ENCODING_PREFIX) - Len(ENCODING_SUFFIX))
                                    ' use new encoding for the remainder of the file
                                    ' IMPORTANT: encoding name is not available as static property in the .Net Framework
                                    Try
                                        ' An unknown name throws, is swallowed, and leaves
                                        ' Encoding.Default.
                                        GetEncoding = Encoding.GetEncoding(strEncoding)
                                    Catch
                                        ' if no appropriate code page is found, return Default encoding
                                    End Try
                                End If
                            End If
                        End If
                    Finally
                        ' Disposing the reader also closes objStream.
                        If Not IsNothing(objStreamReader) Then
                            Try
                                objStreamReader.Dispose()
                            Catch
                            End Try
                        End If
                    End Try
                Finally
                    If Not IsNothing(objStream) Then
                        Try
                            objStream.Dispose()
                        Catch
                        End Try
                    End If
                End Try
            End If
        Catch ex As Exception
            ErrorHandler.sapError(ex, MODULE_NAME, PROCEDURE_NAME)
        Finally
            utils.Log("leaving", MODULE_NAME, PROCEDURE_NAME)
        End Try
    End Function

    ''' <summary>
    ''' Read away the first line with the encoding = UTF-8 header
    ''' </summary>
    ''' <param name="objStreamReader"></param>
    ''' <remarks></remarks>
    Public Sub IgnoreUTF8EncodingText(objStreamReader As StreamReader)

        If IsNothing(objStreamReader) Then Exit Sub

        ' The first line is consumed whenever the reader decodes UTF-8, without checking its
        ' content. This matches the header written by WriteUTF8EncodingText.
        If objStreamReader.CurrentEncoding.WebName = Encoding.UTF8.WebName Then
            objStreamReader.ReadLine()
        End If
    End Sub

    ''' <summary>
    ''' Write encoding = UTF-8 header line to a XML stream
    ''' </summary>
    ''' <param name="objStreamWriter"></param>
    ''' <remarks></remarks>
    Public Sub WriteUTF8EncodingText(objStreamWriter As StreamWriter)
        If IsNothing(objStreamWriter) Then Return
        ' Writes encoding="utf-8", which GetEncoding parses back into UTF-8.
        objStreamWriter.WriteLine(ENCODING_PREFIX + Encoding.UTF8.WebName + ENCODING_SUFFIX)

    End Sub

    Public Sub shiftDown()
        On Error Resume Next

        ' Bit 128 of the GetKeyState result is set while the key is down.
        isshift = ((GetKeyState(VK_SHIFT) And 128) <> 0)
        ' check that the Shift-Key is not already pressed down
        If Not isshift Then
            ' shift down
            keybd_event(VK_SHIFT, &H2A, 0, 0)
        End If
    End Sub

    Public Sub shiftRelease()
        On Error Resume Next

        If Not isshift Then
            ' Shift-key release
            keybd_event(VK_SHIFT, &H2A, 2, 0)
        End If
    End Sub


    ''' <summary>
    ''' returns the current windows version
    ''' </summary>
    ''' <param name="strVer">description of windows version</param>
    ''' <returns>the platform version, is 1 = win95/98, 2 = winNT</returns>
    ''' <remarks></remarks>
    Public Function getWinVersion(Optional ByRef strVer As String = "") As Integer
        On Error GoTo ErrHandler

        Dim strRet As String
        Dim lov As OSVERSIONINFO

        strRet = "no version info available"
        lov = New OSVERSIONINFO
        ' The size field must be set before the call. If GetVersionEx rejects it, the call returns
        ' 0 and the result is -1 with "no version info available".
        lov.dwOSVersionInfoSize = System.Runtime.InteropServices.Marshal.SizeOf(lov)
        If GetVersionEx(lov) = 0 Then
            getWinVersion = -1
            strVer = strRet
            Exit Function
        End If
        ' Any other platform id keeps the default text but is still returned.
        Select Case lov.dwPlatformId
            Case VER_PLATFORM_WIN32_NT
                strRet = "Windows NT " & CStr(lov.dwMajorVersion) & "." & _
                       CStr(lov.dwMinorVersion)
            Case VER_PLATFORM_WIN32_WINDOWS
                strRet = "Windows " & CStr(lov.dwMajorVersion) & "." & _
                       CStr(lov.dwMinorVersion)
        End Select
        getWinVersion = lov.dwPlatformId
        strVer = strRet
        Exit Function
' On error a message box is shown and the function returns 0.
ErrHandler:
        Call showErr()
        Exit Function
    End Function

    ''' <summary>
    ''' create a temporary (unique) file name
    ''' </summary>
    ''' <param name="strPFix"></param>
    ''' <param name="strTmpDirName">directory, where tmp file shall be located</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function makeTmpFileName(Optional ByRef strPFix As String = TMP_FNAME_PREFIX,
             Optional ByRef strTmpDirName As String = "") As String
        On Error GoTo ErrHandler

        Dim lstrBuf As String

        makeTmpFileName = ""
        ' strTmpDirName is ByRef, so the caller's empty variable is replaced by the temp path.
        If Len(strTmpDirName) = 0 Then strTmpDirName = Path.GetTempPath
        If Len(strTmpDirName) = 0 Then Exit Function

        lstrBuf = Space(TMP_FNAME_BUFSIZE)
        ' The API uses at most the first three prefix characters, giving names like SAP1A2B.tmp.
        GetTempFileName(strTmpDirName, strPFix, 0, lstrBuf)
        ' If no terminating null is found, Left gets -1 and raises. The handler then shows a
        ' message and returns "".
        makeTmpFileName = Left(lstrBuf, (InStr(lstrBuf, vbNullChar) - 1))
        Exit Function
ErrHandler:
        Call showErr()
        makeTmpFileName = ""
        Exit Function
    End Function

    ''' <summary>
    '''  determine the most appropriate version text for an Err
    '''  create the "missing" text exception to get the standard
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub showErr()
        Dim lstrMsg As String
        Dim lintResNo As Integer
        Dim MessageIcon As MsgBoxStyle

        ' For own errors (500 and above) the text is looked up by the error number. Below 500,
        ' Err.Description is used.
        If Err.Number >= ERR_START_RANGE Then
            lintResNo = Text_Private_Err_Msg
            lstrMsg = GetMessageText(lintResNo, Err.Number, vbCr + GetMessageText(Err.Number))
        Else
            lintResNo = Text_Err_Msg
            lstrMsg = GetMessageText(lintResNo, Err.Number, vbCr & Err.Description)
        End If
        MessageIcon = vbOKOnly Or MsgBoxStyle.Critical
        MsgBox(lstrMsg, MessageIcon)
    End Sub

    ''' <summary>
    ''' Retrieve a resource string from the text table Messages.resx of this library and put each
    ''' Info item, in order, into its placeholder %s1, %s2, ...
    ''' </summary>
    ''' <param name="ResourceNo"></param>
    ''' <param name="Info"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMessageText(ByRef ResourceNo As Integer, ParamArray Info() As Object) As String
        Dim lstrText As String
        Dim lintPos As Integer
        Dim lintLen As Integer

        lstrText = MessageTexts.GetString(CStr(ResourceNo))
        If lstrText Is Nothing Then Return "<text missing>"
        For i As Short = 0 To CShort(UBound(Info))
            lintPos = FindPlaceHolder(lstrText, CShort(i + 1), lintLen)
            If lintPos > 0 Then
                lstrText = Left(lstrText, lintPos - 1) & CStr(Info(i)) & Mid(lstrText, lintPos + lintLen)
            End If
        Next
        Return lstrText
    End Function

    ''' <summary>
    ''' find placeholders in a text source
    ''' 
    ''' </summary>
    ''' <param name="strSource"></param>
    ''' <param name="iNumber"></param>
    ''' <param name="PlaceHolderLen"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FindPlaceHolder(ByRef strSource As String, ByRef iNumber As Short,
        ByRef PlaceHolderLen As Integer) As Integer
        Dim lstrPlaceHolder As String
        Dim lintRet As Integer

        ' Looks for the numbered placeholder first, then falls back to the first bare "%s".
        ' Returns the 1-based position or 0. For example, "a %s2 b" with iNumber 2 gives 3, with
        ' PlaceHolderLen 3.
        lstrPlaceHolder = "%s" & CStr(iNumber)
        PlaceHolderLen = Len(lstrPlaceHolder)
        lintRet = InStr(strSource, lstrPlaceHolder, CompareMethod.Binary)
        If lintRet = 0 Then
            PlaceHolderLen = Len("%s")
            lintRet = InStr(strSource, "%s", CompareMethod.Binary)
        End If
        Return lintRet
    End Function

    Public Function GetTextFromControl(ByRef ctlTextSource As Object) As String
        ' Labels, frames, buttons, tab strips, list views and toolbars are Controls; menu and
        ' toolbar entries are ToolStripItems. Anything else gives "".
        If TypeOf ctlTextSource Is System.Windows.Forms.Control Then
            Return CType(ctlTextSource, System.Windows.Forms.Control).Text
        ElseIf TypeOf ctlTextSource Is System.Windows.Forms.ToolStripItem Then
            Return CType(ctlTextSource, System.Windows.Forms.ToolStripItem).Text
        End If
        Return ""
    End Function

End Module

Option Strict On
Option Explicit On

Imports System.IO
Imports CalBase

''' <summary>
''' Calls the jobs of CalBase on the values of its command line, a variable name and a value, and
''' prints what they return.
''' </summary>
Module Program

    Sub Main(args() As String)
        Dim strVer As String = ""
        Dim strFile As String

        Tools.SetEnvVar(args(0), args(1))
        Console.WriteLine("environment: " & args(0) & "=" & Tools.GetEnvVar(args(0)))
        modRegistry.SaveSAPSetting(APPL_NAME, REG_INISECTION, REG_USER, args(1))
        Console.WriteLine("setting: " & REG_USER & "=" & modRegistry.GetSAPSetting(APPL_NAME, REG_INISECTION, REG_USER))
        strFile = Tools.makeTmpFileName()
        Console.WriteLine("temp file: " & strFile)
        Using objWriter As New StreamWriter(strFile)
            Tools.WriteUTF8EncodingText(objWriter)
        End Using
        Console.WriteLine("encoding: " & Tools.GetEncoding(strFile).WebName)
        File.Delete(strFile)
        Console.WriteLine("platform " & CStr(Tools.getWinVersion(strVer)) & ": " & strVer)
        Console.WriteLine("message: " & Tools.GetMessageText(1104, Tools.Err_NoItemFound, " " & Tools.GetMessageText(Tools.Err_NoItemFound)))
    End Sub

End Module

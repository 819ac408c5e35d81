Option Strict On
Option Explicit On

''' <summary>
''' Trace helper: one line a call in the trace log of modFileLog.
''' </summary>
Public Module utils

    ''' <summary>
    ''' Writes strMsg with the module and procedure that it comes from, for example
    ''' "Tools.GetEncoding: entering".
    ''' </summary>
    Public Sub Log(strMsg As String, strModule As String, strProcedure As String)
        FLog(strModule & "." & strProcedure & ": " & strMsg)
    End Sub

End Module

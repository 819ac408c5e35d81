Option Strict On
Option Explicit On

''' <summary>
''' Reports caught exceptions in the trace log. The caller goes on after the report.
''' </summary>
Public Module ErrorHandler

    Public Sub sapError(ex As Exception, strModule As String, strProcedure As String)
        utils.Log("error: " & ex.Message, strModule, strProcedure)
    End Sub

End Module

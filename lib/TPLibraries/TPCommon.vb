Imports System.IO

Namespace TPCommon

    Public NotInheritable Class Log
        Public Enum LevelType
            [Error]
            Errors
            Info
        End Enum

        Public Enum LoggerType
            Web
            EventLog
            File
            [Event]
        End Enum

        Private Shared ReadOnly _Lock As New Object

        ''' <summary>Appends one line (time, level, logger, message, exception, extra) to CronoWEB.log in the temp folder.</summary>
        Public Shared Sub WriteLog(ByVal Level As LevelType, ByVal Logger As LoggerType, ByVal Message As String, ByVal Ex As Exception, ByVal Extra As Object)
            Dim line As String = String.Join(" | ", Now.ToString("yyyy-MM-dd HH:mm:ss"), Level, Logger, Message, If(Ex Is Nothing, Nothing, Ex.ToString().Replace(Environment.NewLine, " ")), Extra)
            SyncLock _Lock
                File.AppendAllText(Path.Combine(Path.GetTempPath(), "CronoWEB.log"), line & Environment.NewLine)
            End SyncLock
        End Sub
    End Class

    Public NotInheritable Class Stringhe

        ''' <summary>
        ''' Does NOT decode: the maker's encoding of the stored password is not reproduced (see
        ''' DESIGN.md), so the text is handed on unchanged and the key is not used.
        ''' </summary>
        Public Shared Function Decode(ByVal Text As String, ByVal Key As String) As String
            Return Text
        End Function

        ''' <summary>The value in base 36 (digits 0-9 then A-Z).</summary>
        Public Shared Function Base36Encode(ByVal Value As Long) As String
            Const Digits As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            Dim s As String = String.Empty
            Do
                s = Digits(CInt(Value Mod 36)) & s
                Value \= 36
            Loop While Value > 0
            Return s
        End Function
    End Class

End Namespace

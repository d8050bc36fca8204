''' <summary>
''' Stand-in for the maker's TPCommon.Log: each call writes one line to standard error.
''' </summary>
Public Class Log

    Public Enum LogType
        ONSCREEN
    End Enum

    Public Enum LevelType
        WARNING
    End Enum

    Public Enum LoggerType
        DB
        LOG
    End Enum

    Public Shared Sub WriteLog(Tipo As LogType, Livello As LevelType, Logger As LoggerType, Messaggio As String, Errore As Exception, Optional Dati As Object = Nothing)
        Console.Error.WriteLine("{0} {1} {2}: {3}", Livello, Logger, Tipo, If(Messaggio, Errore?.ToString()))
    End Sub

End Class

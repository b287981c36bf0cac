''' <summary>
''' Contract for recording an ErrorLogger entry; each implementation decides where it is written.
''' </summary>
Public Interface IErrorHandler
    Sub WriteErrorLog(ByVal ErrorLog As ErrorLogger)

End Interface

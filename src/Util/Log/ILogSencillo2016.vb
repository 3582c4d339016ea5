Namespace Util.Log
    ''' <summary>
    ''' Log sencillo en un fichero de texto, implementado por LogSencillo2016.
    ''' </summary>
    Public Interface ILogSencillo2016
        ReadOnly Property NombreDeFicheroUsado As System.IO.FileInfo
        Sub WriteEntry(texto As String)
        Sub WriteEntry(EntryType As EventLogEntryType, texto As String)
        Sub WriteEntry(EntryType As EventLogEntryType, format As String, ParamArray args() As Object)
        Sub WriteEntry(format As String, ParamArray args() As Object)
    End Interface
End Namespace

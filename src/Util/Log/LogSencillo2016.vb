Option Explicit On
Option Strict On
Option Infer Off

Imports System
Imports System.Diagnostics
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices

Namespace Util.Log
    ''' <remarks>
    ''' http://stackoverflow.com/a/29051903
    ''' </remarks>
    Public Class LogSencillo2016
        Implements IDisposable
        Implements ILogSencillo2016

        ''' <summary>
        ''' Escritor del fichero para poder mandar cadenas de informacion
        ''' </summary>
        Private _SWescritor As StreamWriter = Nothing

        ''' <summary>
        ''' Donde se esta guardando el fichero Log
        ''' </summary>
        Private _nombreDeFicheroUsado As FileInfo = Nothing

        ''' <summary>
        ''' Nombre del fichero Back up (por si tenemos que hacer una copia)
        ''' </summary>
        Private _nombreFicheroBack As String

        ''' <summary>
        ''' Indica si se ha hecho o no la copia de seguridad, para
        ''' que no se entre en un bucle
        ''' </summary>
        Private _copiaSeguridadRealizada As Boolean = False

        ''' <summary>
        ''' Almacenar el tiempo que tarda en cargarse el informe
        ''' </summary>
        Private objStopWatch As New Stopwatch()

#Region "Propiedades"

        Public ReadOnly Property NombreDeFicheroUsado As FileInfo Implements ILogSencillo2016.NombreDeFicheroUsado
            Get
                Return _nombreDeFicheroUsado
            End Get
        End Property

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Constructor básico, el más elemental
        ''' En el momento de hacerlo se abre el fichero
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo">Nombre del fichero a utilizar (con extensión)</param>
        Public Sub New(paramNombreFicheroFileInfo As FileInfo)
            ' The backup must run before Open. Open appends, so without the backup the new run
            ' would be added to the previous run's content.
            Me._nombreDeFicheroUsado = paramNombreFicheroFileInfo
            ' Tengo que hacer una copia de seguridad del fichero
            HacerCopiaSeguridad()

            ' Tengo que abrir el fichero al iniciarlo
            Open()
        End Sub

        Public Sub New(nombreFicheroSinExtension As String)
            ' The missing dot is added by GenerarNombreFichero, giving ".log".
            Me.New(nombreFicheroSinExtension, "log")
        End Sub

        Public Sub New(nombreFicheroSinExtension As String, extensionConPunto As String)
            ' Throws ArgumentException for a blank name or extension before any file is touched.
            Me._nombreDeFicheroUsado = LogSencillo2016.GenerarNombreFichero(nombreFicheroSinExtension, extensionConPunto)
            ' Tengo que hacer una copia de seguridad del fichero
            HacerCopiaSeguridad()

            ' Tengo que abrir el fichero al iniciarlo
            Open()
        End Sub

#End Region

        ''' <summary>
        ''' Hacer copia del fichero para salvaguardar lo que hay
        ''' </summary>
        Private Sub HacerCopiaSeguridad()
            ' From the constructors the writer is always Nothing, so this only acts on a later
            ' call.
            If (Me._SWescritor IsNot Nothing) Then
                Me.Close()
            End If

            ' Obtener el nombre del fichero _Back (=ojoBack)
            ' Mantener el directorio (DirectoryName)
            ' Los cambios se producen con el nombre del fichero

            ' Obtener el nombre del directorio
            Dim directorio As String = Me._nombreDeFicheroUsado.Directory.FullName

            ' Obtener el nombre del fichero 
            ' Es fácil de hacer, es quitar la extensión y ponérsela
            Dim NombreDeFichero As String = Path.GetFileNameWithoutExtension(Me._nombreDeFicheroUsado.FullName) & "_Back"

            ' Obtener la extensión del fichero
            Dim extension As String = Me._nombreDeFicheroUsado.Extension

            ' Dar el nombre de la copia de seguridad
            Me._nombreFicheroBack = Path.Combine(directorio, NombreDeFichero & extension)

            ' Comprobar si existe el fichero y borrarlo
            If File.Exists(Me._nombreFicheroBack) Then
                ' An old backup is removed even when there is no current log to copy. Afterwards a
                ' _Back file exists only if the log existed.
                File.Delete(Me._nombreFicheroBack)
            End If

            ' Valido que el nombre no es nulo y que existe el fichero
            If File.Exists(Me._nombreDeFicheroUsado.FullName) Then
                ' Example: "C:\app\Proceso.log" is copied to "C:\app\Proceso_Back.log" and then
                ' deleted, so Open starts a new file.
                File.Copy(Me._nombreDeFicheroUsado.FullName, Me._nombreFicheroBack, True)
                Me._copiaSeguridadRealizada = True

                ' Una vez hecha la copia borro el fichero original
                File.Delete(Me._nombreDeFicheroUsado.FullName)
            End If
        End Sub

        ''' <summary>
        ''' Abre el fichero (para escritura)
        ''' </summary>
        Friend Sub Open()
            If Me._SWescritor IsNot Nothing Then
                Me.Close()
            End If

            ' Crear el directorio si no existe
            If Not System.IO.Directory.Exists(Me._nombreDeFicheroUsado.Directory.FullName) Then
                ' CreateDirectory also creates any missing parent folders.
                System.IO.Directory.CreateDirectory(Me._nombreDeFicheroUsado.Directory.FullName)
            End If


            ' Restarted on every Open, so Close reports the time since the last Open.
            objStopWatch = New Stopwatch()
            objStopWatch.Start()

            ' Opened with append True. After the backup step the file normally does not exist, so
            ' it starts empty.
            Me._SWescritor = New StreamWriter(Me._nombreDeFicheroUsado.FullName, True)

            ' Cabecera
            WriteEntrySeparador()
            ' "{0,-18}" pads the label to 18 characters so the values line up.
            WriteEntry("{0,-18}:{1} ", "Nombre fichero", Me._nombreDeFicheroUsado.Name)

            ' No usar fechas Locales, sino mejor usar fecha Standard Zulu
            WriteEntry("{0,-18}:{1} ", "Fecha creación", DateTime.UtcNow.ToString("yyyy/MM/dd HH:mm:ss\.FFF"))
            WriteEntry(" -- Observación --. Las fechas y las horas están en formato Zulu (GMT)")

            ' The flag is never cleared, so every later Open repeats this notice.
            If Me._copiaSeguridadRealizada = True Then
                WriteEntrySeparador()
                ' The entry type is only written as a label in the line. Nothing goes to the
                ' Windows event log.
                WriteEntry(EventLogEntryType.SuccessAudit, "¡¡¡ ATENCION !!! Existía un informe anterior del que se ha realizado una copia de seguridad")
                WriteEntry(EventLogEntryType.SuccessAudit, " El nombre de la copia es [{0}] ", Me._nombreFicheroBack)
            End If

            WriteEntrySeparador()
            WriteEntry(EventLogEntryType.SuccessAudit, "Open Informe")
            WriteEntrySeparador()
        End Sub

        ''' <summary>
        ''' Cerrar el fichero, para que se salve en disco
        ''' </summary>
        Friend Sub Close()
            If Me._SWescritor IsNot Nothing Then

                objStopWatch.[Stop]()
                Dim ts As TimeSpan = objStopWatch.Elapsed
                ' In Visual Basic "/" divides as Double, and "{3:00}" rounds it. 1 h 2 min 3 s 456
                ' ms gives " Tiempo invertido: 01:02:03.46".
                Dim elapsedTime As String = String.Format(" Tiempo invertido: {0:00}:{1:00}:{2:00}.{3:00}", ts.Hours, ts.Minutes, ts.Seconds, _
                ts.Milliseconds / 10)


                ' The footer must be written while the writer is still open, before Flush and
                ' Close.
                WriteEntrySeparador()
                WriteEntry(EventLogEntryType.SuccessAudit, elapsedTime)
                WriteEntry(EventLogEntryType.SuccessAudit, " /Eof Informe ")
                WriteEntrySeparador()

                Me._SWescritor.Flush()
                Me._SWescritor.Close()
                Me._SWescritor.Dispose()
                ' Cleared so a second Close does nothing and later WriteEntry calls throw
                ' FileNotFoundException.
                Me._SWescritor = Nothing
            End If
        End Sub

#Region "Privadas, para generar los nombres"

        ''' <summary>
        ''' Generar el nombre del fichero Log
        ''' </summary>
        ''' <param name="nombreClase"></param>
        ''' <param name="extension"></param>
        ''' <returns></returns>
        Private Shared Function GenerarNombreFichero(nombreClase As String, extension As String) As System.IO.FileInfo
            ' Si no me han mandado los parámetros necesarios, protestar
            If String.IsNullOrWhiteSpace(nombreClase) Then
                Throw New ArgumentException("Falta el nombre del fichero (o de la clase)", "nombreClase")
            End If

            ' Me parece mejor obligar a que lo pongan aunque sea como identidad
            If String.IsNullOrWhiteSpace(extension) Then
                Throw New ArgumentException("Falta la extension (con su punto)", "extension")
            End If

            ' La extension, mejor si se pone como identidad, pero como no es muy lógico... lo forzamos
            If Not extension.StartsWith(".") Then
                ' "log" becomes ".log"; ".log" is left unchanged.
                extension = "." & extension
            End If


            ' Obtener el directorio de ejecución del programa
            ' This is the assembly containing this class, so the log lives beside that file.
            Dim Pr As Assembly = System.Reflection.Assembly.GetExecutingAssembly()

            ' Obtener la información del Assembly (para sacar las DLL)
            Dim AssemblyFi As New FileInfo(Pr.Location)

            ' Obtener la versión del fichero
            Dim Fvi As FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(Pr.Location)

            ' Obtener el nombre del fichero
            ' se lo quito, por si llevara extension que no se la lleve
            If nombreClase.IndexOf("."c) <> -1 Then nombreClase = Path.GetFileNameWithoutExtension(nombreClase)

            ' Creo el nombre del fichero Log
            Dim nombreFicheroLog As String = nombreClase & extension


            ' Pasar la información
            Dim directorioDato As String = AssemblyFi.DirectoryName
            directorioDato = Path.Combine(directorioDato, "DatosPrograma")

            Dim directorioVersion As String = String.Format(CultureInfo.CurrentCulture,
                                                            "{0}_{1}_{2}_{3}",
                                                            Fvi.FileMajorPart,
                                                            Fvi.FileMinorPart,
                                                            Fvi.FileBuildPart,
                                                            Fvi.FilePrivatePart
                                                            )
            directorioDato = Path.Combine(directorioDato, directorioVersion)

            ' Como que ultimo caracter no es un separador, se lo pongo
            If (directorioDato.Substring(directorioDato.Length - 1, 1) <> Path.DirectorySeparatorChar) Then
                directorioDato &= Path.DirectorySeparatorChar
            End If


            ' Componer el todo el nombre y mandarlo
            Return New FileInfo(Path.Combine(directorioDato, nombreFicheroLog))
        End Function

#End Region

#Region "Abrir y formatear correctamente"

        ''' <summary>
        ''' Destacar un línea destacada los datos
        ''' </summary>
        Public Sub WriteEntrySeparador()
            ' A line of 40 dashes, logged as Information.
            Me.WriteEntry(EventLogEntryType.Information, New String("-"c, 40))
        End Sub
        ''' <summary>
        ''' Escribir una cadena en el fichero log
        ''' </summary>
        ''' <param name="texto">Texto a escribir</param>
        Public Sub WriteEntry(texto As String) Implements ILogSencillo2016.WriteEntry
            Me.WriteEntry(EventLogEntryType.Information, texto)
        End Sub

        ''' <summary>
        ''' Escribir una cadena en el fichero log, con unatendencia Warning
        ''' http://stackoverflow.com/a/13883689
        ''' </summary>
        ''' <param name="EntryType">Atributos del nivel del mensaje log</param>
        ''' <param name="texto">Texto a escribir</param>
        ''' <remarks>
        ''' La implementación da por hecho que es un texto multilinea y hace el control oportuno
        ''' Es el punto clave de toda la función, para formatear correctamente cualquier texto.
        ''' </remarks>
        Public Sub WriteEntry(EntryType As EventLogEntryType, ByVal texto As String) Implements ILogSencillo2016.WriteEntry
            ' Blank or whitespace-only text is dropped silently. The missing-writer exception is
            ' only raised for non-blank text.
            If Not String.IsNullOrWhiteSpace(texto) Then
                ' http://stackoverflow.com/a/1142213
                If Me._SWescritor Is Nothing Then
                    ' No existe el fichero
                    Throw New FileNotFoundException("No existe el fichero log")

                End If

                ' Devuelve una lista de líneas
                Dim separators() As String = New String() {Environment.NewLine}
                ' Splits only on Environment.NewLine, "\r\n" on Windows, so a lone "\n" stays
                ' inside one line. Empty lines are removed.
                Dim lista() As String = texto.Split(separators, StringSplitOptions.RemoveEmptyEntries)

                ' Each line becomes "|HH:mm:ss|type padded to 13|text", e.g.
                ' "|10:15:00|Information  |Open Informe".
                For Each oneLine As String In lista
                    ' Y todas las almaceno como un registro independiente
                    Me._SWescritor.WriteLine(String.Format("|{0}|{1,-13}|{2}", DateTime.UtcNow.ToString("HH:mm:ss"), EntryType.ToString(), oneLine))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Escribir una cadena en el fichero log con opciones de formato
        ''' </summary>
        ''' <param name="EntryType">Decir el nivel de la notificación</param>
        ''' <param name="format">Texto de formato</param>
        ''' <param name="args">Argumentos formato</param>
        Public Sub WriteEntry(EntryType As EventLogEntryType, ByVal format As String, ParamArray args() As Object) Implements ILogSencillo2016.WriteEntry
            ' Braces in the text must be doubled. An unmatched brace throws FormatException here.
            Dim FinalText As String = String.Format(CultureInfo.CurrentCulture, format, args)
            Me.WriteEntry(EntryType, FinalText)
        End Sub


        ''' <summary>
        ''' Escribir una cadena en el fichero log con opciones de formato
        ''' </summary>
        ''' <param name="format">Texto de formato</param>
        ''' <param name="args">Argumentos formato</param>
        ''' <remarks>La cantidad de entradas debe ser de UNA...Infinitas</remarks>
        Public Sub WriteEntry(ByVal format As String, ParamArray args As Object()) Implements ILogSencillo2016.WriteEntry
            Dim FinalText As String = String.Format(CultureInfo.CurrentCulture, format, args)
            Me.WriteEntry(FinalText)
        End Sub

#Region "Escritura directa"
        Public Sub Write(texto As String)
            ' Writes raw text with no time prefix and no line splitting.
            Me._SWescritor.Write(texto)
        End Sub

        Public Sub WriteLine(texto As String)
            Me._SWescritor.WriteLine(texto)
        End Sub
#End Region

#End Region

#Region "Miembros de IDisposable"

        Private _disposedValue As Boolean ' Para detectar llamadas redundantes

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me._disposedValue
            End Get
        End Property

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me._disposedValue Then
                ' Set before the work so a second Dispose call does nothing.
                Me._disposedValue = True
                If disposing Then
                    If Me._SWescritor IsNot Nothing Then
                        ' Close writes the elapsed time and end footer before releasing the
                        ' writer.
                        Me.Close()
                    End If
                    If Me._nombreDeFicheroUsado IsNot Nothing Then
                        ' Cuidado si fuera un STRING usar String.Empty
                        Me._nombreDeFicheroUsado = Nothing
                    End If
                End If
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambiar este código. Ponga el código de limpieza en Dispose(ByVal disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace

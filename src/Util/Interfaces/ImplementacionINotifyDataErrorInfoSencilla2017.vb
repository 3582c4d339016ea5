Imports System.ComponentModel
Imports System.Globalization

Namespace Util.Interfaces

	Public Class ImplementacionINotifyDataErrorInfoSencilla2017
		Implements INotifyDataErrorInfo
		Implements IDisposable

		''' <summary>
		''' Valores constantes que determiminan el tipo de error 
		''' </summary>
		''' <remarks>
		''' ¡¡¡¡¡ OJITO DOS SEMANAS DE SUFRIMIENTO !!!!!! 
		''' Allí donde aparezca esta enumeración debe de ordenarse 
		''' alfabéticamente para evitar errores. Este fallo suele ocurrir 
		''' debido a esta enumeración tan larga
		'''     ¡¡¡¡¡ OJITO DOS SEMANAS DE SUFRIMIENTO !!!!!! 
		''' </remarks>
		Public Enum KeyMensajesErrorE
			''' <summary>
			''' None is member 0 and the field default. Members are numbered by position, so
			''' inserting one shifts the values of every member after it.
			''' </summary>
			None
			CadenaFileStringNullEmptyWhiteSpace
			ArgumentNullException
			ArgumentException
			FormatException
			PathTooLongException
			NotSupportedException
			FileNotFoundException
			DirectoryNotFoundException
			IOException
			FileAttributesSystem
			FileAttributesHidden
			FileVacioWarning
			FileAttributesReadOnly
			SecurityException
			UnauthorizedAccessException
			Exception
		End Enum

		Private campoErrorClave As KeyMensajesErrorE = KeyMensajesErrorE.None

		Private campoErrorDescripcionMultilinea As String = String.Empty

		Private campoErrorDescripcionCorta As String = String.Empty

		''' <summary>
		''' The default stays Information until ErrorAdd or ErrorReset changes it.
		''' </summary>
		Private campoEventLogEntryType As EventLogEntryType = EventLogEntryType.Information
		''' <summary>
		''' Propiedad  IsValid 
		''' </summary>
		Private campoIsValid As Boolean = False

		''' <summary>
		''' Nombre del programa que usando esta clase genera error
		''' </summary>
		Private Property ParentProductName As String


		''' <summary>
		''' Versión del programa que usa esta clase y que produce error 
		''' </summary>
		Private Property ParentProductVersion As String

		''' <summary>
		''' Descripción de la función o clase que produce error 
		''' </summary>
		Private Property ParentDescripcion As String

		Private Property ValorErrorFileInfo As System.IO.FileInfo


		Private Property ValorErrorException As Exception


		Public Property EventLogEntryType As EventLogEntryType
			Get
				Return campoEventLogEntryType
			End Get
			Private Set(value As EventLogEntryType)
				campoEventLogEntryType = value
			End Set
		End Property


		''' <summary>
		'''  Propiedad ErrorClave que determina el tipo error en esta clase 
		''' </summary>
		Public Property ErrorClave As KeyMensajesErrorE
			Get
				Return campoErrorClave
			End Get
			Private Set(value As KeyMensajesErrorE)
				campoErrorClave = value
			End Set
		End Property

		''' <summary>
		''' Propiedad ErrorDescripcionMultilinea:
		''' * Es una descripción más detaladas-- 
		''' * del error 
		'''  Propiedad ErrorClave que determina el tipo error en esta clase 
		''' </summary>
		Public Property ErrorDescripcionMultilinea As String
			Get
				Return campoErrorDescripcionMultilinea
			End Get
			Private Set(value As String)
				campoErrorDescripcionMultilinea = value
			End Set
		End Property
		''' <summary>
		'''  Propiedad ErrorDescripcionCorta que determina el tipo error en esta clase
		'''  ----
		'''  Propiedad ErrorClave que determina el tipo error en esta clase 
		''' </summary>
		Public Property ErrorDescripcionCorta As String
			Get
				Return campoErrorDescripcionCorta
			End Get
			Private Set(value As String)
				campoErrorDescripcionCorta = value
			End Set
		End Property

		Public ReadOnly Property ErrorDescripcionCortaToInfomes As String
			Get
				' One line per entry: product name left-aligned in 30 columns, validity, file name
				' in 36 columns, then the short text.
				Using stwDescripcionMultilinea As System.IO.StringWriter = New System.IO.StringWriter(CultureInfo.CurrentCulture)

					' ParentProductName is never Nothing here. Every constructor stores String.Empty
					' for a blank name.
					If (ParentProductName.Length > 0) Then
						stwDescripcionMultilinea.Write(" {0, -30}", ParentProductName)
					End If

					If (IsValid = True) Then
						' Keeps the columns aligned with the invalid row: "Error = " (8) plus a
						' 27-wide name plus one space is 36 characters. IsValid is padded to 5, so
						' "True " and "False" are the same width.
						stwDescripcionMultilinea.Write(" | IsValid = {0,-5} ; {1, 36}", IsValid, String.Empty)
					Else
						stwDescripcionMultilinea.Write(" | IsValid = {0,-5} ; Error = {1, -27} ", IsValid, ErrorClave.ToString)
					End If

					' The file name column appears only when a FileInfo was passed to ErrorAdd.
					If (ValorErrorFileInfo IsNot Nothing) Then
						stwDescripcionMultilinea.Write(" | [{0, -36}]", ValorErrorFileInfo.Name)
					End If

					' The short description is written only when it has visible text, so a Nothing
					' from the six-argument overload is skipped.
					If (String.IsNullOrWhiteSpace(campoErrorDescripcionCorta) = False) Then
						stwDescripcionMultilinea.Write(" | {0}", campoErrorDescripcionCorta)
					End If

					stwDescripcionMultilinea.Flush()
					Return stwDescripcionMultilinea.ToString
				End Using
			End Get
		End Property


		Public ReadOnly Property ErrorDescripcionMultilineaToInfomes As String
			Get
				' Returned unchanged. It may be Nothing after Dispose or after a Nothing
				' description was passed in.
				Return campoErrorDescripcionMultilinea
			End Get
		End Property

		Public Property IsValid As Boolean
			Get
				Return campoIsValid
			End Get
			Protected Set(value As Boolean)
				campoIsValid = value
			End Set
		End Property

		''' <summary>
		''' Constructor por defecto.
		''' </summary>
		''' <remarks>
		''' Su principal uso es desde la clases que heredan de esta.
		''' </remarks>
		Protected Sub New()
			' Same rule as the public constructors: no name is String.Empty.
			ParentProductName = String.Empty

		End Sub

		''' <summary>
		''' Constructor nuevo con tres cadenas
		''' </summary>
		''' <remarks> 
		''' Este constructor tiene tres variables y este es su orden: 
		'''   * Primera: Nombre del programa principal que esta utilizando esta clase 
		'''   * Segunda: Versión de programa 
		'''   * Tercera: Descripción de la clase o función que lanza estos errores
		''' </remarks>
		Public Sub New(ByVal paramProductName As String,
					   ByVal paramProductVersion As String,
					   ByVal paramParentDescripcion As String)

			If (String.IsNullOrWhiteSpace(paramProductName)) Then
				' Blank values are stored as String.Empty, so the report can test Length without a
				' null check.
				ParentProductName = String.Empty
			Else
				ParentProductName = paramProductName
			End If

			If (String.IsNullOrWhiteSpace(paramProductVersion)) Then
				Me.ParentProductVersion = String.Empty
			Else
				ParentProductVersion = paramProductVersion
			End If

			If (String.IsNullOrWhiteSpace(paramParentDescripcion)) Then
				ParentDescripcion = String.Empty
			Else
				ParentDescripcion = paramParentDescripcion
			End If

		End Sub

		''' <summary>
		'''  Constructor nuevo con la clase que se dice abajo
		''' </summary>
		''' <param name="paramDatosBaseParaINotifyDataErrorInfo">Contiene la clase de tipo:   ImplementacionINotifyDataErrorInfoSencilla2017 </param>
		''' <remarks>
		''' 1) Constructor para ser heredado desde otro.
		''' 2) La ventaja de este constructor, en realidad, es pasar la clase
		'''    ImplementacionINotifyDataErrorInfoSencilla2017
		'''    como parámetro del constructor
		''' </remarks>
		Public Sub New(ByVal paramDatosBaseParaINotifyDataErrorInfo As ImplementacionINotifyDataErrorInfoSencilla2017)

			MyBase.New()
			' The argument must not be Nothing. EventLogEntryType, the FileInfo and the Exception
			' are not copied, so the copy keeps the Information default. Handlers of ErrorsChanged
			' are not copied either.
			Me.ParentProductName = paramDatosBaseParaINotifyDataErrorInfo.ParentProductName
			Me.ParentProductVersion = paramDatosBaseParaINotifyDataErrorInfo.ParentProductVersion
			Me.ParentDescripcion = paramDatosBaseParaINotifyDataErrorInfo.ParentDescripcion
			Me.ErrorClave = paramDatosBaseParaINotifyDataErrorInfo.ErrorClave
			Me.ErrorDescripcionMultilinea = paramDatosBaseParaINotifyDataErrorInfo.ErrorDescripcionMultilinea
			Me.ErrorDescripcionCorta = paramDatosBaseParaINotifyDataErrorInfo.ErrorDescripcionCorta
			Me.IsValid = paramDatosBaseParaINotifyDataErrorInfo.IsValid
		End Sub


		''' <summary>
		''' Sobrecarga pública y usable para cargar un Key error 
		''' </summary>
		''' <param name="paramClaveDelError">Clave del error  que se carga </param>
		Public Sub ErrorAdd(ByVal paramClaveDelError As KeyMensajesErrorE)
			ErrorAdd(paramClaveDelError, Nothing, Nothing)

		End Sub

		''' <summary>
		''' función que añade un error en en la clase ImplementacionINotifyDataErrorInfo
		''' </summary>
		''' <param name="paramClaveDelError">Clave del error </param>
		''' <param name="paramFileInfo">objeto FileInfo </param>
		''' <param name="paramExcepcion"> Valor de la Exception </param>
		''' <remarks>
		''' La función tiene 4 sobrecargas: 
		'''   * 1 Su valor es ---> Un KeyMessage 
		'''   * 2 Su valor es ---> Un KeyMessage, un FileInfo y un Exception 
		'''   * 3 Su valor es ---> Un KeyMessage, un FileInfo, un Exception y las descripciones 
		'''   * 4 Su valor es ---> Un Exception y un FileInfo 
		''' </remarks>
		Public Sub ErrorAdd(ByVal paramClaveDelError As KeyMensajesErrorE, ByVal paramFileInfo As System.IO.FileInfo, ByVal paramExcepcion As Exception)

			' Every field is reset first, so nothing from an earlier error survives into this one.
			Me.ErrorClave = paramClaveDelError
			Me.ValorErrorFileInfo = paramFileInfo
			Me.ValorErrorException = paramExcepcion
			Me.ErrorDescripcionCorta = String.Empty
			Me.ErrorDescripcionMultilinea = String.Empty
			Me.IsValid = False
			Me.EventLogEntryType = EventLogEntryType.Information

			' Each Case writes the backing fields directly. The private setters add nothing, so
			' the result is the same.
			Select Case Me.ErrorClave
				Case KeyMensajesErrorE.ArgumentException
					campoEventLogEntryType = EventLogEntryType.Warning
					campoIsValid = False
					Me.ErrorDescripcionMultilinea = "La cadena de entrada tiene un valor [empty] o [WhiteSpace] "
					Me.ErrorDescripcionMultilinea &= Environment.NewLine
					Me.ErrorDescripcionMultilinea &= "El nombre de archivo está vacío, solo contiene espacios en blanco o incluye caracteres no válidos "
					Me.ErrorDescripcionCorta = "La cadena de entrada tiene un valor [empty] o [WhiteSpace] "

				Case KeyMensajesErrorE.ArgumentNullException
					campoEventLogEntryType = EventLogEntryType.Error
					campoIsValid = False
					Me.ErrorDescripcionMultilinea = "El objeto fileinfoEntrada tiene un valor [Nothing] "
					Me.ErrorDescripcionCorta = " El objeto fileinfoEntrada tiene un valor [Nothing] "

				Case KeyMensajesErrorE.CadenaFileStringNullEmptyWhiteSpace
					campoEventLogEntryType = EventLogEntryType.Error
					campoIsValid = False
					Me.ErrorDescripcionMultilinea = "La función recibe una CADENA como nombre de fichero"
					Me.ErrorDescripcionMultilinea &= Environment.NewLine
					Me.ErrorDescripcionMultilinea &= "Problema, La cadena tiene un valor [Nothing], [Empty] o [WhiteSpace]"
					Me.ErrorDescripcionCorta = "La cadena recibida como nombre de fichero tiene un valor [Nothing], [Empty] o [WhiteSpace]"

				Case KeyMensajesErrorE.DirectoryNotFoundException
					campoEventLogEntryType = EventLogEntryType.Warning
					campoIsValid = False
					Me.ErrorDescripcionMultilinea = "El directorio  NO EXISTE en el disco"
					Me.ErrorDescripcionCorta = "El directorio  NO EXISTE en el disco."

				Case KeyMensajesErrorE.Exception
					campoEventLogEntryType = EventLogEntryType.Error
					campoIsValid = False
					Me.ErrorDescripcionMultilinea = "Ha ocurrido un error indeterminado analizando el fichero"
					Me.ErrorDescripcionCorta = "Error indeterminado"

				Case KeyMensajesErrorE.FileAttributesHidden
					campoEventLogEntryType = EventLogEntryType.Warning
					campoIsValid = False
					Me.ErrorDescripcionMultilinea = "Es un fichero de OCULTO (Hidden)"
					Me.ErrorDescripcionCorta = Me.ErrorDescripcionMultilinea

				Case KeyMensajesErrorE.FileAttributesReadOnly
					campoEventLogEntryType = EventLogEntryType.Information
					' ReadOnly and None are the only keys that leave IsValid True. HasErrors is
					' still True for ReadOnly, because only None counts as no error.
					campoIsValid = True
					Me.ErrorDescripcionMultilinea = "Es un fichero de imagen de SOLO LECTURA (ReadOnly)"
					Me.ErrorDescripcionMultilinea &= Environment.NewLine
					Me.ErrorDescripcionMultilinea &= "Si se puede leer, se puede cambiar el Tratar"
					Me.ErrorDescripcionCorta = "Es un fichero de imagen de SOLO LECTURA (ReadOnly)"

				Case KeyMensajesErrorE.FileAttributesSystem
					campoEventLogEntryType = EventLogEntryType.Warning
					campoIsValid = False
					Me.ErrorDescripcionMultilinea = "Es un fichero de SISTEMA"
					Me.ErrorDescripcionCorta = Me.ErrorDescripcionMultilinea

				Case KeyMensajesErrorE.FileNotFoundException
					campoEventLogEntryType = EventLogEntryType.Warning
					campoIsValid = False
					Me.ErrorDescripcionMultilinea = "El fichero  NO EXISTE en el disco"
					Me.ErrorDescripcionCorta = Me.ErrorDescripcionMultilinea

				Case KeyMensajesErrorE.FileVacioWarning
					campoEventLogEntryType = EventLogEntryType.Warning
					campoIsValid = False
					Me.ErrorDescripcionMultilinea = "El fichero SI que existe en el disco, pero esta VACIO (Empty)"
					Me.ErrorDescripcionCorta = Me.ErrorDescripcionMultilinea

				Case KeyMensajesErrorE.FormatException
					campoEventLogEntryType = EventLogEntryType.Warning
					campoIsValid = False
					Me.ErrorDescripcionMultilinea = "La extensión NO esta registrada como un tipo (valido) MymeTipe"
					Me.ErrorDescripcionCorta = Me.ErrorDescripcionMultilinea

				Case KeyMensajesErrorE.IOException
					campoEventLogEntryType = EventLogEntryType.Error
					campoIsValid = False
					Me.ErrorDescripcionMultilinea = "Ha ocurrido un error indeterminado de entrada / salida."
					Me.ErrorDescripcionCorta = Me.ErrorDescripcionMultilinea

				Case KeyMensajesErrorE.None
					campoEventLogEntryType = EventLogEntryType.Information
					campoIsValid = True
					Me.ErrorDescripcionMultilinea = "No hay problemas"
					Me.ErrorDescripcionCorta = Me.ErrorDescripcionMultilinea

				Case KeyMensajesErrorE.NotSupportedException
					campoEventLogEntryType = EventLogEntryType.Error
					campoIsValid = False
					Me.ErrorDescripcionMultilinea = "El [Nombre de fichero] contiene un carácter de dos puntos (:) dentro de la cadena."
					Me.ErrorDescripcionCorta = Me.ErrorDescripcionMultilinea

				Case KeyMensajesErrorE.PathTooLongException
					campoEventLogEntryType = EventLogEntryType.Error
					campoIsValid = False
					Me.ErrorDescripcionMultilinea = "La ruta de acceso especificada, el nombre de archivo o ambos superan la longitud máxima definida por el sistema."
					Me.ErrorDescripcionMultilinea &= Environment.NewLine
					Me.ErrorDescripcionMultilinea &= "Por ejemplo, en plataformas basadas en Windows, las rutas de acceso deben tener menos de 248 caracteres y los nombres de archivo deben tener menos de 260 caracteres."
					Me.ErrorDescripcionCorta = "La ruta de acceso especificada, el nombre de archivo o ambos superan la longitud máxima definida por el sistema."

				Case KeyMensajesErrorE.SecurityException
					campoEventLogEntryType = EventLogEntryType.Error
					campoIsValid = False
					Me.ErrorDescripcionMultilinea = "El llamador no dispone del permiso requerido"
					Me.ErrorDescripcionCorta = Me.ErrorDescripcionMultilinea

				Case KeyMensajesErrorE.UnauthorizedAccessException
					campoEventLogEntryType = EventLogEntryType.Error
					campoIsValid = False
					Me.ErrorDescripcionMultilinea = "Acceso al fichero denegado"
					Me.ErrorDescripcionCorta = Me.ErrorDescripcionMultilinea

				' Reached only for a member with no Case above. By then ErrorClave, the file, the
				' exception and IsValid = False are already stored. The throw then skips
				' ErrorsChanged, so every new enum member needs its own Case here.
				Case Else
					campoEventLogEntryType = EventLogEntryType.Error
					campoIsValid = False
					Using stwErrornException As System.IO.StringWriter = New System.IO.StringWriter(CultureInfo.CurrentCulture)
						stwErrornException.WriteLine("----")
						stwErrornException.WriteLine("### ERROR ### ")
						' The "u" pattern is a sortable universal date and time, for example
						' 2000-01-31 13:05:00Z.
						stwErrornException.WriteLine("Hora (UTC) = " & Date.UtcNow.ToString("u", CultureInfo.CurrentCulture))
						stwErrornException.WriteLine("Nombre de la clase        [{0}] = ", Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
						stwErrornException.WriteLine("Nombre de la función      [{0}] = ", Reflection.MethodBase.GetCurrentMethod.Name)
						stwErrornException.WriteLine("Nombre de la enumeración  [{0}] = ", "KeyMensajesErrorE")
						stwErrornException.WriteLine("Valor constante enumerada [{0}] = ", Me.campoErrorClave)
						stwErrornException.WriteLine("¡¡¡ OJITO !!! Este error (normalmente) se produce  ")
						stwErrornException.WriteLine("porque se a modificado la enumeración y no se ha   ")
						stwErrornException.WriteLine("modificado los valores en la función que la utiliza")
						stwErrornException.Flush()
						Throw New InvalidEnumArgumentException(stwErrornException.ToString())
					End Using

			End Select

			' The key's name is passed as the property name in the event arguments.
			RaiseEvent ErrorsChanged(Me, New DataErrorsChangedEventArgs(paramClaveDelError.ToString))

		End Sub

		''' <summary>
		''' Sobrecarga la función donde se carga el error y cuenta las 
		''' descripciones que son algo largas.
		''' </summary>
		''' <param name="paramClaveDelError">Clave del error </param>
		''' <param name="paramFileInfo">objeto tipo FileInfo que hace referencia al ficher </param>
		''' <param name="paramExcepcion">
		''' Error Exception: Es el objeto (Exception) recibido a la hora de controlar el error.
		''' Por este motivo, en algunas partes de código va a resultar un valor realmente
		''' surrealista , si bien como no lo utilizo pues no hay problemas;
		''' </param>
		''' <param name="paramDescripcionMultilineaDelError">
		''' Descripción multilineal  del error que admite CRLF, ya que va alojado en una
		''' String Builder en el interior de la célula
		''' </param>
		''' <param name="paramDescripcionCortaDelError">Descripción corta del error sin CRLF</param>
		''' <param name="paramIsValid">Resultado de la función como true /false</param>
		''' <remarks>
		''' * VER arriba el expedon al sobrecargar la función. El uso por parte de la clase
		'''   de estos archivos pues no lo se todavía, estas descripciones multilinea
		'''   sobre todo, igual al final eliminarlas
		''' </remarks>
		Public Sub ErrorAdd(ByVal paramClaveDelError As KeyMensajesErrorE,
										  ByVal paramFileInfo As System.IO.FileInfo,
										  ByVal paramExcepcion As Exception,
										  ByVal paramDescripcionMultilineaDelError As String,
										  ByVal paramDescripcionCortaDelError As String,
										  ByVal paramIsValid As Boolean
										  )

			Me.ErrorClave = paramClaveDelError
			Me.ValorErrorFileInfo = paramFileInfo
			Me.ValorErrorException = paramExcepcion
			Me.ErrorDescripcionCorta = String.Empty
			Me.ErrorDescripcionMultilinea = String.Empty
			Me.IsValid = False
			' This call sets the key's defaults and raises ErrorsChanged once. The lines after it
			' then overwrite both descriptions and IsValid with the caller's values, and
			' ErrorsChanged is raised a second time. EventLogEntryType keeps the value chosen for
			' the key.
			Me.ErrorAdd(paramClaveDelError, paramFileInfo, paramExcepcion)
			Me.ErrorDescripcionMultilinea = paramDescripcionMultilineaDelError
			Me.ErrorDescripcionCorta = paramDescripcionCortaDelError
			Me.IsValid = paramIsValid
			RaiseEvent ErrorsChanged(Me, New DataErrorsChangedEventArgs(paramClaveDelError.ToString))
		End Sub

		''' <summary>
		''' Sobrecarga que carga el error a partir de la excepción recibida
		''' </summary>
		''' <param name="paramExcepcion">Valor de la Exception </param>
		''' <param name="paramFileInfo">objeto FileInfo </param>
		Public Sub ErrorAdd(ByVal paramExcepcion As Exception, ByVal paramFileInfo As System.IO.FileInfo)
			' The key comes from the exception's type, so callers need not pick a key themselves.
			Dim claveDelError As KeyMensajesErrorE = ConvertidorExceptionToKey(paramExcepcion)
			ErrorAdd(claveDelError, paramFileInfo, paramExcepcion)
		End Sub

		''' <summary>
		''' Convierte el tipo de la excepción en su clave de error equivalente
		''' </summary>
		Private Function ConvertidorExceptionToKey(ByVal paramExcepcion As Exception) As KeyMensajesErrorE
			' Default for a Nothing argument or an unmatched type name.
			Dim valorRetorno As KeyMensajesErrorE = KeyMensajesErrorE.Exception

			If (paramExcepcion IsNot Nothing) Then
				Dim nombreExcepcion As String = paramExcepcion.GetType().Name.ToUpper()
				Dim encontrado As Boolean = False

				' A key is chosen only when an enum name equals the exception's own type name,
				' ignoring case. For example, a FileNotFoundException gives
				' KeyMensajesErrorE.FileNotFoundException. A subclass with a different type name,
				' or a Nothing argument, falls back to Exception. Renaming a member that mirrors
				' an exception type silently sends that exception to Exception.
				For Each nombreClave As String In [Enum].GetNames(GetType(KeyMensajesErrorE))
					If (String.Equals(nombreClave.ToUpper(), nombreExcepcion)) Then
						valorRetorno = CType([Enum].Parse(GetType(KeyMensajesErrorE), nombreClave), KeyMensajesErrorE)
						encontrado = True
						Exit For
					End If
				Next

				If (encontrado = False) Then
					valorRetorno = KeyMensajesErrorE.Exception
				End If
			End If

			Return valorRetorno
		End Function

		''' <summary>
		''' Deja la clase sin error cargado
		''' </summary>
		Public Sub ErrorReset()
			' Unlike ErrorAdd(None), this leaves IsValid False and the entry type SuccessAudit. It
			' raises no ErrorsChanged. The stored FileInfo and Exception are kept, so the short
			' report still shows the old file name.
			campoErrorClave = KeyMensajesErrorE.None
			campoErrorDescripcionCorta = String.Empty
			campoErrorDescripcionMultilinea = String.Empty
			campoEventLogEntryType = EventLogEntryType.SuccessAudit
			campoIsValid = False
		End Sub

		''' <summary>
		''' Evento ErrorsChanged
		''' </summary>
		''' <remarks>
		''' !Bueno es lo que hay hasta ahora para cargar los errores 
		''' en esta clase. Os tenéis que fijar que es muy difícil 
		''' no se produzcan errores en el código. De ahíe 
		''' la importancia de esta clase.
		''' </remarks>
		Public Event ErrorsChanged As EventHandler(Of DataErrorsChangedEventArgs) Implements System.ComponentModel.INotifyDataErrorInfo.ErrorsChanged

		Public ReadOnly Property HasErrors As Boolean Implements System.ComponentModel.INotifyDataErrorInfo.HasErrors
			Get
				' Only the None key reports no errors. EventLogEntryType and IsValid play no part
				' here.
				If (Me.ErrorClave = KeyMensajesErrorE.None) Then
					Return False
				Else
					Return True
				End If

			End Get
		End Property

		Public ReadOnly Property HasWarning As Boolean
			Get
				' True only for the Warning entry type. ReadOnly uses Information, so it is not a
				' warning.
				If (Me.EventLogEntryType = Diagnostics.EventLogEntryType.Warning) Then
					Return True
				Else
					Return False
				End If

			End Get
		End Property

		''' <summary>
		''' Función de la interface  
		''' </summary>
		Public Function GetErrors(paramPropertyName As String) As IEnumerable Implements INotifyDataErrorInfo.GetErrors
			' paramPropertyName is ignored. Every property gets the same multiline text as its one
			' error, and no errors while the key is None.
			If (Me.HasErrors = False) Then
				Return Nothing
			End If
			Return New String() {Me.ErrorDescripcionMultilinea}
		End Function


#Region " IDisposable Support "

		Private campoDisposedValue As Boolean

		Public ReadOnly Property IsDisposed As Boolean
			Get
				Return campoDisposedValue
			End Get
		End Property

		' Este código lo agrega Visual Basic para implementar bien el patrón Disposable.
		Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
			If Not campoDisposedValue Then
				' Set first so that a second call does nothing.
				campoDisposedValue = True

				Me.campoErrorClave = KeyMensajesErrorE.None
				Me.campoErrorDescripcionMultilinea = Nothing
				Me.campoErrorDescripcionCorta = Nothing
				' Nothing gives EventLogEntryType the value 0, which is not one of its named
				' members (Error is 1).
				Me.campoEventLogEntryType = Nothing
				Me.campoIsValid = False

			End If
		End Sub

		' Visual Basic agrega este código para implementar bien el patrón Disposable.
		Public Sub Dispose() Implements IDisposable.Dispose
			' No cambie este código. Coloque el código de limpieza (Dispose) en Dispose(ByVal paramQuienMeLLama  As Boolean).
			Me.Dispose(True)
			' Dispose(True) holds all the cleanup, so nothing is left for a finalizer to do.
			GC.SuppressFinalize(Me)
		End Sub

#End Region

	End Class
End Namespace

Imports System.Web
Imports OBRIVIA.Configuration
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Localization
Imports OBRIVIA.Utilities
Imports OBRIVIA.Utilities.Extensions
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Web

'Esta clase, a groso modo, se encarga de logar los errores producidos por Ajax
'y de formatear el objeto jerror que es envíado en la respuesta parcial de la
'página en caso de error
''' <summary>
''' Clase utilizada para formatear el mensaje devuelto por el servidor a la página web al 
''' producirse un error cuando son ejectuadas operaciones por ajax.
''' </summary>
Public Class AjaxError

    ''' <summary>
    ''' Sent to the page as msgtype. Jerror defaults to ErrorMsg, so only the security and
    ''' warning builders set another value.
    ''' </summary>
    Public Enum EajaxExceptionType
        ErrorMsg
        SecurityMsg
        WarningMsg
    End Enum


    ''' <summary>
    ''' Llamada desde la carga de parciales. Trata la excepción 'LocalizedException', 
    ''' generalmente levantada desde una capa inferior
    ''' </summary>
    ''' <param name="ErrorTitle"></param>
    ''' <param name="Exception"></param>
    ''' <param name="Response"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function AjaxGenericException(ErrorTitle As String, Exception As LocalizedException, Response As HttpResponseBase) As Jerror
        ' A title carried by the exception replaces the caller's title.
        If (Not Exception.Title Is Nothing) Then
            ErrorTitle = Exception.Title
        End If

        ' Security errors go through AjaxSecurityException, which never logs and never exposes
        ' a stack trace. Warnings are logged as warnings, and every other severity is logged
        ' as an error.
        Select Case Exception.Severity
            Case LocalizedException.SeverityTypes.Warning
                AjaxGenericException = AjaxWarning(ErrorTitle, Exception.Message, Exception, Response)
            Case LocalizedException.SeverityTypes.SecurityError
                AjaxGenericException = AjaxSecurityException(ErrorTitle, Exception.Message, Response)
            Case Else
                AjaxGenericException = AjaxException(ErrorTitle, Exception, Response)
        End Select

        Return AjaxGenericException
    End Function

    ''' <summary>
    ''' Retorna un jerror, después de registrar los mensajes de error en el Log. Este método
    ''' se utiliza para tratar excepciones normales
    ''' </summary>
    ''' <param name="ErrorTitle"></param>
    ''' <param name="Exception"></param>
    ''' <param name="Response"></param>
    ''' <returns>La categoría del jerror no es inicializada</returns>
    ''' <remarks></remarks>
    Public Shared Function AjaxException(ErrorTitle As String, Exception As Exception, Response As HttpResponseBase) As Jerror
        Return AjaxMessageException(ErrorTitle, Exception.Message, Exception, Response)
    End Function

    ''' <summary>
    ''' Retorna un jerror, después de registrar los mensajes de error en el Log. 
    ''' </summary>
    ''' <param name="ErrorTitle">Título del error que será presentado en la página</param>
    ''' <param name="Exception">Mensaje que será presentado en la página</param>
    ''' <param name="ErrorMessage">Mensaje específico a incluir en la excepción</param>
    ''' <param name="Response"></param>
    ''' <returns></returns>
    ''' <remarks>La categoría del jerror no es inicializada</remarks>
    Public Shared Function AjaxMessageException(ErrorTitle As String, ErrorMessage As String, Exception As Exception, Response As HttpResponseBase) As Jerror
        Dim translator As New Translator
        Dim innerex As Exception
        Dim err As Jerror
        Dim msg As New System.Text.StringBuilder

        ' Inner messages are read starting from the first inner exception. The outer message
        ' is already passed in as ErrorMessage.
        innerex = Exception.InnerException


        ' The status code is set before the body is built, so every path of this method
        ' answers with 500.
        If (Not Response Is Nothing) Then
            Response.StatusCode = 500
        End If
        'Ojo. Se envían estos mensajes traducidos
        err = New Jerror With {
           .title = translator.Translate(ErrorTitle, eTranslation_Areas.Errors),
           .message = ErrorMessage,
           .stackTrace = Exception.StackTrace
      }

        'El siguiente ciclo, supuestamente extrae todos los mensajes resultantes de un error.
        'El mensaje asociado a una excepcion organizada por capas se va diluyendo en las capas inferiores.
        'La idea es llegar al evento asociado a la excepcion 
        While Not innerex Is Nothing
            ' Compared against the untranslated title and the raw message. Inner messages
            ' equal to either are left out to avoid repeating them. With inner messages "A"
            ' and "B", innermessage becomes "A", the separator, "B", the separator.
            If innerex.Message <> ErrorTitle And
               innerex.Message <> ErrorMessage Then
                msg.Append(innerex.Message & Resources.StringTable.CachedText158())
            End If
            innerex = innerex.InnerException
        End While

        'minimiza comentarios de error y evita mostrar errores y datos técnicos de .net a usuarios no administradores
        If (Not GlobalVars.ConfToken.UserSecurity.IsAdministrator AndAlso
        Config.AppSettings.Contains(Resources.StringTable.GetString600()) AndAlso
        Config.AppSettings(Resources.StringTable.GetString600()).Value.ToString.ToLower = Resources.StringTable.GetString601()) Then
            ' The stack trace and the inner exception messages are hidden for
            ' non-administrators.
            err.stackTrace = Resources.StringTable.CachedText56()
            err.innermessage = Resources.StringTable.CachedText56()
        Else
            err.innermessage = msg.ToString
        End If
        'Registra la excepción en el log
        LogMessage(Exception, True)
        Return err
    End Function

    ''' <summary>
    ''' Retorna un jerror. Este método
    ''' se utiliza para tratar excepciones de tipo 'SecurityException'
    ''' </summary>
    ''' <param name="ErrorTitle"></param>
    ''' <param name="Message"></param>
    ''' <param name="Response"></param>
    ''' <returns>La categoría del jerror</returns>
    ''' <remarks></remarks>
    Public Shared Function AjaxSecurityException(ErrorTitle As String, Message As String, Response As HttpResponseBase) As Jerror
        Dim translator As New Translator


        ' Status 500 matches the other builders, so the client script treats every case as a
        ' failure.
        If (Not Response Is Nothing) Then
            Response.StatusCode = 500
        End If
        'Ojo. Se envían estos mensajes traducidos
        Return New Jerror With {
           .title = translator.Translate(ErrorTitle, eTranslation_Areas.Errors),
           .message = translator.Translate(Message, eTranslation_Areas.Errors),
           .stackTrace = Resources.StringTable.CachedText56(),
           .msgtype = EajaxExceptionType.SecurityMsg
      }

    End Function

    ''' <summary>
    ''' Retorna un jerror con el avdertencia, después de registrar el mensaje en el Log 
    ''' siempre y cuando el mensaje venga acompañado de una excepción
    ''' </summary>
    ''' <param name="WarningTitle"></param>
    ''' <param name="Message"></param>
    ''' <returns>La categoría del jerror es WarningMessage</returns>
    ''' <remarks></remarks>
    Public Shared Function AjaxWarning(WarningTitle As String, Message As String, Exception As Exception, Response As HttpResponseBase) As Jerror
        Dim msg As New System.Text.StringBuilder
        Dim translator As New Translator
        Dim err As Jerror
        Dim innerex As Exception

        If (Not Response Is Nothing) Then
            Response.StatusCode = 500
        End If
        ' Both branches start from the same translated object. The exception branch only adds
        ' inner messages and the real stack trace.
        If (Exception Is Nothing) Then
            'Ojo. Se envían estos mensajes traducidos
            err = New Jerror With {
               .title = translator.Translate(WarningTitle, eTranslation_Areas.Errors),
               .message = translator.Translate(Message, eTranslation_Areas.Errors),
               .stackTrace = Resources.StringTable.CachedText56(),
               .msgtype = EajaxExceptionType.WarningMsg
          }
        Else
            'Ojo. Se envían estos mensajes traducidos
            err = New Jerror With {
               .title = translator.Translate(WarningTitle, eTranslation_Areas.Errors),
               .message = translator.Translate(Message, eTranslation_Areas.Errors),
               .stackTrace = Resources.StringTable.CachedText56(),
               .msgtype = EajaxExceptionType.WarningMsg
          }
            innerex = Exception.InnerException
            'El siguiente ciclo, supuestamente extrae todos los mensajes resultantes de un error.
            'El mensaje asociado a una excepcion organizada por capas se va diluyendo en las capas inferiores.
            'La idea es llegar al evento asociado a la excepcion 
            While Not innerex Is Nothing
                ' Unlike AjaxMessageException, inner messages are not filtered here, so
                ' duplicates of the title or message do appear.
                msg.Append(innerex.Message & Resources.StringTable.CachedText158())
                innerex = innerex.InnerException
            End While

            err.stackTrace = Exception.StackTrace
        End If

        'minimiza comentarios de error y evita mostrar errores y datos técnicos de .net a usuarios no administradores
        If (Not GlobalVars.ConfToken.UserSecurity.IsAdministrator AndAlso
        Config.AppSettings.Contains(Resources.StringTable.GetString600()) AndAlso
        Config.AppSettings(Resources.StringTable.GetString600()).Value.ToString.ToLower = Resources.StringTable.GetString601()) Then
            err.stackTrace = Resources.StringTable.CachedText56()
            err.innermessage = Resources.StringTable.CachedText56()
        Else
            err.innermessage = msg.ToString
        End If

        'Registra la excepción en el log
        LogMessage(Exception, False)

        Return err
    End Function

    ''' <summary>
    ''' Método utilizado para resgitrar el mensaje en el log
    ''' </summary>
    ''' <param name="Exception"></param>
    ''' <param name="IsError"></param>
    ''' <remarks></remarks>
    Private Shared Sub LogMessage(Exception As Exception, IsError As Boolean)
        ' Logging must never replace the error being reported, so every failure here is
        ' swallowed.
        Try
            Dim ParamValue As String = Resources.StringTable.CachedText177()

            ' If the setting is missing or unreadable, the default value assigned above is
            ' kept.
            Try
                ParamValue = Config.AppSettings(Resources.StringTable.CachedText178()).Value
            Catch ex As Exception
            End Try

            If IsError Then
                Util.LogError(Exception.ToString, ParamValue)
            Else
                Util.LogWarning(Exception.ToString, ParamValue)
            End If

        Catch ex As Exception
        End Try
    End Sub

End Class

''' <summary>
''' Public fields are serialized as they are into the AJAX response, so renaming one changes
''' what the page script receives.
''' </summary>
Public Class Jerror
    Public title As String
    Public message As String
    Public stackTrace As String
    ''' <summary>
    ''' Starts from this value so the builders can leave it unset without producing Nothing.
    ''' </summary>
    Public innermessage As String = Resources.StringTable.CachedText56()
    Public msgtype As AjaxError.EajaxExceptionType = AjaxError.EajaxExceptionType.ErrorMsg
End Class

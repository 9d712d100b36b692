Imports Microsoft.Win32 'Registro

Module Funciones
    Public VersionAPP As Decimal = 1.0
    Public Const APP_NAME_STR As String = "MT Sheet Manager"
    Public ConexionInternet As Boolean
    Public DiasREstantes As Double
    Public CtrlActivados As Boolean
    Public RutaCoreData As String = My.Settings.RutaCoreData
    Public CodMaqStr As String = ""
    Public ArgumentoAyuda As String = ""
    Public RequerirActivacion As String = ""
    Public VersionAppServidor As String = ""
    Public MensajeActualizacion As String = ""
    Public UrlCompra As String = ""
    Public UrlHome As String = ""
    Public ExisteActualizacion As Boolean = False
    Public Str_id_activacion As String = ""
    Public Str_id_producto As String = "00000-00000-00000-00000-00000"

    Public RecargarHojasOnClic As Boolean = True
    Public VersionEntregaAPP As String = "-1"

    ''' <summary>
    ''' Lee datos del registro de Windows creando las claves si no existen
    ''' </summary>
    ''' <param name="ValorClave"></param>
    ''' <param name="NombreModulo"></param>
    ''' <param name="NombreValor"></param>
    ''' <param name="ValorDefecto">Este valor se devuelve si la clave no existe</param>
    ''' <returns></returns>
    Public Function LeerRegistroData(ValorClave, NombreModulo, NombreValor, ValorDefecto)
        Dim Result

        ' GetValue returns Nothing only when the subkey is missing. A missing value under an
        ' existing key returns ValorDefecto instead.
        Result = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\" & ValorClave & "\" & NombreModulo, NombreValor, ValorDefecto)

        If Result Is Nothing Then
            ' The subkey is created and seeded with the default, then read back, so the next call
            ' finds a stored value.
            My.Computer.Registry.CurrentUser.CreateSubKey("Software\" & ValorClave & "\" & NombreModulo).Close()
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\" & ValorClave & "\" & NombreModulo, NombreValor, ValorDefecto)
            Result = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\" & ValorClave & "\" & NombreModulo, NombreValor, ValorDefecto)
        End If
        LeerRegistroData = Result

    End Function

    ''' <summary>
    ''' Escribe datos en el registro de Windows creando las claves si no existen
    ''' </summary>
    ''' <param name="ValorClave"></param>
    ''' <param name="NombreModulo"></param>
    ''' <param name="NombreValor"></param>
    ''' <param name="ValorAEscribir"></param>
    Public Sub EscribirRegistroData(ValorClave, NombreModulo, NombreValor, ValorAEscribir)
        ' CreateSubKey opens the key if it exists, so this works on both first and later writes.
        My.Computer.Registry.CurrentUser.CreateSubKey("Software\" & ValorClave & "\" & NombreModulo).Close()
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\" & ValorClave & "\" & NombreModulo, NombreValor, ValorAEscribir)
    End Sub

    ''' <summary>
    ''' Borra un valor concreto del registro de Windows
    ''' </summary>
    ''' <param name="ValorClave"></param>
    ''' <param name="NombreModulo"></param>
    ''' <param name="NombreValor"></param>
    Public Sub BorrarRegistroData(ValorClave, NombreModulo, NombreValor)
        Using localKey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\" & ValorClave & "\" & NombreModulo, True)
            ' A missing subkey is skipped silently. A missing value under an existing key makes
            ' DeleteValue throw.
            If localKey IsNot Nothing Then
                localKey.DeleteValue(NombreValor)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Extrae un VALOR ENTRE ''' [Tag] <b>VALOR</b> ''' [/Tag]
    ''' </summary>
    ''' <param name="LVal">Cadena donde buscar</param>
    ''' <param name="LWord">Palabra clave</param>
    ''' <returns>Devuelve el contenido de la cadena buscada</returns>
    Public Function Valfdb(ByVal LVal As String, ByVal LWord As String) As String

        Dim retval As String = String.Empty
        Dim startpos As Integer = 0
        Dim endpos As Integer = 0
        Dim wordlen As Integer = 0

        startpos = LVal.IndexOf("[" & LWord & "]")
        endpos = LVal.IndexOf("[/" & LWord & "]")
        wordlen = endpos - startpos

        ' A tag starting before index 3 yields an empty result. A missing tag (IndexOf -1) or a
        ' closing tag that comes first also yields an empty result.
        If ((startpos > 2) AndAlso (endpos > startpos)) Then
            ' For a one-letter tag, "xyz[a]42[/a]" gives startpos 3, endpos 8 and wordlen 5, so
            ' Substring(6, 2) returns "42".
            retval = LVal.Substring(startpos + 3, wordlen - 3)
        End If

        If Not String.IsNullOrEmpty(retval) Then
            Return retval
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Devuelve un  string desde la url solicitada
    ''' </summary>
    ''' <param name="URL"></param>
    ''' <returns></returns>
    Public Function WRequest(ByVal URL As String) As String
        Dim responseData As String = ""
        ' The key is added with "&", so URL must already carry a query string, or the key ends up
        ' in the path.
        Dim urlT As String = URL & "&cdxau=<ACCESS_KEY>"
        Try
            Dim hwrequest As Net.HttpWebRequest = Net.WebRequest.Create(urlT)
            hwrequest.Accept = "*/*"
            hwrequest.AllowAutoRedirect = True
            hwrequest.UserAgent = "http_requester/0.1"
            ' The timeout is 60000 ms, which is 60 seconds.
            hwrequest.Timeout = 60000
            hwrequest.Method = "GET"
            ' Any status other than OK leaves responseData empty.
            Dim hwresponse As Net.HttpWebResponse = hwrequest.GetResponse()
            If hwresponse.StatusCode = Net.HttpStatusCode.OK Then
                Dim responseStream As IO.StreamReader =
                  New IO.StreamReader(hwresponse.GetResponseStream())
                responseData = responseStream.ReadToEnd()
            End If
            hwresponse.Close()
        Catch ex As Net.WebException
            '"No hay conexión, inténtelo más tarde"
            responseData = ex.Message
        End Try
        Return responseData
    End Function

    ''' <summary>
    ''' Si es la primera vez que se ejecuta Excel, no existe el valor "UI Theme" en el registro y devuelve nothing.
    ''' </summary>
    ''' <returns></returns>
    Public Function ObtenerTemaOffice() As String
        ' Only the Office 16.0 settings path is read.
        Dim LlaveOfficeTheme As String = "Software\Microsoft\Office\16.0\Common" ' Ruta API de HKEY_CURRENT_USER
        Dim ValorTema As String = "UI Theme"  ' Nombre de la clave del registro

        Try
            ' Abre la clave de registro en modo de solo lectura
            Using localKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(LlaveOfficeTheme)
                If localKey IsNot Nothing AndAlso localKey.GetValue(ValorTema) IsNot Nothing Then

                    ' Convertir el valor del registro (que es un Entero/DWORD) a Integer
                    Dim TemaInt As Integer = Convert.ToInt32(localKey.GetValue(ValorTema))

                    ' Mapeo de valores de UI Theme (se pueden simplificar los códigos que representan el mismo color)
                    Select Case TemaInt
                        ' Codes 0 and 7 both map to the same colourful theme.
                        Case 0, 7
                            Return "Multicolor"
                        Case 3
                            Return "Gris Oscuro"
                        Case 4
                            Return "Negro"
                        Case 5
                            Return "Blanco"
                        Case 6
                            ' El valor 6 puede indicar "Usar la configuración predeterminada del sistema".
                            Return ObtenerTemaPorDefectoDelSistema()
                        Case Else
                            Return "Desconocido"
                    End Select
                Else
                    ' La clave del registro no existe (poco probable si Office se ha iniciado al menos una vez)
                    Return "No especificado (Usa Multicolor por defecto)"
                End If
            End Using

        Catch ex As Exception
            ' Muestra error si no se puede acceder al registro (por ejemplo, permisos)
            Return "Error al leer el registro: " & ex.Message
        End Try
    End Function

    Private Function ObtenerTemaPorDefectoDelSistema() As String

        Try
            Dim RegistroTema As String = "Software\Microsoft\Windows\CurrentVersion\Themes\Personalize"
            Using localKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(RegistroTema)
                If localKey IsNot Nothing AndAlso localKey.GetValue("AppsUseLightTheme") IsNot Nothing Then
                    Dim UseLightTheme As Integer = Convert.ToInt32(localKey.GetValue("AppsUseLightTheme"))
                    ' Only 1 means light. Any other stored value is reported as dark.
                    If UseLightTheme = 1 Then
                        Return "Configuración del Sistema (Blanco)"
                    Else
                        Return "Configuración del Sistema (Negro)"
                    End If
                End If
            End Using
        Catch
        End Try

        Return "Configuración del Sistema" ' Respuesta general si no se pudo determinar
    End Function

End Module

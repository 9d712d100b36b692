' Stand-in for the licence server, not the real one: it answers the add-in's licence calls on loopback
' and always refuses (no code activates, no licence is transferred, the status is "not activated").

''' <summary>Un servidor HTTP en esta máquina que contesta cada página con lo que diga responder.</summary>
Public Class ServidorLocal
    Implements IDisposable

    Private ReadOnly oyente As New HttpListener()
    Private ReadOnly responder As Func(Of String, String)
    ''' <summary>Las direcciones pedidas, en orden.</summary>
    Public ReadOnly Property Pedidos As New List(Of String)

    Public Sub New(prefijo As String, responder As Func(Of String, String))
        Me.responder = responder
        oyente.Prefixes.Add(prefijo)
        oyente.Start()
        oyente.BeginGetContext(AddressOf Atender, Nothing)
    End Sub

    Private Sub Atender(resultado As IAsyncResult)
        Dim contexto As HttpListenerContext
        Try
            contexto = oyente.EndGetContext(resultado)
        Catch ex As Exception When TypeOf ex Is HttpListenerException OrElse TypeOf ex Is ObjectDisposedException
            Return
        End Try
        oyente.BeginGetContext(AddressOf Atender, Nothing)
        SyncLock Pedidos
            Pedidos.Add(contexto.Request.Url.PathAndQuery)
        End SyncLock
        Dim texto = responder(IO.Path.GetFileName(contexto.Request.Url.AbsolutePath))
        contexto.Response.StatusCode = If(texto Is Nothing, 404, 200)
        Dim datos = Text.Encoding.UTF8.GetBytes(If(texto, ""))
        contexto.Response.OutputStream.Write(datos, 0, datos.Length)
        contexto.Response.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oyente.Close()
    End Sub
End Class

Public Module ServidorDeLicencias
    ''' <summary>El servidor de licencias que todo lo rechaza, en el prefijo dado (p. ej. http://127.0.0.1:8931/).</summary>
    Public Function Iniciar(prefijo As String) As ServidorLocal
        Return New ServidorLocal(prefijo, Function(pagina) Rechazo(pagina, prefijo))
    End Function

    Private Function Rechazo(pagina As String, prefijo As String) As String
        Select Case pagina
            Case "sm_count_act.php"
                Return "-3"
            Case "sm_activar_pc.php", "sm_rescatar_lic.php", "sm_trans_lic.php"
                Return "0"
            Case "sm_ver_trans_lic.php"
                Return "-1"
            Case "sm_ver_x.php"
                Return "MT:[E]-1[/E][V]1.0[/V][C]" & prefijo & "comprar[/C][H]" & prefijo & "[/H]"
        End Select
        Return Nothing
    End Function
End Module

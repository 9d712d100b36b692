' Stand-in for Windows' WMI (GetObject("winmgmts:...")), not the real service: this machine's system disk
' (its serial is the machine id), its partition and its logical disk C:, and the two query forms that are
' sent: SELECT * FROM clase, and ASSOCIATORS OF {clase.DeviceID="..."} WHERE AssocClass = asociación.
' It lives in the global namespace, so an unqualified GetObject binds to it, and it also creates Windows'
' ProgramFilesDir value ("C:\Program Files") when it is missing.

Public Module Wmi
    Public Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
        If PathName Is Nothing OrElse Not PathName.StartsWith("winmgmts:", StringComparison.OrdinalIgnoreCase) Then
            Return Interaction.GetObject(PathName, [Class])
        End If
        Const CLAVE As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion"
        If String.IsNullOrEmpty(CStr(Registry.GetValue(CLAVE, "ProgramFilesDir", Nothing))) Then
            Registry.SetValue(CLAVE, "ProgramFilesDir", "C:\Program Files")
        End If
        Return New ServicioWmi()
    End Function
End Module

''' <summary>Una instancia de una clase de WMI, con las instancias asociadas a ella por cada asociación.</summary>
Public Class ObjetoWmi
    Public Sub New(clase As String, DeviceID As String, Optional SerialNumber As String = Nothing)
        Me.Clase = clase
        Me.DeviceID = DeviceID
        Me.SerialNumber = SerialNumber
    End Sub

    Public ReadOnly Property Clase As String
    Public ReadOnly Property DeviceID As String
    Public ReadOnly Property SerialNumber As String
    Friend ReadOnly Property Asociados As New Dictionary(Of String, List(Of ObjetoWmi))

    Friend Sub Asociar(asociacion As String, otro As ObjetoWmi)
        If Not Asociados.ContainsKey(asociacion) Then Asociados(asociacion) = New List(Of ObjetoWmi)
        Asociados(asociacion).Add(otro)
    End Sub
End Class

Public Class ServicioWmi
    Private ReadOnly objetos As New List(Of ObjetoWmi)

    Public Sub New()
        Dim idMaquina As String = If(IO.File.Exists("/etc/machine-id"), IO.File.ReadAllText("/etc/machine-id").Trim(), Environment.MachineName)
        Dim disco As New ObjetoWmi("Win32_DiskDrive", "\\.\PHYSICALDRIVE0", idMaquina)
        Dim particion As New ObjetoWmi("Win32_DiskPartition", "Disk #0, Partition #0")
        Dim unidad As New ObjetoWmi("Win32_LogicalDisk", "C:")
        disco.Asociar("Win32_DiskDriveToDiskPartition", particion)
        particion.Asociar("Win32_LogicalDiskToPartition", unidad)
        objetos.AddRange({disco, particion, unidad})
    End Sub

    Public Function ExecQuery(consulta As String) As Object
        Dim seleccion = Regex.Match(consulta, "^SELECT \* FROM (\w+)$", RegexOptions.IgnoreCase)
        If seleccion.Success Then Return objetos.Where(Function(o) o.Clase = seleccion.Groups(1).Value).ToList()
        Dim asociados = Regex.Match(consulta, "^ASSOCIATORS OF \{(\w+)\.DeviceID=""(.*)""\} WHERE AssocClass = (\w+)$", RegexOptions.IgnoreCase)
        If Not asociados.Success Then Throw New ArgumentException("Consulta no válida: " & consulta)
        Dim origen = objetos.FirstOrDefault(Function(o) o.Clase = asociados.Groups(1).Value AndAlso
                                                o.DeviceID = asociados.Groups(2).Value.Replace("\\", "\"))
        Dim resultado As List(Of ObjetoWmi) = Nothing
        If origen Is Nothing OrElse Not origen.Asociados.TryGetValue(asociados.Groups(3).Value, resultado) Then Return New List(Of ObjetoWmi)
        Return resultado
    End Function
End Class

' Stands in for SQL-DMO (SQLServer2, BackupDevices, BackupDevice, Backup2 and their enums): only
' what the program's backup calls. The backup is a BACKUP DATABASE ... TO DISK sent over
' System.Data.SqlClient to the server that Connect opened. Errors come back as SQL-DMO gives them:
' a COMException whose code is &H80040000 plus the server's error number (3201, "cannot open
' backup device", gives -2147218303).
Imports System.Runtime.InteropServices

Public Enum SQLDMO_DEVICE_TYPE
    SQLDMODevice_DiskDump = 2
End Enum

Public Enum SQLDMO_BACKUP_TYPE
    SQLDMOBackup_Database = 0
End Enum

Friend Module modSQLDMO
    Friend Function gFunErroDMO(ByVal vNumero As Integer, ByVal vMensagem As String) As COMException
        Return New COMException("[SQL-DMO]" & vMensagem, &H80040000 + vNumero)
    End Function
End Module

''' <summary>
''' A backup device: a name that Backup2.Devices refers to and the file it stands for.
''' </summary>
Public Class BackupDevice
    Public Property Type As SQLDMO_DEVICE_TYPE
    Public Property Name As String = ""
    Public Property PhysicalLocation As String = ""
End Class

''' <summary>
''' The backup devices registered on this connection, by name.
''' </summary>
Public Class BackupDevices
    Private ReadOnly mLista As New Dictionary(Of String, BackupDevice)(StringComparer.OrdinalIgnoreCase)

    Public Sub Add(ByVal vDevice As BackupDevice)
        mLista(vDevice.Name) = vDevice
    End Sub

    Public Sub Remove(ByVal vNome As String)
        mLista.Remove(vNome)
    End Sub

    ' The list is kept here, not read from the server, so it is always current.
    Public Sub Refresh()
    End Sub

    Friend Function gFunPegaDevice(ByVal vNome As String) As BackupDevice
        Dim vDevice As BackupDevice = Nothing
        If Not mLista.TryGetValue(vNome, vDevice) Then
            Throw gFunErroDMO(3206, "No entry in sysdevices for backup device '" & vNome & "'. Update sysdevices and rerun statement.")
        End If
        Return vDevice
    End Function
End Class

Public Class SQLServer2
    Private ReadOnly mDevices As New BackupDevices
    Friend mConexao As SqlConnection

    Public ReadOnly Property BackupDevices As BackupDevices
        Get
            Return mDevices
        End Get
    End Property

    ''' <summary>
    ''' Logs in to vServidor with SQL Server authentication.
    ''' </summary>
    Public Sub Connect(ByVal vServidor As String, ByVal vLogin As String, ByVal vSenha As String)
        Dim vConStr As New SqlConnectionStringBuilder
        vConStr.DataSource = vServidor
        vConStr.UserID = vLogin
        vConStr.Password = vSenha
        Close()
        mConexao = New SqlConnection(vConStr.ConnectionString)
        Try
            mConexao.Open()
        Catch ex As SqlException
            mConexao = Nothing
            Throw gFunErroDMO(ex.Number, ex.Message)
        End Try
    End Sub

    Public Sub Close()
        If mConexao IsNot Nothing Then
            mConexao.Close()
            mConexao = Nothing
        End If
    End Sub
End Class

Public Class Backup2
    Public Property Action As SQLDMO_BACKUP_TYPE
    Public Property Database As String = ""
    ''' <summary>
    ''' Device names, "[a],[b]" or a single bare name.
    ''' </summary>
    Public Property Devices As String = ""
    Public Property BackupSetDescription As String = ""
    Public Property BackupSetName As String = ""

    ''' <summary>
    ''' Backs up the whole database Database to the files of the devices named in Devices.
    ''' </summary>
    Public Sub SQLBackup(ByVal vServidor As SQLServer2)
        If vServidor Is Nothing OrElse vServidor.mConexao Is Nothing Then
            Throw gFunErroDMO(0, "The SQLServer object must be connected before it can be used.")
        End If

        Dim vCmd As New SqlCommand
        Dim vSQL As String = "BACKUP DATABASE @Banco TO "
        Dim vInd As Integer = 0
        vCmd.Parameters.AddWithValue("@Banco", Database)
        For Each vNome As String In Devices.Split(","c)
            vNome = vNome.Trim.TrimStart("["c).TrimEnd("]"c)
            If vNome = "" Then Continue For
            If vInd > 0 Then vSQL &= ", "
            vSQL &= "DISK = @Disco" & vInd
            vCmd.Parameters.AddWithValue("@Disco" & vInd, vServidor.BackupDevices.gFunPegaDevice(vNome).PhysicalLocation)
            vInd += 1
        Next
        vSQL &= " WITH NAME = @Nome, DESCRIPTION = @Descricao"
        vCmd.Parameters.AddWithValue("@Nome", BackupSetName)
        vCmd.Parameters.AddWithValue("@Descricao", BackupSetDescription)

        vCmd.CommandText = vSQL
        vCmd.Connection = vServidor.mConexao
        vCmd.CommandTimeout = 0
        Try
            vCmd.ExecuteNonQuery()
        Catch ex As SqlException
            Throw gFunErroDMO(ex.Number, ex.Message)
        End Try
    End Sub
End Class

Imports System.Collections.Generic
Imports rdjInterface

''' <summary>The host's part as a test plays it: settings kept in memory and a fixed mixer handle.</summary>
Public Class TestHost
    Implements IHost

    ReadOnly Settings As New Dictionary(Of String, String)

    Public Function GetSetting(pluginName As String, key As String, defaultValue As String) As String Implements IHost.GetSetting
        Dim value As String = Nothing
        Return If(Settings.TryGetValue(pluginName & "/" & key, value), value, defaultValue)
    End Function

    Public Sub SaveSetting(pluginName As String, key As String, value As String) Implements IHost.SaveSetting
        Settings(pluginName & "/" & key) = value
    End Sub

    Public ReadOnly Property MainMixerHandle As Integer Implements IHost.MainMixerHandle
        Get
            Return 77
        End Get
    End Property
End Class

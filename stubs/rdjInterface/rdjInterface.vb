' Stand-in for the host's plug-in interface assembly (namespace rdjInterface), which can't be had
' here: only the members that the DSP plug-in and the host stand-in use.
Imports System.Collections.Generic

''' <summary>What the host calls on a plug-in.</summary>
Public Interface IPlugin
    ReadOnly Property PluginName As String
    ReadOnly Property PluginTitle As String
    ReadOnly Property PluginDescription As String
    ReadOnly Property PluginVersion As String
    ReadOnly Property PluginZone As Integer
    ReadOnly Property NotifyOnTrackChange As Boolean
    ReadOnly Property NotifyOnUIChange As Boolean
    ReadOnly Property NotifyOnPlaylistChange As Boolean
    ReadOnly Property HasActions As Boolean
    Sub ShowMain()
    Sub ShowConfig()
    Sub ShowAbout()
    Sub ReloadLanguage()
    Sub ReloadCategories()
    Sub TrackChanged(dtr As SongData)
    Sub PlaylistChanged()
    Sub AutoDJStateChanged(newState As Boolean)
    Sub AssistedStateChanged(newState As Boolean)
    Sub InputStateChanged(newState As Boolean)
    Function AvailableActions() As List(Of EventAction)
    Function RunAction(actionName As String, args() As String) As Boolean
End Interface

''' <summary>What a plug-in calls on the host.</summary>
Public Interface IHost
    Function GetSetting(pluginName As String, key As String, defaultValue As String) As String
    Sub SaveSetting(pluginName As String, key As String, value As String)
    ReadOnly Property MainMixerHandle As Integer
End Interface

''' <summary>A track as the host passes it.</summary>
Public Class SongData
    Public Property Artist As String = ""
    Public Property Title As String = ""

    ''' <summary>The title text: artist and title, or the title alone when there is no artist.</summary>
    Public Overrides Function ToString() As String
        Return If(Artist = "", Title, Artist & " - " & Title)
    End Function
End Class

''' <summary>An action a plug-in offers for the host's events.</summary>
Public Class EventAction
End Class

''' <summary>An id with a name.</summary>
Public Class TableData
    Public Property TableID As Integer
    Public Property TableName As String

    Public Sub New(id As Integer, name As String)
        TableID = id
        TableName = name
    End Sub

    Public Overrides Function ToString() As String
        Return TableName
    End Function
End Class

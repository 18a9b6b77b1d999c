Imports System.Collections.Generic
Imports Un4seen.Bass.AddOn.WaDsp
''' <summary>
''' State shared by DspPlugin and FormDsp: the host, the plug-in's names, the track now playing,
''' the running chain and the DSP plug-ins found in the Plugins folder.
''' </summary>
Module Var
    Public MyHost As rdjInterface.IHost
    Public PluginFileName As String
    Public PluginName As String
    Public NowPlaying As rdjInterface.SongData
    ''' <summary>
    ''' The running processors in chain order: TableID is the BASS WADSP handle, TableName the file name.
    ''' </summary>
    Public DspChain As New List(Of rdjInterface.TableData)
    Public DspAllPlugins As New List(Of WINAMP_DSP)
End Module

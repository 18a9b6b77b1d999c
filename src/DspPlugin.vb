' Adapter between the host application and DSP plugins loaded through the BASS WaDsp add-on.
' Initialize stores the host in shared Var state and captures the process main window handle. It
' then loads and initialises the WaDsp library against that window and has a hidden FormDsp find
' plugins, list them and build the chain, before replacing the form with a fresh instance.
' TrackChanged records the now-playing song and passes its title to the DSP plugin whose handle is
' held in Pluginhandle. Most other interface members return fixed values or do nothing.
Imports System.Collections.Generic
Imports rdjInterface
Imports System.Reflection
Imports System.Windows.Forms
Imports Un4seen.Bass.AddOn.WaDsp
Public Class DspPlugin
    Implements IPlugin
    ' Storage for all events
    ReadOnly myEvents As List(Of EventAction) = New List(Of EventAction)()
    ''' <summary>
    ''' Initialize uses this instance for discovery and then replaces it, so ShowMain displays the
    ''' replacement.
    ''' </summary>
    Private fdsp As New FormDsp
    ''' <summary>
    ''' Main window handle of the host process, passed to BASS_WADSP_Init.
    ''' </summary>
    Public Shared Win As IntPtr
    ''' <summary>
    ''' Zero means no DSP plugin handle is set; TrackChanged skips the title update in that case.
    ''' </summary>
    Public Shared Pluginhandle As Integer = 0
    Public Shared Dsphandle As Integer = 0
    Public Shared Plugins As List(Of Un4seen.Bass.AddOn.WaDsp.WINAMP_DSP)

#Region " My Properties "

    Private ReadOnly Property PluginName() As String Implements IPlugin.PluginName
        Get
            Return "DSP"
        End Get
    End Property

    Private ReadOnly Property PluginTitle() As String Implements IPlugin.PluginTitle
        Get
            Return "DSP"
        End Get
    End Property

    Private ReadOnly Property PluginDescription() As String Implements IPlugin.PluginDescription
        Get
            Return "Use Winamp DSP plugins in RadioDJ"
        End Get
    End Property

    Private ReadOnly Property PluginVersion() As String Implements IPlugin.PluginVersion
        Get
            Return "2.0"
        End Get
    End Property

    Private ReadOnly Property PluginZone() As Integer Implements IPlugin.PluginZone
        Get
            Return 0
        End Get
    End Property

    Private ReadOnly Property NotifyOnTrackChange() As Boolean Implements IPlugin.NotifyOnTrackChange
        Get
            ' Return TRUE if your plugin wants to be notified when a new track starts playing.
            Return True
        End Get
    End Property
    Private ReadOnly Property NotifyOnUIChange() As Boolean Implements IPlugin.NotifyOnUIChange
        Get
            ' Return TRUE if your plugin wants to be notified about TextID changes
            Return False
        End Get
    End Property
    Private ReadOnly Property NotifyOnPlaylistChange() As Boolean Implements IPlugin.NotifyOnPlaylistChange
        Get
            ' Return TRUE if your plugin wants to be notified about playlist changes
            Return False
        End Get
    End Property
    Private ReadOnly Property HasActions() As Boolean Implements IPlugin.HasActions
        Get
            ' Return TRUE if your plugin can be used for Event Actions in RadioDJ
            Return False
        End Get
    End Property

#End Region
    Private Sub PluginShowMain() Implements IPlugin.ShowMain
        ' Make the GUI visible
        fdsp.Show()
    End Sub

    Private Sub PluginShowConfig() Implements IPlugin.ShowConfig
        ' Nothing to configure.
        MsgBox("This plugin has no config interface.", vbInformation, Var.PluginFileName)
    End Sub

    ''' <summary>
    ''' A new About form is created on every call and shown non-modally; TopMost keeps it above the
    ''' host's windows.
    ''' </summary>
    Private Sub PluginShowAbout() Implements IPlugin.ShowAbout
        Dim frmABOUT As About = New About
        frmABOUT.TopMost = True
        frmABOUT.Show()
    End Sub

    Private Sub PluginReloadLanguage() Implements IPlugin.ReloadLanguage
        MessageBox.Show("Reload !")
    End Sub

    Private Sub PluginReloadCategories() Implements IPlugin.ReloadCategories
    End Sub

#Region "Events Subs"

    ''' <summary>
    ''' Order matters: the host and names go into Var first, and the WaDsp library is loaded and
    ''' initialised before the form searches for plugins and builds the chain.
    ''' </summary>
    Public Sub Initialize(ByVal host As rdjInterface.IHost)

#Region "LShell"

        Var.MyHost = host

        ' The assembly's simple name, used as the caption of the ShowConfig message box.
        Var.PluginFileName = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
        Var.PluginName = Me.PluginName()
        ' If the process has no main window, this is IntPtr.Zero.
        Win = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
        BassWaDsp.LoadMe()
        BassWaDsp.BASS_WADSP_Init(Win)
        fdsp.Hide()
        fdsp.FindDspPlugins()
        fdsp.GetPluginsList()
        fdsp.CreateDspChain()
        ' The form that ran discovery is dropped without ever being shown.
        fdsp = New FormDsp


#End Region
    End Sub
    ''' <summary>
    ''' NowPlaying is updated on every track change, even when no DSP plugin handle is set.
    ''' </summary>
    Private Sub TrackChanged(ByVal dtr As SongData) Implements IPlugin.TrackChanged
        Var.NowPlaying = dtr
        If Pluginhandle = 0 Then

        Else
            ' The title comes from SongData.ToString.
            BassWaDsp.BASS_WADSP_SetSongTitle(Pluginhandle, dtr.ToString)
        End If
    End Sub

    Private Sub PlaylistChanged() Implements IPlugin.PlaylistChanged

    End Sub

    Private Sub AutoDJStateChanged(ByVal newState As Boolean) Implements IPlugin.AutoDJStateChanged

    End Sub

    Private Sub AssistedStateChanged(ByVal newState As Boolean) Implements IPlugin.AssistedStateChanged

    End Sub

    Private Sub InputStateChanged(ByVal newState As Boolean) Implements IPlugin.InputStateChanged

    End Sub

#End Region

    Private Function AvailableActions() As List(Of EventAction) Implements IPlugin.AvailableActions
        Return myEvents
    End Function

    Function LoadGUI() As UserControl
        Return Nothing
    End Function

    ''' <summary>
    ''' Always reports failure, which matches HasActions returning False.
    ''' </summary>
    Private Function RunAction(ByVal actionName As String, ByVal args() As String) As Boolean Implements IPlugin.RunAction
        Return False
    End Function

    Sub AddTrack2Plugin(ByVal trackID As Integer, ByVal triggerOn As Long, Optional ByVal position As Integer = -1)
    End Sub


    Sub AddTrack2Plugin(ByVal trackData As SongData, ByVal triggerOn As Long, Optional ByVal position As Integer = -1)
    End Sub

    Sub KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    End Sub

End Class

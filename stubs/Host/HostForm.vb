' Stand-in for the radio automation host program, which can't be had here: it does the host's
' part for the DSP plug-in and no more. It keeps the plug-ins' settings in Host.settings beside
' Host.exe, creates the plug-in, hands it itself as the IHost and calls it through IPlugin.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports rdjInterface

Public Class HostForm
    Inherits Form
    Implements IHost

    ''' <summary>No mixer runs here, so the main mixer's handle is a fixed number.</summary>
    Const MixerHandle As Integer = 1000
    ReadOnly SettingsFile As String = Path.Combine(Application.StartupPath, "Host.settings")
    ''' <summary>One value per plug-in and key, saved as lines: plug-in, key and value split by tabs.</summary>
    ReadOnly Settings As New Dictionary(Of String, String)
    ReadOnly Plugin As IPlugin
    ReadOnly TxtSong As New TextBox With {.Width = 260}

    Shared Sub Main()
        Application.Run(New HostForm)
    End Sub

    Sub New()
        If File.Exists(SettingsFile) Then
            For Each line As String In File.ReadAllLines(SettingsFile)
                Dim parts() As String = line.Split(ControlChars.Tab)
                If parts.Length = 3 Then Settings(parts(0) & ControlChars.Tab & parts(1)) = parts(2)
            Next
        End If
        Dim dsp As New Plugin_DSP.DspPlugin
        dsp.Initialize(Me)
        Plugin = dsp
        Text = Plugin.PluginTitle & " " & Plugin.PluginVersion & " - " & Plugin.PluginDescription
        Size = New Size(560, 140)
        Dim panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
        panel.Controls.Add(NewButton("DSP", Sub() Plugin.ShowMain()))
        panel.Controls.Add(NewButton("Config", Sub() Plugin.ShowConfig()))
        panel.Controls.Add(NewButton("About", Sub() Plugin.ShowAbout()))
        panel.Controls.Add(NewButton("Reload language", Sub() Plugin.ReloadLanguage()))
        panel.Controls.Add(TxtSong)
        panel.Controls.Add(NewButton("Track changed", Sub() Plugin.TrackChanged(New SongData With {.Title = TxtSong.Text})))
        Controls.Add(panel)
    End Sub

    Private Function NewButton(caption As String, action As Action) As Button
        Dim button As New Button With {.Text = caption, .AutoSize = True}
        AddHandler button.Click, Sub() action()
        Return button
    End Function

    Public Function GetSetting(pluginName As String, key As String, defaultValue As String) As String Implements IHost.GetSetting
        Dim value As String = Nothing
        Return If(Settings.TryGetValue(pluginName & ControlChars.Tab & key, value), value, defaultValue)
    End Function

    Public Sub SaveSetting(pluginName As String, key As String, value As String) Implements IHost.SaveSetting
        Settings(pluginName & ControlChars.Tab & key) = value
        Dim lines As New List(Of String)
        For Each pair As KeyValuePair(Of String, String) In Settings
            lines.Add(pair.Key & ControlChars.Tab & pair.Value)
        Next
        File.WriteAllLines(SettingsFile, lines)
    End Sub

    Public ReadOnly Property MainMixerHandle As Integer Implements IHost.MainMixerHandle
        Get
            Return MixerHandle
        End Get
    End Property
End Class

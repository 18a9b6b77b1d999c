' Stand-in for the BASS WADSP add-on (namespace Un4seen.Bass.AddOn.WaDsp), which hosts native
' Winamp DSP DLLs that can't run here. It lists the plug-in files, hands out handles for them and
' writes one line to standard output for each call, so that a run shows what reached it.
Imports System.Collections.Generic
Imports System.IO

''' <summary>A Winamp DSP plug-in file.</summary>
Public Class WINAMP_DSP
    ''' <summary>The plug-ins that the last FindPlugins found.</summary>
    Public Shared PlugIns As New List(Of WINAMP_DSP)
    Public File As String

    ''' <summary>Finds the files dsp_*.dll in the folder, in name order; none when it is missing.</summary>
    Public Shared Sub FindPlugins(folder As String)
        PlugIns.Clear()
        If Directory.Exists(folder) Then
            Dim names() As String = Directory.GetFiles(folder, "dsp_*.dll")
            Array.Sort(names)
            For Each name As String In names
                PlugIns.Add(New WINAMP_DSP With {.File = name})
            Next
        End If
        Console.WriteLine("FindPlugins " & folder & " found=" & PlugIns.Count)
    End Sub

    Public Overrides Function ToString() As String
        Return Path.GetFileName(File)
    End Function
End Class

''' <summary>The add-on's calls. A handle is known from Load until FreeDSP.</summary>
Public NotInheritable Class BassWaDsp
    Private Shared ReadOnly Loaded As New Dictionary(Of Integer, String)
    Private Shared LastHandle As Integer
    Private Shared Initialized As Boolean

    Public Shared Sub LoadMe()
        Console.WriteLine("LoadMe")
    End Sub

    Public Shared Function BASS_WADSP_Init(hwndMain As IntPtr) As Boolean
        Initialized = True
        Console.WriteLine("BASS_WADSP_Init window=" & hwndMain.ToString())
        Return True
    End Function

    ''' <summary>A new non-zero handle for an existing file once Init has run, else 0.</summary>
    Public Shared Function BASS_WADSP_Load(dspFile As String, x As Integer, y As Integer, width As Integer, height As Integer, proc As Object) As Integer
        Dim handle As Integer = 0
        If Initialized AndAlso File.Exists(dspFile) Then
            LastHandle += 1
            handle = LastHandle
            Loaded(handle) = dspFile
        End If
        Console.WriteLine("BASS_WADSP_Load handle=" & handle & " file=" & dspFile)
        Return handle
    End Function

    Public Shared Function BASS_WADSP_Start(handle As Integer, moduleIndex As Integer, channel As Integer) As Boolean
        Return Report("BASS_WADSP_Start", handle, " channel=" & channel)
    End Function

    Public Shared Function BASS_WADSP_ChannelSetDSP(handle As Integer, channel As Integer, priority As Integer) As Integer
        Return If(Report("BASS_WADSP_ChannelSetDSP", handle, " channel=" & channel & " priority=" & priority), handle, 0)
    End Function

    Public Shared Function BASS_WADSP_SetSongTitle(handle As Integer, title As String) As Boolean
        Return Report("BASS_WADSP_SetSongTitle", handle, " title=" & title)
    End Function

    Public Shared Function BASS_WADSP_Config(handle As Integer) As Boolean
        Return Report("BASS_WADSP_Config", handle, "")
    End Function

    Public Shared Function BASS_WADSP_Stop(handle As Integer) As Boolean
        Return Report("BASS_WADSP_Stop", handle, "")
    End Function

    Public Shared Function BASS_WADSP_FreeDSP(handle As Integer) As Boolean
        Dim known As Boolean = Report("BASS_WADSP_FreeDSP", handle, "")
        Loaded.Remove(handle)
        Return known
    End Function

    ''' <summary>Writes the call's line; False when the handle is unknown.</summary>
    Private Shared Function Report(callName As String, handle As Integer, details As String) As Boolean
        Dim known As Boolean = Loaded.ContainsKey(handle)
        Console.WriteLine(callName & " handle=" & handle & If(known, " file=" & Loaded(handle), " unknown handle: failed") & details)
        Return known
    End Function
End Class

' A Windows form for building an ordered chain of Winamp DSP plugins that run through BASS on the
' host's main mixer. The left list holds the plugins found in the Plugins folder under the startup
' path, kept in Var.DspAllPlugins. The live chain is kept in Var.DspChain as TableData entries,
' each pairing a BASS plugin handle with a file name. Each add or reorder first writes the
' right-hand list's order to the "DspChain" setting, then RestartDsp frees every loaded plugin and
' CreateDspChain reloads them from that setting. Closing the form only hides it, after saving the
' list.
Imports rdjInterface.TableData
Imports Un4seen.Bass.AddOn.WaDsp
Imports Un4seen.Bass
Imports System.IO
Public Class FormDsp
    ''' <summary>
    ''' Set True in the Load handler and False in FormDspFormClosing, so it tracks whether the form
    ''' is showing.
    ''' </summary>
    Public Active As Boolean = False


    Private Sub FormDspLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Active = True

        GetPluginsList()
        ReadDspChain()
    End Sub
    Friend Function GetPluginsList() As Boolean
        ' The list holds the WINAMP_DSP objects themselves, which the add handlers rely on when
        ' they cast SelectedItem back to WINAMP_DSP.
        LsAllPlugins.Items.Clear()
        LsAllPlugins.Items.AddRange(Var.DspAllPlugins.ToArray)
    End Function
    Friend Function ReadDspChain() As Boolean
        ' Rebuilt from the loaded chain rather than from the saved setting, so a name that failed
        ' to load drops out of the list.
        LsPlugins.Items.Clear()
        For i As Integer = 0 To Var.DspChain.Count - 1
            LsPlugins.Items.Add(Var.DspChain(i).TableName)
        Next
    End Function

    Friend Sub SaveDsp()
        If (LsPlugins.Items.Count > 0) Then
            Dim dsp As String = Nothing
            For i As Integer = 0 To LsPlugins.Items.Count - 1
                ' Every name ends with ";", for example "a.dll;b.dll;", and that trailing
                ' separator is what CreateDspChain's loop bound expects.
                dsp = dsp & Path.GetFileName(LsPlugins.Items(i).ToString()) & ";"
            Next
            Var.MyHost.SaveSetting(Var.PluginFileName, "DspChain", dsp)
        Else
            Var.MyHost.SaveSetting(Var.PluginFileName, "DspChain", "")
        End If
    End Sub

    Private Sub BtAddPluginClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtAddPlugin.Click
        If LsAllPlugins.SelectedIndex >= 0 Then
            Dim isUsed As Boolean = False
            Dim plugin As WINAMP_DSP = CType(LsAllPlugins.SelectedItem(), Un4seen.Bass.AddOn.WaDsp.WINAMP_DSP)

            ' The duplicate check compares by file name only, and the loop keeps running after a
            ' match.
            For i As Integer = 0 To LsPlugins.Items.Count - 1
                If LsPlugins.Items(i).Equals(Path.GetFileName(plugin.File)) = True Then
                    isUsed = True
                    MsgBox("The selected plugin is already on DSP Chain. You cannot use it twice!", MsgBoxStyle.Exclamation, "Plugin Already Exists")
                End If
            Next

            If isUsed = False Then
                LsPlugins.Items.Add(Path.GetFileName(plugin.File))
                RestartDsp()
            End If
        End If
    End Sub

    Private Sub LsAllPluginsDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LsAllPlugins.DoubleClick
        If LsAllPlugins.SelectedIndex >= 0 Then
            Dim isUsed As Boolean = False
            Dim plugin As WINAMP_DSP = CType(LsAllPlugins.SelectedItem(), Un4seen.Bass.AddOn.WaDsp.WINAMP_DSP)

            For i As Integer = 0 To LsPlugins.Items.Count - 1
                If LsPlugins.Items(i).Equals(Path.GetFileName(plugin.File)) = True Then
                    isUsed = True
                    MsgBox("The selected plugin is already on DSP Chain. You cannot use it twice!", MsgBoxStyle.Exclamation, "Plugin Already Exists")
                End If
            Next

            If isUsed = False Then
                LsPlugins.Items.Add(Path.GetFileName(plugin.File))
                RestartDsp()
            End If
        End If
    End Sub
    Private Sub BRefreshDspClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BRefreshDsp.Click
        ReadDspChain()
    End Sub
    Private Sub LsPluginsDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LsPlugins.DoubleClick
        If LsPlugins.SelectedIndex >= 0 Then
            DspOpenConfig(LsPlugins.SelectedItem.ToString())
        End If
    End Sub
    Private Sub BtRemovePluginClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtRemovePlugin.Click
        If LsPlugins.SelectedIndex >= 0 Then
            ' The name leaves the list only if it was found and freed in the live chain; the
            ' setting is not rewritten until a save or a close.
            If UnloadDsp(LsPlugins.SelectedItem.ToString()) Then
                LsPlugins.Items.RemoveAt(LsPlugins.SelectedIndex)
            End If
        End If
    End Sub
    Private Sub BtDspUpClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtDspUp.Click
        If LsPlugins.SelectedIndex > 0 Then
            Dim index As Integer = LsPlugins.SelectedIndex
            ' Inserting above pushes the original down one place, so it is removed at index + 1;
            ' for example [a,b,c] with index 2 becomes [a,c,b,c] and then [a,c,b].
            LsPlugins.Items.Insert(index - 1, LsPlugins.SelectedItem)
            LsPlugins.Items.RemoveAt(index + 1)
            LsPlugins.SelectedIndex = index - 1
            RestartDsp()
        End If
    End Sub
    Private Sub BtDspDownClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtDspDown.Click
        If LsPlugins.SelectedIndex >= 0 AndAlso LsPlugins.SelectedIndex < LsPlugins.Items.Count - 1 Then
            Dim index As Integer = LsPlugins.SelectedIndex
            Dim movedDown As Object = LsPlugins.Items(index)
            Dim movedUp As Object = LsPlugins.Items(index + 1)

            ' The second RemoveAt takes the item that shifted into the slot; for example [a,b,c]
            ' with index 0 becomes [c], then [b,c], then [b,a,c].
            LsPlugins.Items.RemoveAt(index)
            LsPlugins.Items.RemoveAt(index)

            LsPlugins.Items.Insert(index, movedUp)
            LsPlugins.Items.Insert(index + 1, movedDown)
            LsPlugins.SelectedItem = LsPlugins.Items(index + 1)

            RestartDsp()
        End If
    End Sub

    Private Sub RestartDsp()
        ' The save must come first because CreateDspChain rebuilds the chain from the setting, and
        ' each handle is stopped and freed before the list is cleared so no loaded plugin loses
        ' its entry.
        SaveDsp()
        For i As Integer = 0 To Var.DspChain.Count - 1
            BassWaDsp.BASS_WADSP_Stop(Var.DspChain(i).TableID)
            BassWaDsp.BASS_WADSP_FreeDSP(Var.DspChain(i).TableID)
        Next
        Var.DspChain.Clear()
        CreateDspChain()
        ReadDspChain()
    End Sub
    Friend Function FindDspPlugins() As Boolean
        ' Clearing first keeps repeated scans from adding duplicates.
        Var.DspAllPlugins.Clear()
        WINAMP_DSP.FindPlugins(Application.StartupPath() & "\Plugins")
        Var.DspAllPlugins.AddRange(WINAMP_DSP.PlugIns)
    End Function
    Friend Function CreateDspChain() As Boolean
        ' The "0" default splits to a single word, so the loop bound Length - 2 is -1 and nothing
        ' loads.
        Dim list As String = Var.MyHost.GetSetting(Var.PluginFileName, "DspChain", "0")
        Var.DspChain.Clear()
        If list.Length > 0 Then
            Dim j, i As Integer
            Dim words() As String = list.Split(";"c)
            ' For "a.dll;b.dll;" the words are [a.dll, b.dll, ""], so j runs 0 to 1 and the
            ' priorities are 2 and 1.
            For j = 0 To words.Length - 2
                For i = 0 To Var.DspAllPlugins.Count - 1
                    Dim p As WINAMP_DSP = Var.DspAllPlugins.Item(i)
                    ' A saved name with no matching file among the found plugins is skipped
                    ' without a message.
                    If Path.GetFileName(p.File) = words(j) Then
                        ' Priority comes from the position in the chain: a higher priority runs
                        ' first, so the first saved name gets the highest.
                        LoadDsp(words(j), words.Length - 1 - j)
                    End If
                Next
            Next
        End If
    End Function

    Friend Function LoadDsp(ByVal dspPluginName As String, ByVal dspPriority As Integer) As Boolean
        Try
            Dim i As Integer
            For i = 0 To Var.DspChain.Count - 1
                If Var.DspChain(i).ToString = dspPluginName Then
                    MsgBox("This plugin is already active!")
                    Return False
                End If
            Next
            DspPlugin.Pluginhandle = BassWaDsp.BASS_WADSP_Load(Application.StartupPath() & "\Plugins\" & dspPluginName, 5, 5, 100, 100, Nothing)
            ' A handle of 0 means the load failed, and the plugin is not added to the chain.
            If DspPlugin.Pluginhandle <> 0 Then
                ' The entry is added before starting, so RestartDsp and UnloadDsp can later stop
                ' and free this handle.
                Var.DspChain.Add(New rdjInterface.TableData(DspPlugin.Pluginhandle, dspPluginName))
                BassWaDsp.BASS_WADSP_Start(DspPlugin.Pluginhandle, 0, Var.MyHost.MainMixerHandle)

                BassWaDsp.BASS_WADSP_ChannelSetDSP(DspPlugin.Pluginhandle, Var.MyHost.MainMixerHandle, dspPriority)
                ' The song title is passed only when something is playing.
                If Var.NowPlaying IsNot Nothing Then
                    BassWaDsp.BASS_WADSP_SetSongTitle(DspPlugin.Pluginhandle, Var.NowPlaying.ToString())
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            ' Any exception is shown to the user and reported as a failed load.
            MsgBox(ex.Message)
            Return False
        End Try
        Return True
    End Function

    Friend Function UnloadDsp(ByVal dspPluginName As String) As Boolean
        Dim found As Boolean
        Dim index As Integer
        Dim i As Integer
        ' The removal waits until after the loop, so the indices stay valid while scanning; the
        ' return value tells the caller whether the list entry may go.
        For i = 0 To Var.DspChain.Count - 1
            If Var.DspChain(i).TableName = dspPluginName Then
                BassWaDsp.BASS_WADSP_Stop(Var.DspChain(i).TableID)
                BassWaDsp.BASS_WADSP_FreeDSP(Var.DspChain(i).TableID)
                index = i
                found = True
            End If
        Next
        If found Then
            Var.DspChain.RemoveAt(index)
        End If
        Return found
    End Function
    Friend Sub DspOpenConfig(ByVal dspPluginName As String)
        Dim i As Integer
        ' The plugin's own configuration dialog opens through its BASS handle; a name not in the
        ' live chain does nothing.
        For i = 0 To Var.DspChain.Count - 1
            If Var.DspChain(i).TableName = dspPluginName Then
                Un4seen.Bass.AddOn.WaDsp.BassWaDsp.BASS_WADSP_Config(Var.DspChain(i).TableID)
            End If
        Next
    End Sub
    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        SaveDsp()
        ' Close runs FormDspFormClosing, which saves once more and hides the form.
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        ' Cancel still passes through FormDspFormClosing, so the current list is saved anyway.
        Me.Close()

    End Sub

    Private Sub FormDspFormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancelling the close keeps the form instance alive so it can be shown again.
        e.Cancel = True
        SaveDsp()
        Me.Hide()
        Active = False
    End Sub

End Class

Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Plugin_DSP
Imports rdjInterface
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The jobs of ../shared/JOBS.md, run through DspPlugin and FormDsp as the host joins them, with
''' three plug-in files in the Plugins folder beside the test host. The calls that reach the BASS
''' WADSP stand-in are read from its lines on standard output.
''' </summary>
Public Class DspJobsTests
    Implements IDisposable

    ReadOnly PluginFiles() As String = {"dsp_a.dll", "dsp_b.dll", "dsp_c.dll"}
    ''' <summary>
    ''' The folder sits beside the test host, where FindPlugins looks; Reached strips this path plus
    ''' a backslash from each line, so its lines name plug-ins by bare file name.
    ''' </summary>
    ReadOnly PluginsFolder As String = Path.Combine(Application.StartupPath, "Plugins")
    ''' <summary>
    ''' xUnit builds a new class instance per test, so each test starts with an empty TestHost and
    ''' no saved chain.
    ''' </summary>
    ReadOnly Host As New TestHost
    ''' <summary>
    ''' Collects every line the BASS WADSP class writes once Console.Out points here; Reached reads
    ''' it and ForgetCalls empties it.
    ''' </summary>
    ReadOnly Calls As New StringWriter
    ReadOnly ConsoleOut As TextWriter = Console.Out

    Public Sub New()
        Directory.CreateDirectory(PluginsFolder)
        For Each name As String In PluginFiles
            File.WriteAllText(Path.Combine(PluginsFolder, name), "")
        Next
        ' The plug-in's state is shared, and a host process starts with none.
        DspPlugin.Pluginhandle = 0
        Var.NowPlaying = Nothing
        Var.DspChain.Clear()
        ' From here on, each BASS WADSP call's line lands in Calls.
        Console.SetOut(Calls)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Console.SetOut(ConsoleOut)
        ' ToList copies the forms first, because disposing a form takes it out of
        ' Application.OpenForms while the loop runs; this also disposes the FormDsp that closing
        ' only hid.
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Dispose()
        Next
        For Each name As String In PluginFiles
            File.Delete(Path.Combine(PluginsFolder, name))
        Next
        ' The folder is deleted only when the test files were all it held.
        If Not Directory.EnumerateFileSystemEntries(PluginsFolder).Any() Then Directory.Delete(PluginsFolder)
    End Sub

    ''' <summary>Loads the plug-in as the host does, with this chain saved (Nothing: none saved).</summary>
    Private Function Load(Optional chain As String = Nothing) As IPlugin
        ' The plug-in reads its chain under "PluginDSP" and "DspChain": file names, each followed
        ' by a semicolon; with Nothing no setting exists and the plug-in's default applies.
        If chain IsNot Nothing Then Host.SaveSetting("PluginDSP", "DspChain", chain)
        Dim plugin As New DspPlugin
        ' Initialize already starts the saved chain, so its calls are in Calls; tests about later
        ' calls run ForgetCalls first.
        plugin.Initialize(Host)
        Return plugin
    End Function

    Private Shared Function ShowWindow(plugin As IPlugin) As FormDsp
        plugin.ShowMain()
        ' Single fails unless exactly one FormDsp is visible after ShowMain.
        Return Application.OpenForms.OfType(Of FormDsp)().Single(Function(form) form.Visible)
    End Function

    Private ReadOnly Property SavedChain As String
        Get
            Return Host.GetSetting("PluginDSP", "DspChain", Nothing)
        End Get
    End Property

    Private Shared Function Items(list As ListBox) As String()
        ' A row's text is its ToString: the file name for a WINAMP_DSP, the TableName for a chain
        ' row.
        Return list.Items.Cast(Of Object)().Select(Function(item) item.ToString()).ToArray()
    End Function

    ''' <summary>The stand-in's lines for one call, handles left out and plug-ins by file name.</summary>
    Private Function Reached(callName As String) As String()
        ' Handles come from a Shared counter that keeps growing across tests, so they are dropped;
        ' "BASS_WADSP_Start handle=3 file=<startup>\Plugins\dsp_c.dll channel=77" becomes
        ' "BASS_WADSP_Start file=dsp_c.dll channel=77".
        Dim text As String = Regex.Replace(Calls.ToString(), " handle=\d+", "").Replace(Application.StartupPath & "\Plugins\", "")
        Return text.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries).Where(Function(line) line.StartsWith(callName & " ")).ToArray()
    End Function

    Private Sub ForgetCalls()
        ' Clearing the builder keeps the same writer that Console.Out points at.
        Calls.GetStringBuilder().Clear()
    End Sub

    Private Shared Sub DoubleClick(list As ListBox)
        ' OnDoubleClick is protected, so reflection raises the DoubleClick event as a user's
        ' double-click would.
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(list, {EventArgs.Empty})
    End Sub

    ''' <summary>Runs the action, closes the message box that it opens and gives its caption and text.</summary>
    Private Shared Function MessageOf(action As Action) As String
        Dim shown As String = Nothing
        ' A Windows Forms timer ticks on the UI thread, so it still runs inside the modal box's
        ' message loop while action() is blocked.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim box As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(form) form.Modal)
                                   ' Until the box opens, the tick does nothing and waits another
                                   ' 50 ms.
                                   If box Is Nothing Then Return
                                   timer.Stop()
                                   ' Mono's message box keeps its text in this field.
                                   shown = box.Text & ": " & CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                                   ' Closing the box ends the modal loop, so action() returns.
                                   box.Close()
                               End Sub
        timer.Start()
        action()
        timer.Dispose()
        ' Nothing when no modal box opened during the action.
        Return shown
    End Function

    <Fact>
    Public Sub LoadStartsTheSavedChainOnTheMainMixerWithChainPriorities()
        Load("dsp_c.dll;dsp_a.dll;")
        ' Channel 77 is TestHost's MainMixerHandle; priorities count down from the chain's length,
        ' so dsp_c.dll, first of two, gets 2.
        Assert.Equal({"BASS_WADSP_Start file=dsp_c.dll channel=77", "BASS_WADSP_Start file=dsp_a.dll channel=77"}, Reached("BASS_WADSP_Start"))
        Assert.Equal({"BASS_WADSP_ChannelSetDSP file=dsp_c.dll channel=77 priority=2", "BASS_WADSP_ChannelSetDSP file=dsp_a.dll channel=77 priority=1"}, Reached("BASS_WADSP_ChannelSetDSP"))
    End Sub

    ''' <summary>
    ''' Nothing leaves the setting unsaved; "" saves an empty chain.
    ''' </summary>
    <Theory, InlineData(Nothing), InlineData("")>
    Public Sub LoadWithNoSavedOrAnEmptyChainStartsNothing(chain As String)
        Load(chain)
        Assert.Empty(Reached("BASS_WADSP_Load"))
    End Sub

    <Fact>
    Public Sub LoadRefusesAPluginSavedTwice()
        ' The box's caption and text come joined by ": "; the repeated file is refused, so Load is
        ' reached once.
        Assert.Equal("PluginDSP: This plugin is already active!", MessageOf(Sub() Load("dsp_a.dll;dsp_a.dll;")))
        Assert.Single(Reached("BASS_WADSP_Load"))
    End Sub

    <Fact>
    Public Sub HostReadsThePluginFacts()
        Dim plugin As IPlugin = New DspPlugin
        Assert.Equal({"DSP", "DSP", "2.0"}, {plugin.PluginName, plugin.PluginTitle, plugin.PluginVersion})
        Assert.NotEmpty(plugin.PluginDescription)
        Assert.Equal(0, plugin.PluginZone)
        Assert.Equal({True, False, False, False}, {plugin.NotifyOnTrackChange, plugin.NotifyOnUIChange, plugin.NotifyOnPlaylistChange, plugin.HasActions})
        Assert.Empty(plugin.AvailableActions())
        Assert.False(plugin.RunAction("any", {}))
    End Sub

    <Fact>
    Public Sub ShowMainListsTheFoundPluginsAndTheRunningChain()
        Dim form As FormDsp = ShowWindow(Load("dsp_b.dll;"))
        Assert.Equal("DSP Host", form.Text)
        ' Every found file, in name order, against the one running processor.
        Assert.Equal(PluginFiles, Items(form.LsAllPlugins))
        Assert.Equal({"dsp_b.dll"}, Items(form.LsPlugins))
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub AddAppendsThePickedPluginThenSavesAndRestartsTheChain(byDoubleClick As Boolean)
        Dim plugin As IPlugin = Load("dsp_b.dll;")
        ' The track is set first, so the chain restart after Add sends its title to each
        ' processor.
        plugin.TrackChanged(New SongData With {.Artist = "Artist", .Title = "Song"})
        Dim form As FormDsp = ShowWindow(plugin)
        ForgetCalls()
        ' Row 0 is dsp_a.dll.
        form.LsAllPlugins.SelectedIndex = 0
        If byDoubleClick Then DoubleClick(form.LsAllPlugins) Else form.BtAddPlugin.PerformClick()
        Assert.Equal("dsp_b.dll;dsp_a.dll;", SavedChain)
        Assert.Equal({"dsp_b.dll", "dsp_a.dll"}, Items(form.LsPlugins))
        ' Only the old processor is freed; the title "Artist - Song" is SongData.ToString joining
        ' artist and title.
        Assert.Equal({"BASS_WADSP_FreeDSP file=dsp_b.dll"}, Reached("BASS_WADSP_FreeDSP"))
        Assert.Equal({"BASS_WADSP_SetSongTitle file=dsp_b.dll title=Artist - Song", "BASS_WADSP_SetSongTitle file=dsp_a.dll title=Artist - Song"}, Reached("BASS_WADSP_SetSongTitle"))
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub AddRefusesAPluginAlreadyInTheChain(byDoubleClick As Boolean)
        Dim form As FormDsp = ShowWindow(Load("dsp_a.dll;"))
        ForgetCalls()
        form.LsAllPlugins.SelectedIndex = 0
        Dim shown As String = MessageOf(Sub()
                                            If byDoubleClick Then DoubleClick(form.LsAllPlugins) Else form.BtAddPlugin.PerformClick()
                                        End Sub)
        ' A refused Add leaves the list and the saved chain as they were.
        Assert.Equal("Plugin Already Exists: The selected plugin is already on DSP Chain. You cannot use it twice!", shown)
        Assert.Equal({"dsp_a.dll"}, Items(form.LsPlugins))
        Assert.Equal("dsp_a.dll;", SavedChain)
        Assert.Empty(Reached("BASS_WADSP_"))
    End Sub

    <Fact>
    Public Sub RemoveStopsAndFreesThePickedProcessorAndDropsItsRow()
        Dim form As FormDsp = ShowWindow(Load("dsp_a.dll;dsp_b.dll;"))
        ForgetCalls()
        form.LsPlugins.SelectedIndex = 0
        form.BtRemovePlugin.PerformClick()
        ' Remove stops and frees the row's processor but saves nothing; the saved chain changes
        ' only on a way out.
        Assert.Equal({"BASS_WADSP_Stop file=dsp_a.dll"}, Reached("BASS_WADSP_Stop"))
        Assert.Equal({"BASS_WADSP_FreeDSP file=dsp_a.dll"}, Reached("BASS_WADSP_FreeDSP"))
        Assert.Equal({"dsp_b.dll"}, Items(form.LsPlugins))
        Assert.Equal("dsp_a.dll;dsp_b.dll;", SavedChain)
    End Sub

    ''' <summary>
    ''' Up on row 2 swaps dsp_c.dll with dsp_b.dll, giving a;c;b; Down on row 0 swaps dsp_a.dll with
    ''' dsp_b.dll, giving b;a;c.
    ''' </summary>
    <Theory, InlineData(True, 2, "dsp_a.dll;dsp_c.dll;dsp_b.dll;"), InlineData(False, 0, "dsp_b.dll;dsp_a.dll;dsp_c.dll;")>
    Public Sub UpAndDownMoveThePickedRowAndRestartTheChainInThatOrder(up As Boolean, picked As Integer, expected As String)
        Dim form As FormDsp = ShowWindow(Load("dsp_a.dll;dsp_b.dll;dsp_c.dll;"))
        ForgetCalls()
        form.LsPlugins.SelectedIndex = picked
        ' Null means no message box opened during the move.
        Assert.Null(MessageOf(Sub()
                                  If up Then form.BtDspUp.PerformClick() Else form.BtDspDown.PerformClick()
                              End Sub))
        Assert.Equal(expected, SavedChain)
        Assert.Equal(expected, String.Concat(Items(form.LsPlugins).Select(Function(name) name & ";")))
        ' "BASS_WADSP_Start file=dsp_a.dll channel=77" splits on space and "=" into five parts;
        ' part 2 is the file name.
        Dim fileOf = Function(line As String) line.Split(" "c, "="c)(2) & ";"
        Assert.Equal(expected, String.Concat(Reached("BASS_WADSP_Start").Select(fileOf)))
        ' A higher priority runs first, so the processing order is the new order too.
        Assert.Equal(expected, String.Concat(Reached("BASS_WADSP_ChannelSetDSP").OrderByDescending(Function(line) CInt(line.Split("="c).Last())).Select(fileOf)))
    End Sub

    <Theory, InlineData(True, 0), InlineData(False, 2)>
    Public Sub UpOnTheFirstRowAndDownOnTheLastDoNothing(up As Boolean, picked As Integer)
        Dim form As FormDsp = ShowWindow(Load("dsp_a.dll;dsp_b.dll;dsp_c.dll;"))
        ForgetCalls()
        form.LsPlugins.SelectedIndex = picked
        ' Row 0 has nothing above it and row 2 nothing below, so the list stays in name order.
        If up Then form.BtDspUp.PerformClick() Else form.BtDspDown.PerformClick()
        Assert.Equal(PluginFiles, Items(form.LsPlugins))
        Assert.Empty(Reached("BASS_WADSP_"))
    End Sub

    <Fact>
    Public Sub DoubleClickOnAChainRowOpensThatPluginsConfiguration()
        Dim form As FormDsp = ShowWindow(Load("dsp_a.dll;dsp_b.dll;"))
        form.LsPlugins.SelectedIndex = 1
        ' Row 1 is dsp_b.dll, so only its configuration opens.
        DoubleClick(form.LsPlugins)
        Assert.Equal({"BASS_WADSP_Config file=dsp_b.dll"}, Reached("BASS_WADSP_Config"))
    End Sub

    <Fact>
    Public Sub RefreshReadsTheChainListFromTheRunningChain()
        Dim form As FormDsp = ShowWindow(Load("dsp_a.dll;"))
        form.LsPlugins.Items.Clear()
        ' Refresh rebuilds the list from Var.DspChain, not from the emptied rows.
        form.BRefreshDsp.PerformClick()
        Assert.Equal({"dsp_a.dll"}, Items(form.LsPlugins))
    End Sub

    <Theory, InlineData("save"), InlineData("cancel"), InlineData("close")>
    Public Sub EachWayOutSavesTheChainListAndHidesTheWindowForTheNextShow(way As String)
        Dim plugin As IPlugin = Load("dsp_a.dll;dsp_b.dll;")
        Dim form As FormDsp = ShowWindow(plugin)
        form.LsPlugins.SelectedIndex = 0
        form.BtRemovePlugin.PerformClick()
        ' Save, cancel and the window's close all write the list as shown, without the removed
        ' dsp_a.dll.
        If way = "save" Then form.BtnSave.PerformClick() Else If way = "cancel" Then form.BtnCancel.PerformClick() Else form.Close()
        Assert.False(form.Visible)
        Assert.Equal("dsp_b.dll;", SavedChain)
        ' Close hides rather than disposes, so the next ShowMain brings back the same form.
        Assert.Same(form, ShowWindow(plugin))
        Assert.Equal({"dsp_b.dll"}, Items(form.LsPlugins))
    End Sub

    <Theory, InlineData("dsp_a.dll;dsp_b.dll;", "BASS_WADSP_SetSongTitle file=dsp_b.dll title=Artist - Song"), InlineData("", Nothing)>
    Public Sub TrackChangedSendsTheTitleToTheLastLoadedProcessorIfAny(chain As String, expected As String)
        Dim plugin As IPlugin = Load(chain)
        plugin.TrackChanged(New SongData With {.Artist = "Artist", .Title = "Song"})
        ' Only the last loaded processor gets the title; with an empty chain none does.
        Assert.Equal(If(expected Is Nothing, {}, {expected}), Reached("BASS_WADSP_SetSongTitle"))
    End Sub

    <Fact>
    Public Sub ShowConfigSaysThereIsNoConfigInterface()
        Dim plugin As IPlugin = Load()
        Assert.Equal("PluginDSP: This plugin has no config interface.", MessageOf(AddressOf plugin.ShowConfig))
    End Sub

    <Fact>
    Public Sub ShowAboutOpensTheAboutBoxOnTopAndOkClosesIt()
        Dim plugin As IPlugin = Load()
        plugin.ShowAbout()
        Dim box As About = Application.OpenForms.OfType(Of About)().Single()
        ' And evaluates both sides; the box must be shown and on top.
        Assert.True(box.Visible And box.TopMost)
        box.OKButton.PerformClick()
        Assert.True(box.IsDisposed)
    End Sub

    <Fact>
    Public Sub ReloadLanguageSaysReload()
        Dim plugin As IPlugin = Load()
        ' The box has an empty caption, so the text starts with ": ".
        Assert.Equal(": Reload !", MessageOf(AddressOf plugin.ReloadLanguage))
    End Sub
End Class

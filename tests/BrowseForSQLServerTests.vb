Public Class BrowseForSQLServerTests
    ''' <summary>
    ''' The name the tests expect for the configured instance on this machine; its instance part
    ''' matches General.g_DBInstanceName.
    ''' </summary>
    Private Shared ReadOnly LocalName As String = Environment.MachineName & "\ESTOCKCARD"

    ''' <summary>
    ''' A new folder name per run keeps registry keys written by an earlier run from showing up in
    ''' this one.
    ''' </summary>
    Shared Sub New()
        ' Under Mono, HKEY_LOCAL_MACHINE lives in this folder from the first registry call on.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", IO.Path.Combine(IO.Path.GetTempPath(), "browse-tests-" & Guid.NewGuid().ToString("N")))
    End Sub

    ''' <summary>
    ''' Resets both inputs so that no test depends on another. DeleteSubKeyTree with False raises no
    ''' error when the key is absent. The key is recreated only when instances are given, so
    ''' Setup("") leaves it missing altogether.
    ''' </summary>
    Private Shared Sub Setup(network As String, ParamArray instances As String())
        Environment.SetEnvironmentVariable("STUB_NETWORK", network)
        Registry.LocalMachine.DeleteSubKeyTree(General.GetSQLServerRegistryPath(), False)
        If instances.Length > 0 Then
            Registry.LocalMachine.CreateSubKey(General.GetSQLServerRegistryPath()).SetValue("InstalledInstances", instances, RegistryValueKind.MultiString)
        End If
    End Sub

    ''' <summary>
    ''' Searches nested child controls and takes the first match, so a wrong name throws
    ''' IndexOutOfRangeException, which Run reports as the failure. It returns Object so that steps
    ''' can set SelectedIndex or call PerformClick through late binding.
    ''' </summary>
    Private Shared Function Find(form As Form, name As String) As Object
        Return form.Controls.Find(name, True)(0)
    End Function

    Private Shared Function ListItems(form As Form, name As String) As String()
        ' Copies the items into an array so that the step's caller still has them after the form
        ' has closed.
        Return CType(Find(form, name), ListBox).Items.Cast(Of String)().ToArray()
    End Function

    ''' <summary>
    ''' Runs the dialog as a caller does. Each timer tick hands the next step the topmost visible form;
    ''' a failing or missing step closes every form so that the test ends.
    ''' </summary>
    Private Shared Function Run(ParamArray steps As Action(Of Form)()) As BrowseForSqlServerResult
        ' ticks counts only ticks that found a visible form. failure keeps the first exception
        ' from a step, or the timeout.
        Dim ticks = 0, failure As Exception = Nothing
        Using timer As New Timer With {.Interval = 150}
            AddHandler timer.Tick, Sub()
                                       ' The last visible open form is taken as the topmost one,
                                       ' such as a message box or the network browser over the
                                       ' main dialog.
                                       Dim form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible)
                                       If form Is Nothing Then Return
                                       ticks += 1
                                       ' After the steps run out, 20 more ticks are allowed for
                                       ' the forms to close. With 3 steps, the 24th tick that
                                       ' still finds a form records a TimeoutException naming that
                                       ' form's caption.
                                       If ticks > steps.Length + 20 AndAlso failure Is Nothing Then failure = New TimeoutException(form.Text & " is still open")
                                       If failure IsNot Nothing Then
                                           ' Once failure is set, each tick closes the topmost
                                           ' form, so nested dialogs unwind one per tick until
                                           ' BrowseForSQLServer returns.
                                           form.Close()
                                       ElseIf ticks <= steps.Length Then
                                           ' Invoked rather than run here, so that the timer goes on ticking in a dialog that the step opens.
                                           Dim [step] = steps(ticks - 1)
                                           ' The exception is stored rather than left to escape,
                                           ' so that Run can rethrow it once the dialog has
                                           ' closed.
                                           form.BeginInvoke(Sub()
                                                                Try
                                                                    [step](form)
                                                                Catch ex As Exception
                                                                    failure = ex
                                                                End Try
                                                            End Sub)
                                       End If
                                   End Sub
            timer.Start()
            ' This returns only when the dialog has closed. The timer keeps ticking meanwhile
            ' because it is served by this thread's message loop.
            Dim result = CBrowseForSQLServer.BrowseForSQLServer()
            ' A step's failure takes precedence over whatever result the dialog returned.
            If failure IsNot Nothing Then Throw failure
            Return result
        End Using
    End Function

    <Fact>
    Public Sub OkOnTheConfiguredLocalInstanceReturnsIt()
        ' Two instances are installed, but only the configured ESTOCKCARD is expected in the local
        ' list, prefixed with this machine's name.
        Setup("", "ESTOCKCARD", "SQLEXPRESS")
        Dim listed As String() = Nothing, page As String = Nothing, skin As String = Nothing
        Dim result = Run(Sub(f)
                             listed = ListItems(f, "lsLocalServer")
                             page = Find(f, "XtraTabControlBrowseServer").SelectedTab.Text
                             skin = CType(f, CBrowseForSQLServer).LookAndFeel.SkinName
                             Find(f, "lsLocalServer").SelectedIndex = 0
                             Find(f, "cmdOK").PerformClick()
                         End Sub)
        Assert.Equal({LocalName}, listed)
        Assert.Equal("Local Server", page)
        Assert.Equal(General.g_strSkinName, skin)
        Assert.Equal(LocalName, result.strServerName)
        Assert.True(result.nLocalServer)
        Assert.False(result.bCancel)
    End Sub

    <Fact>
    Public Sub CancelReturnsNoServer()
        ' A selection made before Cancel must not leak into the result: the name comes back empty
        ' and nLocalServer False.
        Setup("", "ESTOCKCARD")
        Dim result = Run(Sub(f)
                             Find(f, "lsLocalServer").SelectedIndex = 0
                             Find(f, "cmdCancel").PerformClick()
                         End Sub)
        Assert.Equal("", result.strServerName)
        Assert.False(result.nLocalServer)
        Assert.True(result.bCancel)
    End Sub

    <Fact>
    Public Sub WithoutRegistryKeyNothingIsListedAndOkReturnsAnEmptyName()
        ' With no instances, Setup leaves the SQL Server key missing. OK must still return
        ' normally, with an empty name and bCancel False.
        Setup("")
        Dim listed As String() = Nothing
        Dim result = Run(Sub(f)
                             listed = ListItems(f, "lsLocalServer")
                             Find(f, "cmdOK").PerformClick()
                         End Sub)
        Assert.Empty(listed)
        Assert.Equal("", result.strServerName)
        Assert.False(result.bCancel)
    End Sub

    <Fact>
    Public Sub OkOnANetworkServerWithTheConfiguredInstanceReturnsIt()
        ' Only the entry carrying the configured instance is expected in the network list, and
        ' PC03\SQLEXPRESS is left out. Selecting the second page is what starts the network
        ' search, as the empty-network test shows.
        Setup("PC02\ESTOCKCARD;PC03\SQLEXPRESS")
        Dim listed As String() = Nothing
        Dim result = Run(Sub(f)
                             Find(f, "XtraTabControlBrowseServer").SelectedIndex = 1
                             listed = ListItems(f, "lsNetworkServer")
                             Find(f, "lsNetworkServer").SelectedIndex = 0
                             Find(f, "cmdOK").PerformClick()
                         End Sub)
        Assert.Equal({"PC02\ESTOCKCARD"}, listed)
        Assert.Equal("PC02\ESTOCKCARD", result.strServerName)
        Assert.False(result.nLocalServer)
        Assert.False(result.bCancel)
    End Sub

    <Fact>
    Public Sub AnEmptyNetworkShowsNoRemoteServerFound()
        Setup("")
        Dim caption As String = Nothing, message As String = Nothing, listed As String() = Nothing
        ' There are three steps for three forms: switch page on the main dialog, handle the
        ' message box that the empty search raises, then return to the main dialog.
        Run(Sub(f) Find(f, "XtraTabControlBrowseServer").SelectedIndex = 1,
            Sub(box)
                caption = box.Text
                ' The text is read from msgbox_text, a private field of the message box form under
                ' Mono. If the form has no such field, GetField gives Nothing and the step fails
                ' with a NullReferenceException.
                message = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
                box.Close()
            End Sub,
            Sub(f)
                listed = ListItems(f, "lsNetworkServer")
                Find(f, "cmdCancel").PerformClick()
            End Sub)
        Assert.Equal("Error", caption)
        Assert.Equal("No remote SQL Server found", message)
        Assert.Empty(listed)
    End Sub

    <Fact>
    Public Sub PickingInOneSourceClearsTheOthers()
        ' One network server and one local instance give each list an entry to pick. The box is
        ' filled by hand first, to check that picking from a list clears it.
        Setup("PC02\ESTOCKCARD", "ESTOCKCARD")
        Dim box As String = Nothing, local As Integer
        Dim result = Run(Sub(f)
                             Find(f, "btnSQLServerName").Text = "PC09\ESTOCKCARD"
                             Find(f, "lsLocalServer").SelectedIndex = 0
                             box = Find(f, "btnSQLServerName").Text
                             Find(f, "XtraTabControlBrowseServer").SelectedIndex = 1
                             Find(f, "lsNetworkServer").SelectedIndex = 0
                             local = Find(f, "lsLocalServer").SelectedIndex
                             Find(f, "cmdOK").PerformClick()
                         End Sub)
        Assert.Equal("", box)
        Assert.Equal(-1, local)
        Assert.Equal("PC02\ESTOCKCARD", result.strServerName)
    End Sub

    <Fact>
    Public Sub AComputerPickedByHandGetsTheConfiguredInstance()
        Setup("PC02\ESTOCKCARD;PC03")
        Dim listed As String() = Nothing, box As String = Nothing, expectedX, x As Integer
        Dim result = Run(Sub(f)
                             ' The network browser is expected to open with its left edge at the
                             ' main form's horizontal centre; for example, Left 100 and Width 400
                             ' give 300.
                             expectedX = f.Left + f.Width \ 2
                             Find(f, "btnSQLServerName").Controls(0).PerformClick()
                         End Sub,
                         Sub(browse)
                             listed = ListItems(browse, "lsComputer")
                             x = browse.Left
                             Find(browse, "lsComputer").SelectedItem = "PC03"
                             Find(browse, "cmdOK").PerformClick()
                         End Sub,
                         Sub(f)
                             box = Find(f, "btnSQLServerName").Text
                             Find(f, "cmdOK").PerformClick()
                         End Sub)
        Assert.Equal({"PC02", "PC03"}, listed)
        Assert.Equal(expectedX, x)
        ' The picked computer is joined to the configured instance: PC03 plus \ plus ESTOCKCARD.
        Assert.Equal("PC03\ESTOCKCARD", box)
        Assert.Equal("PC03\ESTOCKCARD", result.strServerName)
        Assert.False(result.nLocalServer)
        Assert.False(result.bCancel)
    End Sub

    <Fact>
    Public Sub CancelOrNoPickInTheSecondDialogEmptiesTheBox()
        Setup("PC02")
        Dim boxes As New List(Of String)
        ' Puts a dummy name in the box, then opens the browser, so that readBox can show whether
        ' the name was replaced.
        Dim pressButton = Sub(f As Form)
                              Find(f, "btnSQLServerName").Text = "PC09\ESTOCKCARD"
                              Find(f, "btnSQLServerName").Controls(0).PerformClick()
                          End Sub
        Dim readBox = Sub(f As Form) boxes.Add(Find(f, "btnSQLServerName").Text)
        ' Cancel in the browser, then OK with nothing selected; each is followed by a read of the
        ' box, and the last step cancels the main dialog.
        Run(pressButton, Sub(browse) Find(browse, "cmdCancel").PerformClick(), readBox,
            pressButton, Sub(browse) Find(browse, "cmdOK").PerformClick(), readBox,
            Sub(f) Find(f, "cmdCancel").PerformClick())
        ' Both outcomes are expected to empty the box rather than keep the earlier
        ' PC09\ESTOCKCARD.
        Assert.Equal({"", ""}, boxes)
    End Sub
End Class

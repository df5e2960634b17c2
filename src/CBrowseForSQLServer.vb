' Shows a modal dialog for picking one SQL Server instance whose instance name equals
' General.g_DBInstanceName. The instance can come from three places: instances installed on this
' machine (read from the registry), servers found on the network through SMO enumeration, or a
' computer picked in a network-place browser. The shared BrowseForSQLServer shows the form and
' returns its BrowseForSqlServerResult. Change handlers keep the three sources mutually exclusive,
' and cmdOK_Click checks them in the order local, network, typed name.
Imports Microsoft.Win32
Imports Microsoft.SqlServer.Management.Smo
Imports DevExpress.XtraEditors

Public Class CBrowseForSQLServer
    Inherits XtraForm

    ''' <summary>
    ''' The result is read after Dispose, which works because m_browseforsqlserverresult is a plain
    ''' object referenced by the form instance, not a control.
    ''' </summary>
    Public Shared Function BrowseForSQLServer() As BrowseForSqlServerResult
        Dim dialog As New CBrowseForSQLServer
        dialog.WindowState = FormWindowState.Normal

        dialog.StartPosition = FormStartPosition.CenterScreen
        dialog.ShowDialog()
        dialog.Dispose()

        Return dialog.m_browseforsqlserverresult

    End Function

    ''' <summary>
    ''' Starts with an empty name, nLocalServer True and bCancel True. Only cmdOK_Click sets bCancel
    ''' to False, so closing the window any other way reports a cancel.
    ''' </summary>
    Public m_browseforsqlserverresult As New BrowseForSqlServerResult

    Private Sub CBrowseForSQLServer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub CBrowseForSQLServer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.LookAndFeel.SkinName = General.g_strSkinName
        Me.LookAndFeel.UseDefaultLookAndFeel = False

        Me.XtraTabControlBrowseServer.SelectedTabPage = Me.XtraTabPageLocalServer
        ' Only the local list is filled at load; the network list is filled when its tab is first
        ' selected.
        getLocalSqlServerInstance()
        lsLocalServer.SelectionMode = SelectionMode.One
        lsNetworkServer.SelectionMode = SelectionMode.One
    End Sub

    Private Sub getNetworkServer()

        Me.Cursor = Cursors.WaitCursor
        ' Passing False asks for servers across the network. In the returned table, column 0 holds
        ' the full server name and column 2 the instance name, so only servers running the
        ' configured instance are listed.
        Dim remServers As DataTable = SmoApplication.EnumAvailableSqlServers(False)
        Dim row As DataRow
        ' An empty enumeration leaves the list empty, so the tab handler enumerates again the next
        ' time the network tab is selected. The same happens when rows come back but none match.
        If remServers.Rows.Count > 0 Then
            lsNetworkServer.Items.Clear()
            For Each row In remServers.Rows
                If row(2).ToString() = General.g_DBInstanceName Then
                    lsNetworkServer.Items.Add(row(0).ToString())
                End If
            Next
        Else
            XtraMessageBox.Show(Me.LookAndFeel, "No remote SQL Server found", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub getLocalSqlServerInstance()
        Dim Inst_Key As RegistryKey

        Inst_Key = Registry.LocalMachine.OpenSubKey(General.GetSQLServerRegistryPath())
        If Not Inst_Key Is Nothing Then
            ' InstalledInstances is a multi-string value read as a string array. A matching entry
            ' is shown as machine name, backslash, instance. If the key or the value is missing,
            ' the list is left unchanged.
            Dim sKeyValue As String() = Inst_Key.GetValue("InstalledInstances")
            If Not sKeyValue Is Nothing Then
                If sKeyValue.Length > 0 Then
                    lsLocalServer.Items.Clear()
                    For Each instance As String In sKeyValue
                        If instance = General.g_DBInstanceName Then
                            lsLocalServer.Items.Add(Environment.MachineName + "\" + instance)
                        End If
                    Next
                End If
            End If
            Inst_Key.Close()
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Only one source is taken, in this order: local list, then network list, then typed name.
        If lsLocalServer.SelectedIndex <> -1 Then

            m_browseforsqlserverresult.nLocalServer = True
            ' Both lists are set to SelectionMode.One in Load, so this branch only matters if that
            ' setting changes.
            If lsLocalServer.SelectedItems.Count > 1 Then
                XtraMessageBox.Show(Me.LookAndFeel, "Only can choose one.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            Else
                m_browseforsqlserverresult.strServerName = lsLocalServer.Items(lsLocalServer.SelectedIndex).ToString
            End If
        ElseIf lsNetworkServer.SelectedIndex <> -1 Then

            m_browseforsqlserverresult.nLocalServer = False
            If lsNetworkServer.SelectedItems.Count > 1 Then
                XtraMessageBox.Show(Me.LookAndFeel, "Only can choose one.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            Else
                m_browseforsqlserverresult.strServerName = lsNetworkServer.Items(lsNetworkServer.SelectedIndex).ToString
            End If
        Else
            ' If nothing is selected and the text is blank, strServerName keeps its earlier value
            ' but bCancel still becomes False. A caller can therefore get bCancel False with an
            ' empty name.
            If btnSQLServerName.Text.Trim() <> String.Empty Then
                m_browseforsqlserverresult.nLocalServer = False
                m_browseforsqlserverresult.strServerName = btnSQLServerName.Text
            End If
        End If

        m_browseforsqlserverresult.bCancel = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' bCancel is not touched here; it is still True because only OK clears it.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        m_browseforsqlserverresult.nLocalServer = False
        m_browseforsqlserverresult.strServerName = String.Empty

        Me.Close()
    End Sub

    Private Sub XtraTabControlBrowseServer_SelectedPageChanged(ByVal sender As System.Object, ByVal e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles XtraTabControlBrowseServer.SelectedPageChanged
        ' Enumeration runs only when the network tab is shown and its list is still empty.
        If Not e.Page Is Me.XtraTabPageNetworkServer Then
            Exit Sub
        End If
        If lsNetworkServer.Items.Count = 0 Then
            getNetworkServer()
        End If
    End Sub

    Private Sub cmdManuallyBrowsePc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.OpenWkstnFolder.ShowDialog()
    End Sub

    Private Sub btnSQLServerName_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles btnSQLServerName.ButtonClick
        Me.Cursor = Cursors.WaitCursor
        Dim Browse As New XtrafrmBrowseNetworkPlace

        ' Places the browser's left edge at the horizontal middle of this form, level with this
        ' form's top.
        Browse.Location = New Point(Left + CInt(Width / 2), Location.Y)

        Browse.ShowDialog()

        ' user cancelled?
        Me.Cursor = Cursors.Default
        If Browse.Canceled = False Then

            ' user selected an item?
            If Browse.GetSelectedComputerName.Trim() <> String.Empty Then
                ' Builds the server name as computer\instance, using the configured instance name.
                btnSQLServerName.Text = Browse.GetSelectedComputerName.Trim() + "\" + General.g_DBInstanceName
            Else
                btnSQLServerName.Text = String.Empty
            End If
        Else
            btnSQLServerName.Text = String.Empty
        End If
        Browse.Dispose()
    End Sub

    ''' <summary>
    ''' Selecting a local entry clears the other two sources. Setting the network index to -1 and
    ''' the text to empty re-raises their handlers, but those act only on a selection or non-blank
    ''' text, so no loop occurs.
    ''' </summary>
    Private Sub lsLocalServer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lsLocalServer.SelectedIndexChanged
        If lsLocalServer.SelectedIndex <> -1 Then
            btnSQLServerName.Text = String.Empty
            lsNetworkServer.SelectedIndex = -1
        End If
    End Sub

    Private Sub lsNetworkServer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lsNetworkServer.SelectedIndexChanged
        If lsNetworkServer.SelectedIndex <> -1 Then
            lsLocalServer.SelectedIndex = -1
            btnSQLServerName.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Typing a name clears both list selections, so OK treats it as the active choice.
    ''' </summary>
    Private Sub btnSQLServerName_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSQLServerName.EditValueChanged
        If btnSQLServerName.Text.Trim() <> String.Empty Then
            lsLocalServer.SelectedIndex = -1
            lsNetworkServer.SelectedIndex = -1
        End If
    End Sub
End Class

''' <summary>
''' Carries the dialog's outcome back to the caller. bCancel is True unless OK was pressed, and
''' nLocalServer is True only when a registry-listed local instance was chosen.
''' </summary>
Public Class BrowseForSqlServerResult
    Public strServerName As String = String.Empty
    Public nLocalServer As Boolean = True
    Public bCancel As Boolean = True
End Class

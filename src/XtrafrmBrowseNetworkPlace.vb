Imports DevExpress.XtraEditors

Public Class XtrafrmBrowseNetworkPlace
    Inherits XtraForm

    ''' <summary>
    ''' Stays True unless OK is pressed, so closing with the title-bar button reads the same as Cancel.
    ''' </summary>
    Public Canceled As Boolean = True

    Public Function GetSelectedComputerName() As String
        If lsComputer.SelectedIndex = -1 Then
            Return String.Empty
        End If
        Return lsComputer.Items(lsComputer.SelectedIndex).ToString
    End Function

    Private Sub XtrafrmBrowseNetworkPlace_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.LookAndFeel.SkinName = General.g_strSkinName
        Me.LookAndFeel.UseDefaultLookAndFeel = False

        ' 18 is the shell's Network folder, whose items are the computers of the network.
        For Each item As Object In CreateObject("Shell.Application").NameSpace(18).Items()
            lsComputer.Items.Add(item.Name)
        Next
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Canceled = False
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class

' Stand-in for the DevExpress WinForms controls that the forms use (XtraEditors, XtraTab,
' LookAndFeel), built on System.Windows.Forms. Skins are not drawn: LookAndFeel only holds them.
Namespace DevExpress.LookAndFeel
    Public Class UserLookAndFeel
        Public Property SkinName As String
        Public Property UseDefaultLookAndFeel As Boolean = True
    End Class
End Namespace

Namespace DevExpress.XtraEditors
    Public Enum LabelAutoSizeMode
        [Default]
        None
        Horizontal
        Vertical
    End Enum

    Public Enum LineLocation
        [Default]
        Top
        Bottom
    End Enum

    Public Class XtraForm
        Inherits Form
        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel
    End Class

    Public Class XtraMessageBox
        Public Shared Function Show(lookAndFeel As LookAndFeel.UserLookAndFeel, text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            ' The lookAndFeel argument is ignored and a plain Windows Forms message box is shown,
            ' whereas DevExpress's XtraMessageBox draws the box in the given look and feel's skin.
            Return MessageBox.Show(text, caption, buttons, icon)
        End Function
    End Class

    Public Class SimpleButton
        Inherits Button
    End Class

    Public Class LabelControl
        Inherits Label
        Public Property AutoSizeMode As LabelAutoSizeMode
        Public Property LineLocation As LineLocation
        Public Property LineVisible As Boolean

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If LineVisible Then
                Dim y = If(LineLocation = LineLocation.Top, 0, Height - 1)
                e.Graphics.DrawLine(SystemPens.ControlDark, 0, y, Width, y)
            End If
        End Sub
    End Class

    ''' <summary>A text box with editor buttons at its right end.</summary>
    Public Class ButtonEdit
        Inherits TextBox
        Public ReadOnly Property Properties As Repository.RepositoryItemButtonEdit
        Public Event ButtonClick As EventHandler(Of Controls.ButtonPressedEventArgs)
        Public Event EditValueChanged As EventHandler

        Public Sub New()
            Properties = New Repository.RepositoryItemButtonEdit(Me)
        End Sub

        Friend Sub RaiseButtonClick(button As Controls.EditorButton)
            RaiseEvent ButtonClick(Me, New Controls.ButtonPressedEventArgs(button))
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            RaiseEvent EditValueChanged(Me, e)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemButtonEdit
        Implements ISupportInitialize
        Private ReadOnly m_edit As ButtonEdit
        Public ReadOnly Property Buttons As New Controls.EditorButtonCollection

        Friend Sub New(edit As ButtonEdit)
            m_edit = edit
            Buttons.Edit = edit
        End Sub

        Public Property [ReadOnly] As Boolean
            Get
                Return m_edit.ReadOnly
            End Get
            Set(value As Boolean)
                m_edit.ReadOnly = value
            End Set
        End Property

        ''' <summary>
        ''' Empty here, unlike DevExpress, which uses BeginInit and EndInit to hold back updates
        ''' while designer code sets properties.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Controls
    Public Class EditorButton
        Inherits Button

        Public Sub New()
            Text = "..."
            Width = 22
            Dock = DockStyle.Right
        End Sub
    End Class

    Public Class EditorButtonCollection
        Inherits Collections.ObjectModel.Collection(Of EditorButton)
        Friend Edit As ButtonEdit

        Public Sub AddRange(buttons As EditorButton())
            For Each button In buttons
                Add(button)
                Edit.Controls.Add(button)
                AddHandler button.Click, Sub() Edit.RaiseButtonClick(button)
            Next
        End Sub
    End Class

    Public Class ButtonPressedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Button As EditorButton

        Public Sub New(button As EditorButton)
            Me.Button = button
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraTab
    Public Class XtraTabPage
        Inherits TabPage
    End Class

    Public Class XtraTabControl
        Inherits TabControl
        Implements ISupportInitialize
        Public Event SelectedPageChanged As EventHandler(Of TabPageChangedEventArgs)

        ''' <summary>A page that is not yet added is ignored, as the first page added is shown.</summary>
        Public Property SelectedTabPage As XtraTabPage
            Get
                Return SelectedTab
            End Get
            Set(value As XtraTabPage)
                If TabPages.Contains(value) Then SelectedTab = value
            End Set
        End Property

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent SelectedPageChanged(Me, New TabPageChangedEventArgs(SelectedTabPage))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class TabPageChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Page As XtraTabPage

        Public Sub New(page As XtraTabPage)
            Me.Page = page
        End Sub
    End Class
End Namespace

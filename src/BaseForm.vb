' Extends the Windows Forms Form with three optional behaviours: it remembers the window position
' and size in an INI file beside the executable, it can disable the system-menu Close command, and
' it can move the window into the notification area. Load restores the bounds and only then sets
' the shown flag, and FormClosing saves them. Resize is guarded by that flag and by the drag flag
' that ResizeBegin and ResizeEnd keep; when it passes, it raises ChangeWindowState and switches
' the taskbar button and tray icon according to the NotifyIcon mode. BeginUpdate and EndUpdate
' must be called in pairs to freeze and then release drawing of the window.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Public Class BaseForm
    Inherits Form


    ''' <summary>
    ''' LockWindowUpdate freezes drawing of the given window until it is called again with 0, and
    ''' Windows allows only one window to be locked at a time.
    ''' </summary>
    Public Declare Function LockWindowUpdate Lib "user32.dll" (ByVal hWndLock As Integer) As Integer '更新待ち

    Public Declare Function UpdateWindow Lib "user32.dll" (ByVal hWnd As Integer) As Integer '更新

    'API定数
    Const MF_BYCOMMAND As Integer = &H0
    Const MF_GRAYED As Integer = &H1
    ''' <summary>
    ''' Command id of the system-menu Close item; greying it also disables the caption close button.
    ''' </summary>
    Const SC_CLOSE As Integer = &HF060

    'APIの宣言
    Declare Function GetSystemMenu Lib "user32" _
    (ByVal hWnd As Integer, _
     ByVal bRevert As Integer) As Integer

    Declare Function EnableMenuItem Lib "user32" _
    (ByVal hMenu As Integer, _
     ByVal wIDEnableItem As Integer, _
     ByVal wEnable As Integer) As Integer

    '宣言
    Declare Function DrawMenuBar Lib "user32" (ByVal hWnd As Integer) As Integer

    ''' <summary>
    ''' True between ResizeBegin and ResizeEnd, so Resize events fired while the user drags the
    ''' frame are ignored.
    ''' </summary>
    Private bWindowResizing As Boolean = False

    ''' <summary>
    ''' Stays False until Load has finished restoring the saved bounds, so the size changes made by
    ''' that restore do not raise ChangeWindowState.
    ''' </summary>
    Private bFormShown As Boolean = False

    Public Enum TaskIconType
        None
        Minimized
        Stationed
    End Enum

    ''' <summary>
    ''' The single tray icon shared by the NotifyIcon mode, the tray menu property, the Resize
    ''' handler and the click handler.
    ''' </summary>
    Friend WithEvents TaskIcon As New NotifyIcon

    Private _SaveLocation As Boolean
    <Category("CustomPropaty"), Description("前回終了時のウィンドウ情報で起動する。")> _
    Public Property SaveLocation As Boolean
        Get
            Return _SaveLocation
        End Get
        Set(value As Boolean)
            _SaveLocation = value
        End Set
    End Property

    Private _CloseBox As Boolean
    <Category("CustomPropaty"), Description("閉じるボタンを表示する。")> _
    Public Property CloseBox As Boolean
        Get
            Return _CloseBox
        End Get
        Set(value As Boolean)
            _CloseBox = value
            ' Applied at once; FrmSetCloseButton reads Handle, which creates the window handle if
            ' it does not exist yet, so this also works when set from the constructor.
            FrmSetCloseButton(Me, value)
        End Set
    End Property


    Private _NotifyIcon As TaskIconType
    <Category("CustomPropaty"), Description("タスクトレイアイコン")> _
    Public Property NotifyIcon As TaskIconType
        Get
            Return _NotifyIcon
        End Get
        Set(value As TaskIconType)
            _NotifyIcon = value

            ' Icon and Text are copied only when the mode is set, so later changes to the form's
            ' Icon or Text do not reach the tray icon. Minimized keeps the icon hidden until the
            ' form is minimized, Stationed shows it all the time, and None leaves the tray icon
            ' untouched.
            Select Case _NotifyIcon
                Case TaskIconType.None
                Case TaskIconType.Minimized
                    TaskIcon.Icon = Me.Icon
                    TaskIcon.Text = Me.Text
                    TaskIcon.Visible = False
                Case TaskIconType.Stationed
                    TaskIcon.Icon = Me.Icon
                    TaskIcon.Text = Me.Text
                    TaskIcon.Visible = True
            End Select
        End Set
    End Property


    Private _NotifyIconMenu As ContextMenuStrip
    <Category("CustomPropaty"), Description("タスクトレイアイコンのメニュー")> _
    Public Property NotifyIconMenu As ContextMenuStrip
        Get
            Return _NotifyIconMenu
        End Get
        Set(value As ContextMenuStrip)
            _NotifyIconMenu = value
            ' Assigning Nothing keeps whatever menu the tray icon already had.
            If _NotifyIconMenu IsNot Nothing Then
                TaskIcon.ContextMenuStrip = _NotifyIconMenu
            End If
        End Set
    End Property

    Public Sub New()
        ' Defaults are: remember bounds, close button enabled, no tray icon and no tray menu.
        SaveLocation = True
        CloseBox = True
        NotifyIcon = TaskIconType.None
        NotifyIconMenu = Nothing
    End Sub

    ''' <summary>
    ''' Raised on every Resize outside a drag once Load has run, not only when WindowState changes.
    ''' </summary>
    Public Event ChangeWindowState As ChangeWindowStateEventHandler
    Delegate Sub ChangeWindowStateEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub BeginUpdate()
        ' Freezes drawing of this whole window until EndUpdate; if another window already holds
        ' the lock, the call fails and nothing is frozen.
        LockWindowUpdate(Handle.ToInt32)
    End Sub
    Public Sub EndUpdate()
        LockWindowUpdate(0)
    End Sub


    Private Sub BaseForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If _SaveLocation Then
                ' Restoring the bounds changes Height and Width and fires Resize, which does
                ' nothing here because bFormShown is still False.
                FrmLoadLocation(Me)
            End If
            bFormShown = True


        Catch ex As Exception
            ' Each handler shows the exception and swallows it, so the form carries on.
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub BaseForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            If _SaveLocation Then
                ' Runs for every closing attempt, including one that another handler later
                ' cancels.
                FrmSaveLocation(Me)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub BaseForm_ResizeBegin(sender As System.Object, e As System.EventArgs) Handles Me.ResizeBegin
        Try
            bWindowResizing = True

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub BaseForm_ResizeEnd(sender As System.Object, e As System.EventArgs) Handles Me.ResizeEnd
        Try
            bWindowResizing = False

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub BaseForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Try
            If bWindowResizing = False AndAlso bFormShown = True Then

                RaiseEvent ChangeWindowState(Me, New System.EventArgs)

                ' When minimized in Minimized mode, the taskbar button is replaced by the tray
                ' icon. In Stationed mode the icon is already visible, so only the taskbar button
                ' is hidden. Any other state reverses this.
                If WindowState = FormWindowState.Minimized Then
                    Select Case _NotifyIcon
                        Case TaskIconType.Minimized
                            Me.ShowInTaskbar = False
                            Me.TaskIcon.Visible = True
                        Case TaskIconType.Stationed
                            Me.ShowInTaskbar = False
                    End Select

                Else
                    Select Case _NotifyIcon
                        Case TaskIconType.Minimized
                            Me.ShowInTaskbar = True
                            Me.TaskIcon.Visible = False
                        Case TaskIconType.Stationed
                            Me.ShowInTaskbar = True
                    End Select
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BaseForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' When the close command is disabled, an Alt+F4 that reaches this handler is marked
            ' handled.
            If Not _CloseBox AndAlso (e.KeyCode = Keys.F4 And e.Alt) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub TaskIcon_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TaskIcon.MouseClick
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' Setting Normal fires Resize, which brings back the taskbar button and, in
                ' Minimized mode, hides the tray icon again.
                WindowState = Windows.Forms.FormWindowState.Normal
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FrmLoadLocation(ByVal oForm As Form, Optional ByVal psPath As String = "")
        Dim ps_Path As String
        ' The default INI path is the executable path with .exe replaced by .ini, ignoring case;
        ' for example C:\Tools\App.EXE becomes C:\Tools\App.ini.
        If psPath = "" Then
            ps_Path = Application.ExecutablePath
            ps_Path = Replace(ps_Path, ".exe", ".ini", , , vbTextCompare)
        Else
            ps_Path = psPath
        End If
        With oForm
            ' The section is the form's Name, and the current values are the defaults, so missing
            ' keys leave the form where it is.
            .Top = IniUtil.GetInteger(.Name, "Top", .Top, ps_Path)
            .Left = IniUtil.GetInteger(.Name, "Left", .Left, ps_Path)
            ' Size is restored only for resizable border styles, so a fixed-size form keeps its
            ' designed size even though FrmSaveLocation writes Height and Width.
            If oForm.FormBorderStyle = FormBorderStyle.Sizable Or oForm.FormBorderStyle = FormBorderStyle.SizableToolWindow Then
                .Height = IniUtil.GetInteger(.Name, "Height", .Height, ps_Path)
                .Width = IniUtil.GetInteger(.Name, "Width", .Width, ps_Path)
            End If
        End With
    End Sub

    Private Sub FrmSaveLocation(ByVal oForm As Form, Optional ByVal psPath As String = "")
        Dim ps_Path As String

        If psPath = "" Then
            ps_Path = Application.ExecutablePath
            ps_Path = Replace(ps_Path, ".exe", ".ini", , , vbTextCompare)
        Else
            ps_Path = psPath
        End If

        ' Minimized or maximized bounds are never written, so the file keeps the last bounds saved
        ' in the normal state.
        If oForm.WindowState <> FormWindowState.Normal Then
            Exit Sub
        End If
        With oForm
            IniUtil.SetInteger(.Name, "Top", .Top, ps_Path)
            IniUtil.SetInteger(.Name, "Left", .Left, ps_Path)
            IniUtil.SetInteger(.Name, "Height", .Height, ps_Path)
            IniUtil.SetInteger(.Name, "Width", .Width, ps_Path)
        End With
    End Sub

    Private Sub FrmSetCloseButton(ByVal oForm As Form, ByVal bVisible As Boolean)
        If bVisible Then
            ' A nonzero bRevert resets the system menu to its default, which re-enables Close, and
            ' DrawMenuBar repaints the frame.
            GetSystemMenu(oForm.Handle.ToInt32, -1)
            DrawMenuBar(oForm.Handle.ToInt32)
        Else
            Dim hMenu As Integer
            ' The menu is reset first, then the editable copy is fetched with bRevert False and
            ' its Close item is greyed by command id.
            GetSystemMenu(oForm.Handle.ToInt32, -1)
            hMenu = GetSystemMenu(oForm.Handle.ToInt32, False)
            EnableMenuItem(hMenu, SC_CLOSE, MF_GRAYED)
        End If
    End Sub
End Class

''' <summary>
''' A ready-made dialog form: fixed border, no minimize or maximize box, no icon or taskbar button,
''' centred on its parent, and with key preview so the form sees keys before the focused control
''' does. Escape closes it while CloseBox and ControlBox are both True, and Enter raises
''' KeyDown_Enter for the owner to handle. CloseBox greys or restores the system-menu Close command
''' using the same user32 calls as BaseForm.
''' </summary>
Public Class FormDialog
    Inherits Form

    'API定数
    Const MF_BYCOMMAND As Integer = &H0
    Const MF_GRAYED As Integer = &H1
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
    Declare Function DrawMenuBar Lib "user32" _
    (ByVal hWnd As Integer) As Integer


    Private _CloseBox As Boolean
    <System.ComponentModel.Category("CustomPropaty"), System.ComponentModel.Description("閉じるボタンを表示する。")> _
    Public Property CloseBox As Boolean
        Get
            Return _CloseBox
        End Get
        Set(value As Boolean)
            _CloseBox = value
            FrmSetCloseButton(Me, value)
        End Set
    End Property


    Public Sub New()
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        ' Needed so FormDialog_KeyDown receives Escape and Enter while a child control has focus.
        Me.KeyPreview = True
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        ' Set last; through FrmSetCloseButton this reads Handle and creates the window after the
        ' border and box settings above are in place.
        Me.CloseBox = True
    End Sub

    Public Event KeyDown_Enter As KeyDown_EnterEventHandler
    Delegate Sub KeyDown_EnterEventHandler(ByVal sender As Object, ByVal e As KeyEventArgs)

    Private Sub FormDialog_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Escape is ignored while Shift, Ctrl or Alt is held.
            If (_CloseBox And Me.ControlBox) AndAlso (Not e.Shift And Not e.Control And Not e.Alt And e.KeyCode = Keys.Escape) Then
                Me.Close()
            End If

            If Not e.Shift And Not e.Control And Not e.Alt And e.KeyCode = Keys.Enter Then
                ' The key arguments are passed on unchanged, so a handler can mark the key
                ' handled.
                RaiseEvent KeyDown_Enter(sender, e)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FrmSetCloseButton(ByVal oForm As Form, ByVal bVisible As Boolean)
        If bVisible Then
            ' A nonzero bRevert resets the system menu, which re-enables Close; otherwise Close is
            ' greyed in the menu copy fetched with bRevert False.
            GetSystemMenu(oForm.Handle.ToInt32, -1)
            DrawMenuBar(oForm.Handle.ToInt32)
        Else
            Dim hMenu As Integer
            GetSystemMenu(oForm.Handle.ToInt32, -1)
            hMenu = GetSystemMenu(oForm.Handle.ToInt32, False)
            EnableMenuItem(hMenu, SC_CLOSE, MF_GRAYED)
        End If
    End Sub

End Class

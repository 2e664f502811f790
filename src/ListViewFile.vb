' A list view for lists of file paths: it records which row each mouse press lands on, raises
' ShellExecuteFile when a double-click or a bare Enter meets a non-empty selection, and turns
' dropped files into a filtered path list without duplicates, delivered through DragDropFinish.
' The FileDrop flag gates both drag handlers and is mirrored into AllowDrop. FileDropFilter is
' either "*" or a "|"-separated list of extensions, and it shapes the search patterns used on each
' drop. The control raises events and adds no items itself. Every handler catches its own
' exceptions and shows them in an error box instead of passing them on.
Imports System.Runtime.InteropServices
''' <summary>
'''ファイル操作
''' </summary>
Public Class ListViewFile
    Inherits BaseListView

    ''' <summary>
    ''' Index of the item under the most recent mouse press, or -1 when the press hit no item; the
    ''' MouseDown handler writes the field directly, bypassing the property.
    ''' </summary>
    Private _ClickedIndex As Integer
    ''' <summary>
    ''' クリックされたインデックス
    ''' </summary>
    <System.ComponentModel.Category("CustomPropaty")> _
    <System.ComponentModel.Description("クリックされたインデックスを返す")> _
    Public Property ClickedIndex() As Integer
        Get
            Return _ClickedIndex
        End Get
        Set(ByVal value As Integer)
            _ClickedIndex = value
        End Set
    End Property
    Private _FileDrop As Boolean
    ''' <summary>
    ''' ファイルドロップを有効にする
    ''' </summary>
    <System.ComponentModel.Category("CustomPropaty")> _
    <System.ComponentModel.Description("ファイルドロップを有効にする")> _
    Public Property FileDrop() As Boolean
        Get
            Return _FileDrop
        End Get
        Set(ByVal value As Boolean)
            _FileDrop = value
            ' Keeps the base control's AllowDrop in step, so turning FileDrop off also stops the
            ' control from accepting drops at all.
            MyBase.AllowDrop = _FileDrop
        End Set
    End Property
    ''' <summary>
    ''' Extensions without dots, separated by "|", for example "jpg|png"; the exact value "*" means
    ''' no filter is applied.
    ''' </summary>
    Private _FileDropFilter As String
    ''' <summary>
    ''' ファイルドロップの拡張子フィルタ
    ''' </summary>
    <System.ComponentModel.Category("CustomPropaty")> _
    <System.ComponentModel.Description("ファイルドロップの拡張子フィルタ")> _
    Public Property FileDropFilter() As String
        Get
            Return _FileDropFilter
        End Get
        Set(ByVal value As String)
            _FileDropFilter = value
        End Set
    End Property
    Private _ColExtention As Boolean
    ''' <summary>
    ''' 拡張子カラム
    ''' </summary>
    Public Property ColExtention() As Boolean
        Get
            Return _ColExtention
        End Get
        Set(ByVal value As Boolean)
            _ColExtention = value
        End Set
    End Property
    ''' <summary>
    '''コンストラクタ
    ''' </summary>
    Public Sub New()
        ' Defaults: no item clicked yet, drops accepted, all extensions allowed.
        With Me
            .ClickedIndex = -1
            .FileDrop = True
            .FileDropFilter = "*"
        End With
    End Sub

    ''' <summary>
    ''' Carries only paths not already shown as item text, and is raised even when that array is
    ''' empty.
    ''' </summary>
    Public Event DragDropFinish(ByVal sender As Object, ByVal sFileList() As String)
    ''' <summary>
    ''' Passes only the sender, so subscribers must read SelectedItems to learn which files were
    ''' chosen.
    ''' </summary>
    Public Event ShellExecuteFile(ByVal sender As Object)
    ''' <summary>
    '''ダブルクリック
    ''' </summary>
    Private Sub ListViewFile_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles Me.DoubleClick
        Try

            ' A double-click on empty space with nothing selected raises nothing.
            If MyBase.SelectedItems.Count > 0 Then
                RaiseEvent ShellExecuteFile(Me)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Error", _
            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' マウスダウン
    ''' </summary>
    Private Sub ListViewFile_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Try
            Dim iIndex As Integer = -1
            With Me
                ' GetItemAt returns Nothing over blank area, which leaves iIndex at -1.
                Dim oItem As ListViewItem = .GetItemAt(e.X, e.Y)
                If Not oItem Is Nothing Then
                    iIndex = oItem.Index
                End If

            End With
            _ClickedIndex = iIndex
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Error", _
             MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' キーダウン
    ''' </summary>
    Private Sub ListViewFile_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try

            ' Only a bare Enter counts; Enter held with Alt, Shift or Ctrl is ignored.
            If e.Alt = False AndAlso e.Shift = False AndAlso e.Control = False AndAlso Keys.Return = e.KeyCode Then
                If MyBase.SelectedItems.Count > 0 Then
                    RaiseEvent ShellExecuteFile(Me)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Error", _
             MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' ドラッグドロップ
    ''' </summary>
    Private Sub ListViewFile_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        ' BeginUpdate sits outside the Try, but the Finally always pairs it with EndUpdate and
        ' puts back the saved cursor, even after an error.
        MyBase.BeginUpdate()
        Dim oCursor As Cursor = MyBase.Cursor
        Try
            If _FileDrop Then
                MyBase.Cursor = Cursors.WaitCursor
                Dim sFiles() As String = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
                Dim sFilters() As String = Nothing
                ' Example: "jpg|png" becomes {"*.jpg", "*.png"}; for "*", sFilters stays Nothing
                ' and is passed on as Nothing.
                If _FileDropFilter <> "*" Then
                    sFilters = Split(_FileDropFilter, "|")
                    For i As Integer = 0 To sFilters.Length - 1
                        sFilters(i) = "*." & sFilters(i)
                    Next
                End If
                Dim sFileList As New List(Of String)
                For i As Integer = 0 To sFiles.Length - 1
                    ' Each dropped entry, whether file or folder, is expanded through
                    ' FileUtil.GetFileList using the patterns built above.
                    For Each sFilePath As String In FileUtil.GetFileList(sFiles(i), True, sFilters)
                        ' FindItemWithText matches items whose text begins with the path, so a
                        ' path already listed is skipped, and dropping the same files twice adds
                        ' nothing new.
                        If MyBase.FindItemWithText(sFilePath) Is Nothing Then
                            sFileList.Add(sFilePath)
                        End If
                    Next
                Next
                RaiseEvent DragDropFinish(Me, sFileList.ToArray)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Error", _
                                 MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            MyBase.EndUpdate()
            MyBase.Cursor = oCursor
        End Try
    End Sub
    ''' <summary>
    ''' ドラッグに入った
    ''' </summary>
    Private Sub ListViewFile_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
        Try
            If _FileDrop Then
                ' File-drop data is offered every effect, while any other data gets None, so the
                ' cursor shows that it cannot be dropped.
                If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                    e.Effect = DragDropEffects.All
                Else
                    e.Effect = DragDropEffects.None
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Error", _
                                 MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


End Class

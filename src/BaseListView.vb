' Extends ListView with details view, full-row multi-selection that stays visible without focus,
' and two keyboard shortcuts: Ctrl+A selects every item, and Delete removes the selected items
' while AllowDeleteRow is True. The key handler wraps each action in BeginUpdate and EndUpdate,
' and SelectAllItem adds its own pair inside that one.
Imports System.Windows.Forms
Imports System.ComponentModel
Public Class BaseListView
    Inherits System.Windows.Forms.ListView

    Private _AllowDeleteRow As Boolean

    <Category("CustomPropaty"), Description("行を削除可能にする")>
    Public Property AllowDeleteRow As Boolean
        Get
            Return _AllowDeleteRow
        End Get
        Set(value As Boolean)
            _AllowDeleteRow = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        Me.HideSelection = False
        Me.View = View.Details
        Me.MultiSelect = True
        Me.FullRowSelect = True

        AllowDeleteRow = True
    End Sub

    Private Sub BaseListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Only Ctrl+A counts here. Holding Alt or Shift as well cancels it.
            If e.Alt = False AndAlso e.Control = True AndAlso e.Shift = False AndAlso e.KeyCode = Keys.A Then
                Me.BeginUpdate()
                SelectAllItem()
                Me.EndUpdate()
            End If

            ' Delete counts only with no modifier held.
            If e.Alt = False AndAlso e.Control = False AndAlso e.Shift = False AndAlso e.KeyCode = Keys.Delete AndAlso _AllowDeleteRow = True Then
                Me.BeginUpdate()
                SelectedItemRemove()
                Me.EndUpdate()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Public Sub SelectedItemRemove()
        ' The selected indices are copied first, because removing items changes SelectedIndices
        ' while the loop runs.
        Dim listIndex As New List(Of Integer)
        Dim index, cnt As Integer

        With Me
            For Each index In .SelectedIndices
                listIndex.Add(index)
            Next

            ' Walking from the end means a removal only shifts items already checked; with 5 items
            ' and indices 1 and 3 selected, item 3 is removed first and then item 1.
            For cnt = .Items.Count - 1 To 0 Step -1
                If listIndex.IndexOf(cnt) >= 0 Then
                    .Items.RemoveAt(cnt)
                End If
            Next
        End With
    End Sub

    Public Sub SelectAllItem()
        SelectAllItem(True)
    End Sub
    ''' <summary>
    ''' Passing False clears the selection; a single update pair around the loop means the list
    ''' redraws once.
    ''' </summary>
    Public Sub SelectAllItem(ByVal bSelect As Boolean)
        Dim iCnt As Integer

        With Me
            .BeginUpdate()
            For iCnt = 0 To .Items.Count - 1
                .Items(iCnt).Selected = bSelect
            Next
            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Scans from the top and returns the first selected index, or -1 when nothing is selected or
    ''' the list is empty; the function-name variable holds the result.
    ''' </summary>
    Public Function SelectedIndex() As Integer
        SelectedIndex = -1

        Dim iCnt As Integer

        With Me
            For iCnt = 0 To Items.Count - 1
                If Items(iCnt).Selected = True Then
                    SelectedIndex = iCnt
                    Exit For
                End If
            Next
        End With
    End Function

End Class

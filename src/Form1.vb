' Declares the main window's controls: a search tab and a replace tab that each show results in a
' ListViewFile, file, tool and help menus, a status strip, and context menus for the result list
' and the task tray. Column index constants let the rest of the class address list view columns by
' name instead of bare numbers. The constructor builds the controls, and Dispose releases the
' component container before handing off to the base form.
Option Explicit On

Imports System.io

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits BaseForm

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with a Handles clause receive these controls' events, and assigning
    ''' a new object to one of these fields moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents lvwReplace As ListViewFile
    Friend WithEvents tabReplace As System.Windows.Forms.TabPage
    Friend WithEvents grpReplace As System.Windows.Forms.GroupBox
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboReplace As System.Windows.Forms.ComboBox
    Friend WithEvents btnReplace As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tabSyori As System.Windows.Forms.TabControl
    Friend WithEvents tabSearch As System.Windows.Forms.TabPage
    Friend WithEvents grpSearch As System.Windows.Forms.GroupBox
    Friend WithEvents chkWide As System.Windows.Forms.CheckBox
    Friend WithEvents chkUpLow As System.Windows.Forms.CheckBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents cboSearch As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents mnuFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileBrows As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFolderBrows As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbWindow As System.Windows.Forms.StatusStrip
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuHelps As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboUpDown As System.Windows.Forms.ComboBox
    Friend WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWkana As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSkana As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuWeisu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSeisu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lvwSearch As ListViewFile
    Friend WithEvents cmsList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmsSearchOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsSearchOpenReadOnly As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsTaskTray As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmsEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsTaskTrayWindow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmsCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsCopyFull As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Sub-item indexes for the search result list start at 1 because a ListView's sub-item 0 is
    ''' the item's own text.
    ''' </summary>
    Private Const C_S_COL_NAME As Integer = 1
    Private Const C_S_COL_SIZE As Integer = 2
    Private Const C_S_COL_DATE As Integer = 3
    Private listViewItemSorter As ListViewItemComparer

#Region "定数"
    Private Const C_SEARCH_MIN As Integer = 15
    Private Const C_SEARCH_MAX As Integer = 83

    ''' <summary>
    ''' The replace result list uses columns 0 to 6 in order: number, path, name, target, value,
    ''' replacement value and position. Column 0 is the item text and the rest are sub-items.
    ''' </summary>
    Private Const C_R_COL_NO As Integer = 0
    Private Const C_R_COL_PATH As Integer = 1
    Private Const C_R_COL_NAME As Integer = 2
    Private Const C_R_COL_TARGET As Integer = 3
    Private Const C_R_COL_VALUE As Integer = 4
    Private Const C_R_COL_REP_VALUE As Integer = 5
    Private Const C_R_COL_POSITION As Integer = 6
#End Region

    ''' <summary>
    ''' InitializeComponent must run before anything else touches the form, because every WithEvents
    ''' field above stays Nothing until it is assigned.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block runs MyBase.Dispose even if disposing the container throws, so the
        ' base form's cleanup is never skipped.
        Try
            ' components is Nothing when no container-owned components were added. When disposing
            ' is False the call comes from finalization, and managed objects are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class

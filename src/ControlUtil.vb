' Shared helpers for Windows Forms that walk a control tree, pick out controls of one type, center
' a dialog over its owner, gray the Close item of a window's system menu, and save or restore
' control state through IniUtil. Get_All_Controls is the traversal that the typed getters, the
' radio-button lookup, clearing, enabling and the bulk setting writer and reader all iterate. The
' bulk writer and reader use the container's Name as the INI section and each descendant's Name as
' key, so two controls with the same Name share one entry. The per-control savers and loaders come
' in pairs (SetComboBox/GetComboBox, SetTreeViewNodes/GetTreeViewNodes and so on) that must agree
' on a key layout, mostly with the control's own Name as section. TreeView leaf paths are gathered
' in the shared aNode list, which TV_GetLastNodePath clears and refills on every call.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms

Public Class ControlUtil

    Private Const MF_BYCOMMAND As Integer = &H0
    Private Const MF_GRAYED As Integer = &H1
    ''' <summary>
    ''' SC_CLOSE is the system-menu command ID of the Close item, and MF_GRAYED grays it;
    ''' MF_BYCOMMAND is zero, so passing MF_GRAYED alone still selects the item by command ID.
    ''' </summary>
    Private Const SC_CLOSE As Integer = &HF060

    ''' <summary>
    ''' Window and menu handles are declared as Integer, so callers convert a form's IntPtr handle
    ''' with ToInt32 before passing it to these user32 functions.
    ''' </summary>
    <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Public Shared Function GetSystemMenu(ByVal hWnd As Integer, ByVal bRevert As Integer) As Integer
    End Function

    <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Public Shared Function EnableMenuItem(ByVal hMenu As Integer, ByVal wIDEnableItem As Integer, ByVal wEnable As Integer) As Integer
    End Function

    <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Public Shared Function DrawMenuBar(ByVal hWnd As Integer) As Integer
    End Function

    ''' <summary>
    ''' Buffer for leaf-node full paths, written only by GetLastNodes; TV_GetLastNodePath returns
    ''' this same instance, so a later call clears and refills a list the earlier caller may still
    ''' hold.
    ''' </summary>
    Private Shared aNode As New ArrayList

    ''' <summary>
    ''' 取得指定控制項所包含的所有控制項
    ''' </summary>
    ''' <param name="oControls">指定控制項</param>
    ''' <returns>Control[]</returns>
    ''' <remarks></remarks>
    Public Shared Function Get_All_Controls(ByVal oControls As Control) As Control()
        ' Pre-order depth-first walk: each child is added before its own descendants, so a form
        ' holding Panel1 (containing TextBox1) and then Button1 yields Panel1, TextBox1, Button1.
        ' The starting control is not included, and a control without children yields an empty
        ' array, never Nothing.
        Dim aControls As New ArrayList
        Dim oC As Control

        For Each oC In oControls.Controls
            aControls.Add(oC)
            aControls.AddRange(Get_All_Controls(oC))
        Next

        Get_All_Controls = CType(aControls.ToArray(GetType(Control)), Control())
    End Function

    ''' <summary>
    ''' 取得指定控制項所包含的所有(具 Parent 屬性控制項)
    ''' </summary>
    ''' <param name="oControls">指定控制項</param>
    ''' <returns>Control[]</returns>
    ''' <remarks></remarks>
    Public Shared Function Get_Controls_TextBox(ByVal oControls As Control) As Control()
        Dim aControls As New ArrayList
        Dim oC As Control

        For Each oC In Get_All_Controls(oControls)
            'TextBox , MaskedTextBox , NumericUpDown
            'ComboBox , DateTimePicker
            If TypeOf oC Is TextBox Then
                ' Insert(0) reverses the traversal order, so the matching control found last in
                ' the depth-first walk ends up first in the result.
                aControls.Insert(0, oC)
            End If
        Next

        ' Unlike Get_All_Controls, finding no match returns Nothing rather than an empty array, so
        ' callers test for Nothing before iterating.
        If aControls.Count = 0 Then
            Get_Controls_TextBox = Nothing
        Else
            Get_Controls_TextBox = CType(aControls.ToArray(GetType(Control)), Control())
        End If
    End Function

    ''' <summary>
    ''' Same pattern as Get_Controls_TextBox, as are the Label, Button, PictureBox, Panel, CheckBox
    ''' and RadioButton getters below: results in reversed traversal order, Nothing when nothing
    ''' matches.
    ''' </summary>
    Public Shared Function Get_Controls_MaskedTextBox(ByVal oControls As Control) As Control()
        Dim aControls As New ArrayList
        Dim oC As Control

        For Each oC In Get_All_Controls(oControls)

            If TypeOf oC Is MaskedTextBox Then
                aControls.Insert(0, oC)
            End If
        Next

        If aControls.Count = 0 Then
            Get_Controls_MaskedTextBox = Nothing
        Else
            Get_Controls_MaskedTextBox = CType(aControls.ToArray(GetType(Control)), Control())
        End If
    End Function

    Public Shared Function Get_Controls_Label(ByVal oControls As Control) As Control()
        Dim aControls As New ArrayList
        Dim oC As Control

        For Each oC In Get_All_Controls(oControls)

            If TypeOf oC Is Label Then
                aControls.Insert(0, oC)
            End If
        Next

        If aControls.Count = 0 Then
            Get_Controls_Label = Nothing
        Else
            Get_Controls_Label = CType(aControls.ToArray(GetType(Control)), Control())
        End If
    End Function


    Public Shared Function Get_Controls_Button(ByVal oControls As Control) As Control()
        Dim aControls As New ArrayList
        Dim oC As Control

        For Each oC In Get_All_Controls(oControls)

            If TypeOf oC Is Button Then
                aControls.Insert(0, oC)
            End If
        Next

        If aControls.Count = 0 Then
            Get_Controls_Button = Nothing
        Else
            Get_Controls_Button = CType(aControls.ToArray(GetType(Control)), Control())
        End If
    End Function

    Public Shared Function Get_Controls_PictureBox(ByVal oControls As Control) As Control()
        Dim aControls As New ArrayList
        Dim oC As Control

        For Each oC In Get_All_Controls(oControls)

            If TypeOf oC Is PictureBox Then
                aControls.Insert(0, oC)
            End If
        Next

        If aControls.Count = 0 Then
            Get_Controls_PictureBox = Nothing
        Else
            Get_Controls_PictureBox = CType(aControls.ToArray(GetType(Control)), Control())
        End If
    End Function

    Public Shared Function Get_Controls_Panel(ByVal oControls As Control) As Control()
        Dim aControls As New ArrayList
        Dim oC As Control

        For Each oC In Get_All_Controls(oControls)

            If TypeOf oC Is Panel Then
                aControls.Insert(0, oC)
            End If
        Next

        If aControls.Count = 0 Then
            Get_Controls_Panel = Nothing
        Else
            Get_Controls_Panel = CType(aControls.ToArray(GetType(Control)), Control())
        End If
    End Function

    Public Shared Function Get_Controls_CheckBox(ByVal oControls As Control) As Control()
        Dim aControls As New ArrayList
        Dim oC As Control

        For Each oC In Get_All_Controls(oControls)

            If TypeOf oC Is CheckBox Then
                aControls.Insert(0, oC)
            End If
        Next

        If aControls.Count = 0 Then
            Get_Controls_CheckBox = Nothing
        Else
            Get_Controls_CheckBox = CType(aControls.ToArray(GetType(Control)), Control())
        End If
    End Function

    Public Shared Function Get_Controls_RadioButton(ByVal oControls As Control) As Control()
        Dim aControls As New ArrayList
        Dim oC As Control

        For Each oC In Get_All_Controls(oControls)

            If TypeOf oC Is RadioButton Then
                aControls.Insert(0, oC)
            End If
        Next

        If aControls.Count = 0 Then
            Get_Controls_RadioButton = Nothing
        Else
            Get_Controls_RadioButton = CType(aControls.ToArray(GetType(Control)), Control())
        End If
    End Function

    ''' <summary>
    ''' Form 置中
    ''' </summary>
    ''' <param name="fOwner"></param>
    ''' <param name="fDialog"></param>
    ''' <remarks></remarks>
    Public Shared Sub FrmParentCenter(ByVal fOwner As System.Windows.Forms.Form, ByVal fDialog As System.Windows.Forms.Form)
        ' Manual start position keeps the form from recomputing Left and Top when it is shown.
        fDialog.StartPosition = FormStartPosition.Manual
        ' Integer division centers on the owner's outer bounds; e.g. owner Left 100 and Width 800
        ' with dialog Width 400 gives 100 + 200 = 300. A dialog wider than its owner gets a
        ' negative offset and overhangs both edges.
        fDialog.Left = fOwner.Left + (fOwner.Width - fDialog.Width) \ 2
        fDialog.Top = fOwner.Top + (fOwner.Height - fDialog.Height) \ 2
    End Sub

    ''' <summary>
    ''' Form Button true:Show ; false:Hide
    ''' </summary>
    ''' <param name="objForm">Form</param>
    ''' <param name="bCloseBox">true / false</param>
    ''' <remarks></remarks>
    Public Shared Sub FrmCloseButton(ByVal objForm As Form, ByVal bCloseBox As Boolean)
        ' Receives the handle of the window-menu copy, needed only on the hiding path.
        Dim lReturn As Integer

        ' Showing calls GetSystemMenu with a nonzero bRevert (-1), which resets the window menu to
        ' its default so Close is enabled again, then DrawMenuBar repaints. Hiding first resets
        ' the same way, then calls it with bRevert 0 to get a handle to the modifiable menu copy,
        ' and grays SC_CLOSE in it; the button remains visible, only disabled.
        If bCloseBox Then
            '秀出CLOSE按鈕
            '取回FORM的SYSTEM MENU
            GetSystemMenu(objForm.Handle.ToInt32, -1)
            '強迫重繪
            DrawMenuBar(objForm.Handle.ToInt32)
        Else
            '隱藏CLOSE按鈕
            '取回FORM的SYSTEM MENU
            GetSystemMenu(objForm.Handle.ToInt32, -1)
            '取回FORM的SYSTEM MENU的次選項
            lReturn = GetSystemMenu(objForm.Handle.ToInt32, 0)
            '變更選項為無法使用
            EnableMenuItem(lReturn, SC_CLOSE, MF_GRAYED)
        End If
        '參數說明:
        'hWnd:要取系統選項的WINDOW代號,application.mainwindowhandle 是設定成主視窗. 
        '...............Form.hWnd 也是可以的.
        '改變hWnd成FORM的hWnd...改變是為了讓OBJECT模式程式可以使用.
        '  如: 稱FORM AS CLASS 或 FORM 為__FORMCLASS
        '後在實例化:SET FCobject as __FORMCLASS
        '改後: SET FCobject as New __FORMCLASS
        'fOpen: = 0,   代表要取名稱為"_"值的次選項的系統選項
        '* 0表示顯示目前窗口的選項
        '* (-1)表示顯示所有應用程式的選項
        'bRevert: 0,表示回傳次功能項.
    End Sub


    ''' <summary>
    ''' Form 是否已開啟
    ''' </summary>
    ''' <param name="oForm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FrmCheckOpen(ByVal oForm As Form) As Boolean
        Dim bResult As Boolean = False

        ' Matching is by Name, not by instance, so any open form sharing oForm's Name makes the
        ' result True, including oForm itself once shown. The loop keeps going after a match,
        ' which does not change the result.
        If Application.OpenForms.Count > 0 Then
            For Each mForm As Form In Application.OpenForms
                If mForm.Name = oForm.Name Then
                    bResult = True
                End If
            Next
        End If

        FrmCheckOpen = bResult
    End Function

#Region "RadioButton Function"

    ''' <summary>
    ''' RadioButton Get index
    ''' </summary>
    ''' <param name="oControls"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function RDB_Get_Index(ByVal oControls As Object) As Integer
        ' -1 is returned both when no radio button is checked and when the checked one's name has
        ' no numeric suffix.
        Dim iResult As Integer = -1
        Dim oRDB As RadioButton = RDB_Get_RadioButton(oControls)

        If Not oRDB Is Nothing Then

            ' InStrRev gives the 1-based position of the last "_", which as a 0-based Substring
            ' start skips the underscore itself: "rdbType_3" gives 8, and Substring(8) is "3", so
            ' the index is 3. A name without "_" gives 0 and keeps -1.
            Dim idx As Integer = InStrRev(oRDB.Name.ToString, "_")
            If idx > 0 AndAlso IsNumeric(oRDB.Name.Substring(idx)) Then
                iResult = CInt(oRDB.Name.Substring(idx))
            End If
        End If

        RDB_Get_Index = iResult
    End Function

    ''' <summary>
    ''' RadioButton Get control
    ''' </summary>
    ''' <param name="oControls"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function RDB_Get_RadioButton(ByVal oControls As Object) As RadioButton
        Dim iCurIdx As Integer = -1
        Dim iNewIdx As Integer = -1
        Dim oResult As RadioButton = Nothing

        ' oControls must be a Control, since it is cast here. The empty branch covers the Nothing
        ' returned when the tree has no radio buttons, leaving oResult as Nothing.
        If Get_Controls_RadioButton(CType(oControls, Control)) Is Nothing Then

        Else

            ' The list arrives in reversed traversal order, so when several groups each have a
            ' checked button, the one latest in the depth-first walk is returned.
            For Each oRDB As RadioButton In Get_Controls_RadioButton(CType(oControls, Control))

                If oRDB.Checked Then
                    oResult = oRDB
                    Exit For
                End If

            Next

        End If

        RDB_Get_RadioButton = oResult
    End Function

#End Region

#Region "DataGridView function"


    Public Shared Sub DGV_Remove_Selected_Row(ByVal oDGV As DataGridView)

        With oDGV

            ' Removing a row also drops it from SelectedRows, so walking from the end keeps the
            ' positions of the entries not yet visited unchanged.
            For iRow As Integer = .SelectedRows.Count - 1 To 0 Step -1
                .Rows.RemoveAt(.SelectedRows(iRow).Index)
            Next iRow

        End With

    End Sub

#End Region

#Region "TreeView Fuction"

    Public Shared Function TV_GetLastNodePath(ByVal Nodes As TreeNodeCollection) As ArrayList

        ' Clearing first is what limits the result to this tree's leaves; GetLastNodes only
        ' appends.
        aNode.Clear()
        GetLastNodes(Nodes)
        TV_GetLastNodePath = aNode

    End Function

    ''' <summary>
    ''' Returns every node in pre-order, but TV_GetLastNodePath ignores that list and uses only the
    ''' side effect on aNode.
    ''' </summary>
    Private Shared Function GetLastNodes(ByVal Nodes As TreeNodeCollection) As ArrayList
        Dim aNodes As New ArrayList

        For Each oNode As TreeNode In Nodes
            aNodes.Add(oNode)

            If oNode.GetNodeCount(False) > 0 Then
                aNodes.AddRange(GetLastNodes(oNode.Nodes))
            Else
                ' Only leaves are recorded; FullPath joins the texts from the root with the tree's
                ' PathSeparator, which GetTreeViewNodes expects to be "\".
                aNode.Add(oNode.FullPath)
            End If

        Next

        Return aNodes
    End Function

#End Region

#Region "INI Function"

    Public Shared Sub Init_Application_Setting(ByVal oControls As Control)

        For Each oC As Control In Get_All_Controls(oControls)
            ' Select Case True runs only the first Case whose condition is True, so a control is
            ' handled by at most one branch.
            Select Case True
                Case TypeOf oC Is TextBox
                    'TextBox , MaskedTextBox , NumericUpDown
                    oC.Text = ""
                Case TypeOf oC Is RadioButton
                    Dim oRDB As RadioButton = CType(oC, RadioButton)
                    oRDB.Checked = False
                    oRDB = Nothing
                Case TypeOf oC Is CheckBox
                    Dim oCHB As CheckBox = CType(oC, CheckBox)
                    oCHB.Checked = False
                    oCHB = Nothing
                Case TypeOf oC Is ComboBox
                    'ComboBox , DateTimePicker
                    Dim oCMB As ComboBox = CType(oC, ComboBox)
                    oCMB.SelectedIndex = -1
                    oCMB = Nothing
            End Select
        Next

    End Sub

    ''' <summary>
    ''' 控制項設定(排除)
    ''' </summary>
    ''' <param name="oControls"></param>
    ''' <param name="bEnabled"></param>
    ''' <param name="sNoList"></param>
    ''' <remarks></remarks>
    Public Shared Sub Set_Controls_Enabled(ByVal oControls As Control, ByVal bEnabled As Boolean, Optional ByVal sNoList() As String = Nothing)
        For Each oC As Control In Get_All_Controls(oControls)
            ' Names in sNoList are compared exactly, case included. A listed child still reads as
            ' disabled if one of its containers is disabled, since Enabled follows the parent
            ' chain.
            If sNoList Is Nothing OrElse Array.IndexOf(sNoList, oC.Name) < 0 Then
                oC.Enabled = bEnabled
            End If
        Next
    End Sub

    ''' <summary>
    ''' 應用程式設定(寫入)
    ''' </summary>
    ''' <param name="oControls"></param>
    ''' <param name="sPath"></param>
    ''' <remarks></remarks>
    Public Shared Sub Set_Application_Setting(ByVal oControls As Control, ByVal sPath As String)

        ' All descendants, however deeply nested, are written under this one section, keyed by
        ' their own Name.
        Dim sFormName As String = oControls.Name

        For Each oC As Control In Get_All_Controls(oControls)
            Select Case True
                Case TypeOf oC Is TextBox
                    'TextBox , MaskedTextBox , NumericUpDown
                    IniUtil.SetString(sFormName, oC.Name, oC.Text, sPath)
                Case TypeOf oC Is RadioButton
                    Dim oRDB As RadioButton = CType(oC, RadioButton)
                    IniUtil.SetBoolean(sFormName, oRDB.Name, oRDB.Checked, sPath)
                    oRDB = Nothing
                Case TypeOf oC Is CheckBox
                    Dim oCHB As CheckBox = CType(oC, CheckBox)
                    IniUtil.SetBoolean(sFormName, oCHB.Name, oCHB.Checked, sPath)
                    oCHB = Nothing
                Case TypeOf oC Is ComboBox
                    'ComboBox , DateTimePicker
                    Dim oCMB As ComboBox = CType(oC, ComboBox)
                    IniUtil.SetInteger(sFormName, oCMB.Name, oCMB.SelectedIndex, sPath)
                    oCMB = Nothing
                ' SplitterDistance is written here, but the matching branch in
                ' Get_Application_Setting assigns nothing back.
                Case TypeOf oC Is SplitContainer
                    Dim oSPLC As SplitContainer = CType(oC, SplitContainer)
                    IniUtil.SetInteger(sFormName, oSPLC.Name, oSPLC.SplitterDistance, sPath)
                    oSPLC = Nothing
            End Select
        Next
    End Sub

    Public Shared Sub SetComboBox(ByVal oComboBox As ComboBox, ByVal sPath As String)
        With oComboBox

            ' Called with no key and no value before the item entries are written.
            IniUtil.SetString(.Name, Nothing, Nothing, sPath)
            ' Count holds the last index, not the number of items: three items store Count=2 and
            ' keys "0", "1", "2", and an empty list stores -1, which GetComboBox reads as nothing
            ' to add.
            IniUtil.SetInteger(.Name, "Count", .Items.Count - 1, sPath)

            For i As Integer = 0 To .Items.Count - 1
                IniUtil.SetString(.Name, CType(i, String), .Items.Item(i).ToString, sPath)
            Next i
        End With
    End Sub

    Public Shared Sub SetCheckBox(ByVal oCheckBox As CheckBox, ByVal sPath As String)
        ' The section is the parent's Name, so the checkbox must already be placed in a container.
        IniUtil.SetBoolean(oCheckBox.Parent.Name, oCheckBox.Name, oCheckBox.Checked, sPath)
    End Sub

    Public Shared Sub SetListView_Width(ByVal oListView As ListView, ByVal sPath As String)

        Dim oText As New StringBuilder

        With oListView

            For i As Integer = 0 To .Columns.Count - 1
                oText.Append(CType(.Columns.Item(i).Width, String) & "|")
            Next i

            ' Drops the trailing separator, so widths 80 and 120 become "80|120".
            oText.Remove(oText.Length - 1, 1)
            IniUtil.SetString(.Name, "ColWidth", oText.ToString, sPath)

        End With

    End Sub

    Public Shared Sub SetDataGridView_Width(ByVal oDataGridView As DataGridView, ByVal sPath As String)

        Dim oText As New StringBuilder

        With oDataGridView

            For i As Integer = 0 To .Columns.Count - 1
                oText.Append(CType(.Columns.Item(i).Width, String) & "|")
            Next i

            oText.Remove(oText.Length - 1, 1)
            IniUtil.SetString(.Name, "ColWidth", oText.ToString, sPath)

        End With
    End Sub

    Public Shared Sub SetSplitContainer(ByVal oSplitContainer As SplitContainer, ByVal sPath As String)
        With oSplitContainer
            IniUtil.SetInteger(.Name, "SplitterDistance", .SplitterDistance, sPath)
        End With
    End Sub

    Public Shared Sub SetTreeViewNodes(ByVal oTreeView As TreeView, ByVal sPath As String)

        Dim objNodes As TreeNodeCollection = oTreeView.Nodes
        ' Fills the shared aNode list; lastNodes is that same instance.
        Dim lastNodes As ArrayList = TV_GetLastNodePath(objNodes)

        With oTreeView

            IniUtil.SetString(.Name, Nothing, Nothing, sPath)
            ' Same layout as SetComboBox: Count is the last index, and each key "0", "1", ...
            ' holds one leaf's full path.
            IniUtil.SetInteger(.Name, "Count", lastNodes.Count - 1, sPath)

            For i As Integer = 0 To lastNodes.Count - 1
                IniUtil.SetString(.Name, CType(i, String), lastNodes(i).ToString, sPath)
            Next i

        End With

    End Sub

    ''' <summary>
    ''' 應用程式設定(讀取)
    ''' </summary>
    ''' <param name="oControls"></param>
    ''' <param name="sPath"></param>
    ''' <param name="aNoList"></param>
    ''' <remarks></remarks>
    Public Shared Sub Get_Application_Setting(ByVal oControls As Control, ByVal sPath As String, Optional ByVal aNoList() As String = Nothing)

        Dim bSkip As Boolean
        Dim sFormName As String = oControls.Name

        For Each oC As Control In Get_All_Controls(oControls)
            bSkip = False

            ' A control is skipped only when its Name appears in aNoList; otherwise its current
            ' state is passed as the default, so a missing key leaves it unchanged.
            If aNoList IsNot Nothing AndAlso Array.IndexOf(aNoList, oC.Name) > -1 Then bSkip = True

            If bSkip = False Then

                Select Case True
                    Case TypeOf oC Is TextBox
                        oC.Text = IniUtil.GetString(sFormName, oC.Name, oC.Text, sPath)
                    Case TypeOf oC Is RadioButton
                        Dim oRDB As RadioButton = CType(oC, RadioButton)
                        oRDB.Checked = IniUtil.GetBoolean(sFormName, oRDB.Name, oRDB.Checked, sPath)
                        oRDB = Nothing
                    Case TypeOf oC Is CheckBox
                        Dim oCHB As CheckBox = CType(oC, CheckBox)
                        oCHB.Checked = IniUtil.GetBoolean(sFormName, oCHB.Name, oCHB.Checked, sPath)
                        oCHB = Nothing
                    Case TypeOf oC Is ComboBox
                        'ComboBox , DateTimePicker
                        Dim oCMB As ComboBox = CType(oC, ComboBox)
                        ' A ComboBox with no items cannot take index 0, so it is cleared;
                        ' otherwise a missing key selects the first item. A stored index must be
                        ' within the item count for the assignment to succeed.
                        If (oCMB.Items.Count > 0) Then
                            oCMB.SelectedIndex = IniUtil.GetInteger(sFormName, oCMB.Name, 0, sPath)
                        Else
                            oCMB.SelectedIndex = -1
                        End If
                        oCMB = Nothing
                    Case TypeOf oC Is SplitContainer
                        Dim oSPLC As SplitContainer = CType(oC, SplitContainer)
                        oSPLC = Nothing
                End Select
            End If
        Next

    End Sub

    Public Shared Sub GetComboBox(ByVal oComboBox As ComboBox, ByVal sPath As String)
        With oComboBox
            ' -1 default means a missing Count adds nothing. Items are appended, so a list that
            ' already has entries keeps them ahead of the loaded ones.
            Dim iCount As Integer = IniUtil.GetInteger(.Name, "Count", -1, sPath)

            If iCount > -1 Then
                For i As Integer = 0 To iCount
                    oComboBox.Items.Add(IniUtil.GetString(.Name, CStr(i), "", sPath))
                Next i
            End If
        End With
    End Sub

    Public Shared Sub GetCheckBox(ByVal oCheckBox As CheckBox, ByVal bDefault As Boolean, ByVal sPath As String)
        oCheckBox.Checked = IniUtil.GetBoolean(oCheckBox.Parent.Name, oCheckBox.Name, bDefault, sPath)
    End Sub

    Public Shared Sub GetListView_Width(ByVal oListView As ListView, ByVal sDefault As String, ByVal sPath As String)

        Dim aData() As String

        With oListView

            ' The stored string must split into as many parts as sDefault, otherwise sDefault is
            ' used: stored "80|90" against default "50|60|70" gives 2 versus 3 parts, so the
            ' default widths apply.
            aData = Split(IniUtil.GetString(.Name, "ColWidth", sDefault, sPath), "|")
            If aData.Length <> Split(sDefault, "|").Length Then aData = Split(sDefault, "|")

            ' Padding or truncating to the column count keeps the loop in range; padded entries
            ' are Nothing. With four columns and "50|60|70", the fourth entry is Nothing.
            ReDim Preserve aData(.Columns.Count - 1)

            For i As Integer = 0 To .Columns.Count - 1
                ' Each entry goes through CheckUtil.IsNumberEx with 100 as the second argument.
                .Columns.Item(i).Width = CheckUtil.IsNumberEx(aData(i), 100)
            Next i

        End With

    End Sub

    Public Shared Sub GetDataGridView_Width(ByVal oDataGridView As DataGridView, ByVal sDefault As String, ByVal sPath As String)

        Dim aData() As String

        With oDataGridView

            ' Unlike GetListView_Width, the stored string is used without checking its part count
            ' against sDefault.
            aData = Split(IniUtil.GetString(.Name, "ColWidth", sDefault, sPath), "|")

            ' Resizing to the column count keeps aData(i) in range below, with Nothing in any
            ' padded entry.
            ReDim Preserve aData(.Columns.Count - 1)

            For i As Integer = 0 To .Columns.Count - 1
                .Columns.Item(i).Width = CheckUtil.IsNumberEx(aData(i), 100)
            Next i

        End With

    End Sub

    Public Shared Sub GetSplitContainer(ByVal oSplitContainer As SplitContainer, ByVal iDefault As Integer, ByVal sPath As String)
        With oSplitContainer
            ' iDefault is used when the key is missing; the value is assigned without range
            ' checks.
            .SplitterDistance = IniUtil.GetInteger(.Name, "SplitterDistance", iDefault, sPath)
        End With
    End Sub

    Public Shared Sub GetTreeViewNodes(ByVal oTreeView As TreeView, ByVal sPath As String)
        Dim aNodes() As String
        Dim iMatchIndex As Integer

        With oTreeView
            ' A missing Count gives -1, so the loop below runs zero times.
            Dim iCount As Integer = IniUtil.GetInteger(.Name, "Count", -1, sPath)

            For i As Integer = 0 To iCount
                ' Each stored path is walked from the root one segment at a time. A missing entry
                ' reads as "", which splits into one empty segment, so a node with empty text is
                ' matched or added at the root.
                aNodes = Split(IniUtil.GetString(.Name, i.ToString, "", sPath), "\")
                Dim oNodes As TreeNodeCollection = oTreeView.Nodes

                For iIndex As Integer = 0 To aNodes.Length - 1

                    iMatchIndex = -1

                    ' The loop does not stop at a match, so among siblings with the same text the
                    ' last one is used.
                    For Each oNode As TreeNode In oNodes
                        If oNode.Text = aNodes(iIndex) Then
                            iMatchIndex = oNode.Index
                        End If
                    Next

                    ' A missing segment is created and descended into, so "A\B" reuses or adds A
                    ' at the root and then B under A; paths sharing a prefix share those nodes.
                    If iMatchIndex = -1 Then
                        oNodes = oNodes.Add(aNodes(iIndex)).Nodes
                    Else
                        oNodes = oNodes.Item(iMatchIndex).Nodes
                    End If
                Next

            Next i
        End With

    End Sub

#End Region

End Class

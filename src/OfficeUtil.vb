' Drives Excel and Word through late-bound COM automation, and records and rebuilds the grouping
' of drawing shapes. Shared fields hold one application, one collection and one current workbook
' or document at a time. Calls therefore follow an order: create or open, work on the file, then
' save or close, which releases the book and quits the application. Shape_Ungroup breaks every
' group in a shape collection into a ShapeNode tree keyed by name. Shape_Regroup walks that tree
' bottom-up to group the shapes again. COM references taken here are handed to MRComObject, mostly
' in Finally blocks.
Imports System.Runtime.InteropServices


Public Class OfficeUtil
    ''' <summary>
    ''' Node of the tree that records grouping: Name is the shape's name when it was read, and Child
    ''' holds a group's members, or is empty for a plain shape.
    ''' </summary>
    Public Class ShapeNode
        Private _Name As String = ""
        ''' <summary>
        ''' Starts as an empty list, so Shape_Regroup can test Child.Count without a null check.
        ''' </summary>
        Private _Child As New List(Of ShapeNode)
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property
        Public Property Child() As List(Of ShapeNode)
            Get
                Return _Child
            End Get
            Set(ByVal value As List(Of ShapeNode))
                _Child = value
            End Set
        End Property

        Private _Page As Integer
        Public Property Page() As Integer
            Get
                Return _Page
            End Get
            Set(ByVal value As Integer)
                _Page = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Ungroups every group in oShapes (indexed from 1), recursing into what each Ungroup call
    ''' returns. It returns one node per top-level shape, with each group's members beneath it.
    ''' Groups are broken apart in the document, so the returned tree is what Shape_Regroup needs to
    ''' rebuild them.
    ''' </summary>
    Public Shared Function Shape_Ungroup(ByVal oShapes) As List(Of ShapeNode)
        Dim i As Integer
        Dim imax As Integer
        Dim aShapeNode As New List(Of ShapeNode)
        Dim oShape As Object = Nothing
        Dim oUngroup As Object = Nothing
        ' Count is read once, and the loop adjusts imax itself as groups are removed.
        imax = Integer.Parse(oShapes.Count.ToString)
        i = 1
        While imax >= i
            Try
                oShape = oShapes.Item(i)
                Dim aNode As New ShapeNode
                aNode.Name = oShape.Name.ToString
                ' Ungrouping removes the group from the collection, so stepping i back makes the
                ' next pass re-read slot i, which now holds the following shape. Lowering imax
                ' keeps the loop within the starting count less the removed groups. Example: with
                ' 3 shapes and a group at index 1, the next pass reads index 1 again and the loop
                ' ends after index 2.
                If oShape.Type = msoGroup Then
                    oShape.Select()
                    oUngroup = oShape.Ungroup
                    aNode.Child = Shape_Ungroup(oUngroup)
                    imax = imax - 1
                    i = i - 1
                End If
                aShapeNode.Add(aNode)
            Finally
                ' MRComObject sets the variable to Nothing, so on passes that meet no group,
                ' oUngroup is already Nothing and releasing it again does nothing.
                MRComObject(oUngroup)
                MRComObject(oShape)
            End Try
            i = i + 1
        End While
        Return aShapeNode
    End Function

    ''' <summary>
    ''' Rebuilds groups from a Shape_Ungroup tree, finding shapes in oShapes by name. Leaves are
    ''' collected by name. For a group node, the children are regrouped first, and the resulting
    ''' group is found, renamed to the node's recorded name and collected as one member. Only calls
    ''' with bGroup True group their collected shapes, so the top-level shapes stay separate.
    ''' </summary>
    Public Shared Function Shape_Regroup(ByVal oShapes As Object, ByVal lShapeNode As List(Of ShapeNode), Optional ByVal bGroup As Boolean = False) As String
        Dim sReturn As String = ""
        Dim aRegroupObj As New ArrayList
        ' An empty string tells a calling level that no group was made.
        If lShapeNode Is Nothing Then
            Return sReturn
        End If
        For Each oNode As ShapeNode In lShapeNode
            If oNode.Child.Count = 0 Then
                aRegroupObj.Add(oNode.Name)
            Else
                sReturn = Shape_Regroup(oShapes, oNode.Child, True)
                ' An empty result means the child call grouped nothing, so this node adds no
                ' member.
                If sReturn <> "" Then
                    Dim oShape As Object = Nothing
                    Try
                        ' Linear search by name. On a match, Exit For skips the in-loop release
                        ' and the Finally block releases the matched shape instead.
                        For Each oGroup As Object In oShapes
                            oShape = oGroup
                            If oShape.Name = sReturn Then
                                oShape.Name = oNode.Name
                                sReturn = oNode.Name
                                aRegroupObj.Add(oNode.Name)
                                Exit For
                            End If
                            MRComObject(oShape)
                        Next
                    Finally
                        MRComObject(oShape)
                    End Try
                End If
            End If
        Next

        ' Example: node A with leaves x and y recurses with bGroup True, collects x and y, groups
        ' Range({x, y}) and returns the new group's name, which the caller renames to A.
        If bGroup Then
            If aRegroupObj.Count > 0 Then

                Dim oRegroupObj As Object = Nothing
                Dim oRegroup As Object = Nothing
                Try
                    ' Range takes the collected names as an array, so each name must still
                    ' identify a shape in oShapes.
                    oRegroupObj = oShapes.Range(aRegroupObj.ToArray)
                    oRegroup = oRegroupObj.Group
                    sReturn = oRegroup.Name.ToString
                Finally
                    MRComObject(oRegroup)
                    MRComObject(oRegroupObj)
                End Try
            End If
        End If
        Return sReturn
    End Function

    ''' <summary>
    ''' Returns the name of the top-level group that contains sTarget at any depth, or sTarget
    ''' itself when no group holds it. The Return inside the loop reads the name before Finally
    ''' releases that shape.
    ''' </summary>
    Public Shared Function GetParentShapeName(ByVal oShapes As Object, ByVal sTarget As String) As String
        Dim oShape As Object = Nothing
        Try
            For Each oGroup As Object In oShapes
                oShape = oGroup
                If oShape.Type = msoGroup Then
                    If CheckGroupShape(oShape, sTarget) Then
                        Return oShape.Name.ToString
                    End If
                End If
                MRComObject(oShape)
            Next
        Finally
            MRComObject(oShape)
        End Try
        Return sTarget
    End Function

    ''' <summary>
    ''' Depth-first search of GroupItems for a shape named sTarget.
    ''' </summary>
    Private Shared Function CheckGroupShape(ByVal oGroupShape As Object, ByVal sTarget As String) As Boolean
        Dim oShapes As Object = Nothing
        ' The name test comes before the recursion, so a nested group named sTarget matches
        ' without its own members being searched.
        oShapes = oGroupShape.GroupItems

        Dim oShape As Object = Nothing
        Try
            For Each oGroup As Object In oShapes
                oShape = oGroup
                If oShape.Name = sTarget Then
                    Return True
                End If
                If oShape.Type = msoGroup Then
                    If CheckGroupShape(oShape, sTarget) Then
                        Return True
                    End If
                End If
                MRComObject(oShape)
            Next
        Finally
            MRComObject(oShape)
            MRComObject(oShapes)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Calls ReleaseComObject until the count reaches zero, dropping every wrapper reference rather
    ''' than one, then clears the caller's variable through ByRef. Errors are swallowed, and Nothing
    ''' or non-COM values are only cleared. Repeat calls on the same variable are therefore
    ''' harmless, as the loops here rely on in both body and Finally.
    ''' </summary>
    Public Shared Sub MRComObject(ByRef objCom As Object)
        Try
            If objCom IsNot Nothing AndAlso Marshal.IsComObject(objCom) Then
                Dim iReleaseRet As Integer
                Do
                    iReleaseRet = Marshal.ReleaseComObject(objCom)
                Loop While (iReleaseRet > 0)
            End If
        Catch
        Finally
            objCom = Nothing
        End Try
    End Sub


End Class

Partial Public Class OfficeUtil


#Region "Excel Operation"

    ''' <summary>
    ''' Shared state for one Excel session: application, Workbooks collection and the single current
    ''' workbook, read or replaced by the XLS_ methods.
    ''' </summary>
    Public Shared xlApp As Object
    Public Shared xlBooks As Object
    Public Shared xlBook As Object

    ''' <summary>
    ''' Late binding gives no access to the Office enumerations, so the values passed to these
    ''' Object-typed calls are declared as constants here.
    ''' </summary>
    Public Const xlByRows = 1
    Public Const xlByColumns = 2

    Public Const xlFormulas = -4123    ' Formula
    Public Const xlValues = -4163    ' Value

    Public Const xlComments = -4144

    Public Const xlPart = 2      ' Cell
    Public Const xlWhole = 1      ' All Cell

    Public Const xlNext = 1


    Public Const msoAutoShape = 1 ' オートシェイプ
    Public Const msoComment = 4  ' コメント
    ''' <summary>
    ''' Compared against Shape.Type by the shape functions in the first part of this class.
    ''' </summary>
    Public Const msoGroup = 6  ' グループオブジェクト
    Public Const msoTextEffect = 15 ' テキストエフェクト
    Public Const msoTextBox = 17 ' テキストボックス


    ''' <summary>
    ''' Starts a new Excel instance in xlApp; failures surface as exceptions, so the result is
    ''' always True.
    ''' </summary>
    Public Shared Function XLS_Create_App() As Boolean
        xlApp = CreateObject("Excel.Application")
        Return True
    End Function
    ''' <summary>
    ''' Quit must precede the release, because the release clears the reference needed to call it.
    ''' </summary>
    Public Shared Sub XLS_Close_App()
        If xlApp IsNot Nothing Then
            xlApp.Quit()
        End If
        XLS_Dispose_App()
    End Sub
    ''' <summary>
    ''' Releases workbook, collection, then application, clearing all three fields without quitting
    ''' Excel.
    ''' </summary>
    Public Shared Sub XLS_Dispose_App()

        MRComObject(xlBook)

        MRComObject(xlBooks)

        MRComObject(xlApp)
    End Sub

    ''' <summary>
    ''' Starts a new instance even if xlApp is set, then makes a blank workbook current.
    ''' </summary>
    Public Shared Function XLS_Open_Add() As Boolean
        XLS_Create_App()

        xlBooks = xlApp.Workbooks


        xlBook = xlBooks.Add()

        Return True
    End Function


    ''' <summary>
    ''' Opens sPath as the current workbook, creating Excel on first use. Any exception is caught
    ''' and reported only as False.
    ''' </summary>
    Public Shared Function XLS_Open_File(ByVal sPath As String, Optional ByVal iUpdatelink As Integer = 0, _
        Optional ByVal bReadOnly As Boolean = False, Optional ByVal bCheckReadOnly As Boolean = False _
    , Optional ByVal bEnableEvent As Boolean = False, Optional ByVal sPassword As String = "") As Boolean
        Dim bSuccess As Boolean = False
        Try
            If xlApp Is Nothing Then
                XLS_Create_App()
            End If

            ' The previous workbook reference is released but the workbook is not closed, so it
            ' stays open in Excel.
            MRComObject(xlBook)

            xlBooks = xlApp.Workbooks

            ' Positional arguments follow Workbooks.Open: UpdateLinks, ReadOnly, Password, and
            ' IgnoreReadOnlyRecommended in the seventh slot, which receives bCheckReadOnly.
            xlBook = xlBooks.Open(sPath, iUpdatelink, bReadOnly, , sPassword, , bCheckReadOnly)

            ' Set only after the open returns, and it stays on the application for later
            ' workbooks.
            xlApp.EnableEvents = bEnableEvent

            bSuccess = True

        Catch ex As Exception
            Err.Clear()
        End Try

        Return bSuccess
    End Function

    ''' <summary>
    ''' Alerts are turned off so SaveAs overwrites an existing file without a prompt, then turned
    ''' back on. With bClose, the workbook closes without saving again and Excel quits.
    ''' </summary>
    Public Shared Sub XLS_SaveAsFile(ByVal sPath As String, Optional ByVal bClose As Boolean = True)
        If xlBook Is Nothing Then
            Exit Sub
        End If

        xlApp.DisplayAlerts = False

        xlBook.SaveAs(sPath)

        xlApp.DisplayAlerts = True


        If bClose Then
            XLS_Close_Book()
            XLS_Close_App()
        End If
    End Sub

    Public Shared Sub XLS_SaveFile(Optional ByVal bClose As Boolean = True)
        If xlBook Is Nothing Then
            Exit Sub
        End If

        xlBook.Save()

        If bClose Then
            XLS_Close_Book()
            XLS_Close_App()
        End If

    End Sub

    ''' <summary>
    ''' Passes the arguments to Workbook.Close; the default SaveChanges False discards unsaved
    ''' edits. Excel keeps running and stays in xlApp.
    ''' </summary>
    Public Shared Sub XLS_Close_Book(Optional ByVal SaveChanges As Boolean = False, Optional ByVal FileName As String = "", Optional ByVal RouteWorkbook As Boolean = False)
        Try
            If xlApp Is Nothing Then
                Exit Sub
            End If

            ' The Finally block releases the book and collection even if Close throws. As in
            ' DOC_Close_Book, a missing book (a failed open) is tolerated.
            If xlBook IsNot Nothing Then xlBook.Close(SaveChanges, FileName, RouteWorkbook)

        Finally

            MRComObject(xlBook)
            MRComObject(xlBooks)
        End Try
    End Sub

    ''' <summary>
    ''' FileInfo.Open with only a FileMode requests read/write access with no sharing. It fails for
    ''' a missing file or one held open elsewhere, for example by Excel, and either case gives
    ''' False.
    ''' </summary>
    Public Shared Function XLS_Check_Open(ByVal sPath As String) As Boolean
        Try
            Dim oStream As System.IO.FileStream
            oStream = My.Computer.FileSystem.GetFileInfo(sPath).Open(IO.FileMode.Open)

            oStream.Close()

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Sub XLS_Visible_File(ByVal bVisible As Boolean)
        If xlApp Is Nothing Then
            Exit Sub
        End If

        xlApp.Visible = bVisible
    End Sub

    ''' <summary>
    ''' Takes the Row and Column of UsedRange's last row and column, so the results are absolute
    ''' sheet positions even when the used range starts below A1. Example: UsedRange C3:E10 gives
    ''' iRow 10 and iCol 5. The Finally block releases the intermediate ranges even if a call
    ''' throws; oSheet stays the caller's.
    ''' </summary>
    Public Shared Function XLS_Last_Cell(ByRef oSheet As Object, ByRef iCol As Integer, ByRef iRow As Integer) As Boolean
        Dim oCells As Object = Nothing
        Dim oRowCell As Object = Nothing
        Dim oColCell As Object = Nothing
        Dim oRowRange As Object = Nothing
        Dim oColRange As Object = Nothing
        Try
            oCells = oSheet.UsedRange

            oRowRange = oCells.Rows

            oRowCell = oRowRange.Item(oRowRange.Count)

            iRow = Integer.Parse(oRowCell.Row.ToString)


            oColRange = oCells.Columns

            oColCell = oColRange.Item(oColRange.Count)


            iCol = Integer.Parse(oColCell.Column.ToString)
        Finally
            MRComObject(oColCell)
            MRComObject(oRowCell)
            MRComObject(oColRange)
            MRComObject(oRowRange)
            MRComObject(oCells)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Builds an A1-style address from a 1-based row and column. The last letter is iCol Mod 26,
    ''' with 0 mapped to 26 (Z); above 26, the leading letter is Fix((iCol - 1) / 26). Example: iCol
    ''' 28 gives B and A, so row 5 returns AB5; iCol 52 gives 0, mapped to Z, and 1, so AZ. Output
    ''' covers columns up to 702 (ZZ).
    ''' </summary>
    Public Shared Function XLS_Get_Address(ByVal iRow As Integer, ByVal iCol As Integer) As String
        'A1
        Dim sBase As String = ""
        Dim sUpper As String = ""

        Dim iBase As Integer = iCol Mod 26
        If iBase = 0 Then
            iBase = 26
        End If

        sBase = Chr(iBase + Asc("A") - 1)

        If iCol > 26 Then
            Dim iUpper As Integer = Fix((iCol - 1) / 26)
            sUpper = Chr(iUpper + Asc("A") - 1)
        End If


        Return sUpper & sBase & iRow.ToString


    End Function


#End Region

End Class

Partial Public Class OfficeUtil


#Region "Word Operation"


    ''' <summary>
    ''' Word values for late-bound calls, used like the Excel constants above.
    ''' </summary>
    Public Const wdFindContinue = 1        ' === MSEXEC
    Public Const wdFindAsk = 2        ' === MSEXEC
    Public Const wdPart = 2      ' Cell
    Public Const wdWhole = 1      ' All Cell
    Public Const wdWithInTable = 12
    Public Const wdFirstCharacterLineNumber = 10
    Public Const wdActiveEndPageNumber = 3
    Public Const wdGoToObject = 9

    Public Const C_TABLE_CHR = vbCr & Chr(7)
    Public Const C_PARAGRAPH_CHR = vbCr

    ''' <summary>
    ''' Shared state for one Word session, mirroring the Excel fields; DOC_ methods track a single
    ''' current document.
    ''' </summary>
    Public Shared wdApp As Object
    Public Shared wdDocs As Object
    Public Shared wdDoc As Object


    Public Shared Function DOC_Create_App() As Boolean
        wdApp = CreateObject("Word.Application")
        Return True
    End Function
    ''' <summary>
    ''' Quits before releasing, as XLS_Close_App does, and always returns True.
    ''' </summary>
    Public Shared Function DOC_Close_App() As Boolean
        If wdApp IsNot Nothing Then
            wdApp.Quit()
        End If

        DOC_Dispose_App()
        Return True
    End Function
    Public Shared Sub DOC_Dispose_App()

        MRComObject(wdDoc)

        MRComObject(wdDocs)

        MRComObject(wdApp)

    End Sub

    Public Shared Function DOC_Open_Add() As Boolean
        DOC_Create_App()

        wdDocs = wdApp.Documents

        wdDoc = wdDocs.Add

        Return True
    End Function


    ''' <summary>
    ''' Works like XLS_Open_File: creates Word on first use, releases without closing the previous
    ''' document reference, and reports any failure only as False.
    ''' </summary>
    Public Shared Function DOC_Open_File(ByVal sPath As String, Optional ByVal iUpdatelink As Integer = 0, _
        Optional ByVal bReadOnly As Boolean = False, Optional ByVal bCheckReadOnly As Boolean = False _
    , Optional ByVal sPassword As String = "") As Boolean
        Dim bSuccess As Boolean = False
        Try
            If wdApp Is Nothing Then
                DOC_Create_App()
            End If

            MRComObject(wdDoc)

            wdDocs = wdApp.Documents

            ' Positional arguments follow Documents.Open: ReadOnly is third, and sPassword goes
            ' both fifth as the open password and eighth as the write password.
            wdDoc = wdDocs.Open(sPath, , bReadOnly, , sPassword, , , sPassword)

            bSuccess = True

        Catch ex As Exception
            Err.Clear()
        End Try

        Return bSuccess
    End Function

    ''' <summary>
    ''' As in XLS_SaveAsFile, alerts are suppressed around SaveAs, and bClose closes the document
    ''' and quits Word.
    ''' </summary>
    Public Shared Sub DOC_SaveAsFile(ByVal sPath As String, Optional ByVal bClose As Boolean = True)
        If wdDoc Is Nothing Then
            Exit Sub
        End If

        wdApp.DisplayAlerts = False

        wdDoc.SaveAs(sPath)

        wdApp.DisplayAlerts = True


        If bClose Then
            DOC_Close_Book()
            DOC_Close_App()
        End If

    End Sub
    Public Shared Sub DOC_SaveFile(Optional ByVal bClose As Boolean = True)
        If wdDoc Is Nothing Then
            Exit Sub
        End If

        wdDoc.Save()

        If bClose Then
            DOC_Close_Book()
            DOC_Close_App()
        End If


    End Sub
    ''' <summary>
    ''' Closes the current document with SaveChanges (default False, discarding edits) and releases
    ''' it in Finally; Word stays running.
    ''' </summary>
    Public Shared Sub DOC_Close_Book(Optional ByVal SaveChanges As Boolean = False, Optional ByVal FileName As String = "", Optional ByVal RouteDocument As Boolean = False)
        Try
            If wdApp Is Nothing Then
                Exit Sub
            End If

            If wdDoc IsNot Nothing Then
                ' As in XLS_Close_Book, a missing document is tolerated. Unlike it, FileName
                ' and RouteDocument are not passed on.
                wdDoc.Close(SaveChanges)
            End If

        Finally

            MRComObject(wdDoc)
            MRComObject(wdDocs)
        End Try
    End Sub

    ''' <summary>
    ''' The same exclusive-open test as XLS_Check_Open.
    ''' </summary>
    Public Shared Function DOC_Check_Open(ByVal sPath As String) As Boolean
        Try
            Dim oStream As System.IO.FileStream
            oStream = My.Computer.FileSystem.GetFileInfo(sPath).Open(IO.FileMode.Open)

            oStream.Close()

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Sub DOC_Visible_File(ByVal bVisible As Boolean)
        If wdApp Is Nothing Then
            Exit Sub
        End If

        wdApp.Visible = bVisible
    End Sub

#End Region

End Class

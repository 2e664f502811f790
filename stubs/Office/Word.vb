' Stand-in for Microsoft Word, made by CreateObject("Word.Application") where Word can't be had.
' It opens and saves .docx files through DocumentFormat.OpenXml and offers only the members that
' Syreza calls late-bound. A .doc file, or a file it can't read, fails to open. Grouping and
' ungrouping of shapes live in memory only. What Word would show on screen is written to stdout.

Namespace Word

    <ProgId("Word.Application")>
    Public Class Application

        Private _Visible As Boolean

        Public ReadOnly Property Documents As New Documents(Me)
        Public ReadOnly Property Selection As New Selection
        ''' <summary>
        ''' Only stored: no member of this stub reads it, while in Word DisplayAlerts is a
        ''' WdAlertLevel that decides which alerts and message boxes appear.
        ''' </summary>
        Public Property DisplayAlerts As Boolean = True

        ''' <summary> Showing Word prints each document and the selected text. </summary>
        Public Property Visible As Boolean
            Get
                Return _Visible
            End Get
            Set(value As Boolean)
                _Visible = value
                If Not value Then Exit Property
                For Each oDoc As Document In Documents
                    Console.WriteLine("[Word] " & oDoc.FullName)
                    For Each oPara As Paragraph In oDoc.Paragraphs
                        Console.WriteLine(oPara.Range.Text.TrimEnd(ChrW(13), ChrW(7)))
                    Next
                Next
                Console.WriteLine("[Word] Selection: " & If(Selection.Shape Is Nothing, "", "[" & Selection.Shape.Name & "] ") & Selection.Text)
            End Set
        End Property

        ''' <summary> Closes every document without saving. </summary>
        Public Sub Quit()
            ' Takes no arguments, whereas Word's Quit takes SaveChanges and, with it omitted, may
            ' ask whether to save changed documents; here nothing is saved or asked.
            For Each oDoc As Document In Documents.Items.ToArray()
                oDoc.Close()
            Next
        End Sub

    End Class

    Public Class Documents
        Implements IEnumerable

        Friend ReadOnly Items As New List(Of Document)
        Private ReadOnly _App As Application

        Friend Sub New(oApp As Application)
            _App = oApp
        End Sub

        ''' <summary>
        ''' Word's argument positions: 1 file, 3 read-only, 5 password, 8 write password. An open
        ''' document is returned again. The passwords are not needed for a plain .docx.
        ''' </summary>
        Public Function Open(FileName As Object, Optional ConfirmConversions As Object = Nothing,
                             Optional [ReadOnly] As Object = Nothing, Optional AddToRecentFiles As Object = Nothing,
                             Optional PasswordDocument As Object = Nothing, Optional PasswordTemplate As Object = Nothing,
                             Optional Revert As Object = Nothing, Optional WritePasswordDocument As Object = Nothing) As Document
            ' Only FileName and ReadOnly are used, and ConfirmConversions, AddToRecentFiles,
            ' PasswordTemplate and Revert are ignored. An open document therefore comes back with
            ' its unsaved changes even with Revert True, which in Word discards them and reopens
            ' the file.
            Dim sPath As String = Path.GetFullPath(CStr(FileName))
            For Each oDoc As Document In Items
                If oDoc.FullName = sPath Then Return oDoc
            Next
            Dim oNew As New Document(_App, sPath, File.ReadAllBytes(sPath), TypeOf [ReadOnly] Is Boolean AndAlso CBool([ReadOnly]))
            Items.Insert(0, oNew)
            Return oNew
        End Function

        Public Function Add() As Document
            Dim oStream As New MemoryStream
            Using oPackage = WordprocessingDocument.Create(oStream, WordprocessingDocumentType.Document)
                oPackage.AddMainDocumentPart().Document = New W.Document(New W.Body(New W.Paragraph()))
            End Using
            ' FullName stays empty, where Word names a new document such as Document1. Add also
            ' takes none of Word's optional arguments, such as Template.
            Dim oNew As New Document(_App, "", oStream.ToArray(), False)
            Items.Insert(0, oNew)
            Return oNew
        End Function

        ''' <summary> As in Word's collection, the document opened or added last is item 1. </summary>
        Public Function Item(Index As Integer) As Document
            If Index < 1 OrElse Index > Items.Count Then Throw New COMException("The requested member of the collection does not exist.")
            Return Items(Index - 1)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function

    End Class

    Public Class Document

        Private ReadOnly _App As Application
        Private ReadOnly _Stream As New MemoryStream
        Private ReadOnly _Package As WordprocessingDocument
        Private ReadOnly _ReadOnly As Boolean
        Friend ReadOnly Body As W.Body
        Friend ReadOnly ShapeList As New List(Of Shape)

        Public Property FullName As String
        ''' <summary>
        ''' Starts True, and no member of this stub changes it, while Word sets it False after an
        ''' edit and True again after a save.
        ''' </summary>
        Public Property Saved As Boolean = True

        Friend Sub New(oApp As Application, sPath As String, bytes As Byte(), bReadOnly As Boolean)
            _App = oApp
            FullName = sPath
            _ReadOnly = bReadOnly
            _Stream.Write(bytes, 0, bytes.Length)
            _Package = WordprocessingDocument.Open(_Stream, True)
            Body = _Package.MainDocumentPart.Document.Body
            ' The floating shapes, in document order, with their names from the document.
            For Each oAnchor As DW.Anchor In Body.Descendants(Of DW.Anchor)()
                If oAnchor.Ancestors(Of AlternateContentFallback)().Any() Then Continue For
                Dim oData = oAnchor.Descendants(Of DocumentFormat.OpenXml.Drawing.GraphicData)().FirstOrDefault()
                If oData Is Nothing OrElse oData.FirstChild Is Nothing Then Continue For
                ShapeList.Add(New Shape(Me, oData.FirstChild, oAnchor.GetFirstChild(Of DW.DocProperties)()?.Name?.Value))
            Next
        End Sub

        Friend ReadOnly Property App As Application
            Get
                Return _App
            End Get
        End Property

        ''' <summary>
        ''' Body and table-cell paragraphs in document order, with each table row's end mark, as Word
        ''' counts them; text-box paragraphs are not among them.
        ''' </summary>
        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                Dim oList As New List(Of Paragraph)
                AddParagraphs(Body, oList)
                Return New Paragraphs(oList)
            End Get
        End Property

        Private Sub AddParagraphs(oParent As OpenXmlElement, oList As List(Of Paragraph))
            For Each oChild In oParent.ChildElements
                If TypeOf oChild Is W.Paragraph Then
                    oList.Add(New Paragraph(Me, CType(oChild, W.Paragraph), Nothing))
                ElseIf TypeOf oChild Is W.Table Then
                    For Each oRow In oChild.Elements(Of W.TableRow)()
                        For Each oCell In oRow.Elements(Of W.TableCell)()
                            AddParagraphs(oCell, oList)
                        Next
                        oList.Add(New Paragraph(Me, Nothing, oRow))
                    Next
                ElseIf oChild.HasChildren Then
                    AddParagraphs(oChild, oList)
                End If
            Next
        End Sub

        ''' <summary> The top-level tables. </summary>
        Public ReadOnly Property Tables As Tables
            Get
                Return New Tables(Me, Body.Elements(Of W.Table)().ToList())
            End Get
        End Property

        Public ReadOnly Property Shapes As Shapes
            Get
                Return New Shapes(Me)
            End Get
        End Property

        Public Sub Save()
            ' For a new document, Word would show its Save As dialog instead of raising an error.
            If _ReadOnly OrElse FullName = "" Then Throw New COMException("This document is read-only: use SaveAs.")
            SaveAs(FullName)
        End Sub

        Public Sub SaveAs(FileName As Object)
            ' FileFormat and the other arguments of Word's SaveAs are not taken, so the .docx
            ' package is written whatever the extension of FileName.
            _Package.Save()
            FullName = Path.GetFullPath(CStr(FileName))
            File.WriteAllBytes(FullName, _Stream.ToArray())
        End Sub

        ''' <summary> Closes the document; its changes are dropped unless SaveChanges is True. </summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing)
            ' Only a Boolean True saves here. Word also takes WdSaveOptions numbers such as
            ' wdSaveChanges (-1), which this stub treats as not saving, and it may ask when the
            ' argument is omitted.
            If TypeOf SaveChanges Is Boolean AndAlso CBool(SaveChanges) Then Save()
            _Package.Dispose()
            _App.Documents.Items.Remove(Me)
        End Sub

    End Class

    Public Class Paragraphs
        Implements IEnumerable

        Private ReadOnly _Items As List(Of Paragraph)

        Friend Sub New(oItems As List(Of Paragraph))
            _Items = oItems
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Public Function Item(Index As Integer) As Paragraph
            ' An index outside 1 to Count raises the list's ArgumentOutOfRangeException, not the
            ' COM error Word raises for a missing member.
            Return _Items(Index - 1)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function

    End Class

    ''' <summary> A paragraph, or a table row's end mark (Element Nothing, RowEnd set). </summary>
    Public Class Paragraph

        Private ReadOnly _Doc As Document
        Friend ReadOnly Element As W.Paragraph
        Friend ReadOnly RowEnd As W.TableRow

        Friend Sub New(oDoc As Document, oElement As W.Paragraph, oRowEnd As W.TableRow)
            _Doc = oDoc
            Element = oElement
            RowEnd = oRowEnd
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return New Range(_Doc, Me, Nothing)
            End Get
        End Property

    End Class

    Public Class Tables
        Private ReadOnly _Doc As Document
        Private ReadOnly _Items As List(Of W.Table)

        Friend Sub New(oDoc As Document, oItems As List(Of W.Table))
            _Doc = oDoc
            _Items = oItems
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Public Function Item(Index As Integer) As Table
            Return New Table(_Doc, _Items(Index - 1))
        End Function
    End Class

    Public Class Table
        Private ReadOnly _Doc As Document
        Private ReadOnly _Element As W.Table

        Friend Sub New(oDoc As Document, oElement As W.Table)
            _Doc = oDoc
            _Element = oElement
        End Sub

        Public ReadOnly Property Rows As IEnumerable
            Get
                Return _Element.Elements(Of W.TableRow)().Select(Function(oRow, i) New Row(_Doc, oRow, i + 1)).ToList()
            End Get
        End Property

        Public Function Cell(Row As Integer, Column As Integer) As Cell
            Return New Row(_Doc, _Element.Elements(Of W.TableRow)().ElementAt(Row - 1), Row).Cells(Column - 1)
        End Function
    End Class

    Public Class Row
        Private ReadOnly _Doc As Document
        Private ReadOnly _Element As W.TableRow
        Private ReadOnly _Index As Integer

        Friend Sub New(oDoc As Document, oElement As W.TableRow, iIndex As Integer)
            _Doc = oDoc
            _Element = oElement
            _Index = iIndex
        End Sub

        Public ReadOnly Property Cells As List(Of Cell)
            Get
                Return _Element.Elements(Of W.TableCell)().Select(Function(oCell, i) New Cell(_Doc, oCell, _Index, i + 1)).ToList()
            End Get
        End Property
    End Class

    Public Class Cell
        Private ReadOnly _Doc As Document
        Private ReadOnly _Element As W.TableCell

        Public ReadOnly Property RowIndex As Integer
        Public ReadOnly Property ColumnIndex As Integer

        Friend Sub New(oDoc As Document, oElement As W.TableCell, iRow As Integer, iColumn As Integer)
            _Doc = oDoc
            _Element = oElement
            RowIndex = iRow
            ColumnIndex = iColumn
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return New Range(_Doc, Nothing, _Element)
            End Get
        End Property

        Public Sub [Select]()
            Range.Select()
        End Sub
    End Class

    ''' <summary>
    ''' The text of one paragraph (with its mark) or of one table cell (with its end mark). End can
    ''' be moved back to leave marks out; Start counts the characters before it in the document.
    ''' </summary>
    Public Class Range

        Private ReadOnly _Doc As Document
        Private ReadOnly _Para As Paragraph
        Private ReadOnly _Cell As W.TableCell
        Private _Cut As Integer = 0

        Friend Sub New(oDoc As Document, oPara As Paragraph, oCell As W.TableCell)
            _Doc = oDoc
            _Para = oPara
            _Cell = oCell
        End Sub

        Private ReadOnly Property FullText As String
            Get
                If _Cell IsNot Nothing Then
                    Return String.Join(vbCr, _Cell.Elements(Of W.Paragraph)().Select(AddressOf TextOf)) & vbCr & ChrW(7)
                ElseIf _Para.RowEnd IsNot Nothing Then
                    Return vbCr & ChrW(7)
                ElseIf IsLastInCell(_Para.Element) Then
                    Return TextOf(_Para.Element) & vbCr & ChrW(7)
                End If
                Return TextOf(_Para.Element) & vbCr
            End Get
        End Property

        Public ReadOnly Property Text As String
            Get
                Dim sText As String = FullText
                Return sText.Substring(0, System.Math.Max(0, sText.Length - _Cut))
            End Get
        End Property

        Public ReadOnly Property Start As Integer
            Get
                Dim iPos As Integer = 0
                For Each oPara As Paragraph In _Doc.Paragraphs
                    If oPara.RowEnd Is Nothing AndAlso (oPara.Element Is _Para?.Element OrElse oPara.Element.Ancestors(Of W.TableCell)().Contains(_Cell)) Then Exit For
                    iPos += oPara.Range.Text.Length
                Next
                Return iPos
            End Get
        End Property

        Public Property [End] As Integer
            Get
                Return Start + Text.Length
            End Get
            Set(value As Integer)
                _Cut = Start + FullText.Length - value
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Runs())
            End Get
        End Property

        Public Sub [Select]()
            _Doc.App.Selection.SetTo(Me, Nothing)
        End Sub

        ''' <summary> wdWithInTable (12), wdActiveEndPageNumber (3), wdFirstCharacterLineNumber (10). </summary>
        Public Function Information(Type As Integer) As Object
            Select Case Type
                Case 12
                    Return _Cell IsNot Nothing OrElse _Para.RowEnd IsNot Nothing OrElse _Para.Element.Ancestors(Of W.TableCell)().Any()
                ' Pages and lines are counted only from page breaks, page-break-before, section
                ' properties, line breaks and paragraphs, not from layout as in Word. Text that
                ' flows onto a new page, or wraps onto more lines, is not counted.
                Case 3, 10
                    Dim iPage As Integer = 1
                    Dim iLine As Integer = 1
                    For Each oPara As Paragraph In _Doc.Paragraphs
                        Dim bThis As Boolean = oPara.RowEnd Is Nothing AndAlso oPara.Element Is _Para?.Element
                        If oPara.RowEnd Is Nothing AndAlso oPara.Element.ParagraphProperties?.PageBreakBefore IsNot Nothing Then
                            iPage += 1
                            iLine = 1
                        End If
                        If bThis AndAlso Type = 10 Then Return iLine
                        For Each sChar As Char In oPara.Range.Text
                            If sChar = ChrW(12) Then
                                iPage += 1
                                iLine = 1
                            ElseIf sChar = ChrW(11) Then
                                iLine += 1
                            End If
                        Next
                        If bThis Then Return iPage
                        ' A row counts as one line, whatever its cells hold.
                        If oPara.RowEnd IsNot Nothing OrElse Not oPara.Element.Ancestors(Of W.TableCell)().Any() Then iLine += 1
                        If oPara.RowEnd Is Nothing AndAlso oPara.Element.ParagraphProperties?.SectionProperties IsNot Nothing Then
                            iPage += 1
                            iLine = 1
                        End If
                    Next
                    Return If(Type = 3, iPage, iLine)
            End Select
            ' Word offers many more Information types, and any type other than these three raises
            ' this error here.
            Throw New COMException("Information(" & Type & ") is not offered by this stand-in.")
        End Function

        Friend Function Runs() As List(Of W.Run)
            If _Cell IsNot Nothing Then Return _Cell.Elements(Of W.Paragraph)().SelectMany(AddressOf RunsOf).ToList()
            If _Para.RowEnd IsNot Nothing Then Return New List(Of W.Run)
            Return RunsOf(_Para.Element)
        End Function

        ''' <summary> Typing over the range: a cell gets the new paragraphs, a paragraph keeps the text after the range. </summary>
        Friend Sub TypeText(sText As String)
            If _Cell IsNot Nothing Then
                SetStoryText(_Cell, sText)
            ElseIf _Para.RowEnd Is Nothing Then
                Dim sOld As String = TextOf(_Para.Element)
                SetParagraphText(_Para.Element, sText & sOld.Substring(System.Math.Min(sOld.Length, Text.Length)))
            End If
        End Sub

        Private Shared Function IsLastInCell(oPara As W.Paragraph) As Boolean
            Return TypeOf oPara.Parent Is W.TableCell AndAlso oPara.NextSibling(Of W.Paragraph)() Is Nothing
        End Function

        ' ---- text of the document's own runs, not of text boxes anchored in them ----

        Friend Shared Function RunsOf(oPara As W.Paragraph) As List(Of W.Run)
            Return oPara.Descendants(Of W.Run)().Where(Function(r) r.Ancestors(Of W.Paragraph)().First() Is oPara).ToList()
        End Function

        Friend Shared Function TextOf(oPara As W.Paragraph) As String
            Dim sb As New System.Text.StringBuilder
            For Each oRun In RunsOf(oPara)
                For Each oChild In oRun.ChildElements
                    If TypeOf oChild Is W.Text Then
                        sb.Append(oChild.InnerText)
                    ElseIf TypeOf oChild Is W.TabChar Then
                        sb.Append(vbTab)
                    ElseIf TypeOf oChild Is W.Break Then
                        sb.Append(If(CType(oChild, W.Break).Type?.Value = W.BreakValues.Page, ChrW(12), ChrW(11)))
                    ElseIf TypeOf oChild Is W.CarriageReturn Then
                        sb.Append(ChrW(11))
                    End If
                Next
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Puts sText in place of the paragraph's text, in one run formatted as its first text run;
        ''' runs that anchor shapes stay.
        ''' </summary>
        Friend Shared Sub SetParagraphText(oPara As W.Paragraph, sText As String)
            Dim oTextRuns = RunsOf(oPara).Where(Function(r) r.Elements(Of W.Text)().Any() OrElse r.Elements(Of W.TabChar)().Any() OrElse r.Elements(Of W.Break)().Any()).ToList()
            Dim oNew As New W.Run()
            If oTextRuns.Count > 0 Then
                If oTextRuns(0).RunProperties IsNot Nothing Then oNew.RunProperties = CType(oTextRuns(0).RunProperties.CloneNode(True), W.RunProperties)
                oTextRuns(0).InsertBeforeSelf(oNew)
            Else
                Dim oLast = RunsOf(oPara).LastOrDefault()
                If oLast IsNot Nothing Then oNew.RunProperties = CType(oLast.RunProperties?.CloneNode(True), W.RunProperties)
                oPara.AppendChild(oNew)
            End If
            For Each oRun In oTextRuns
                For Each oChild In oRun.ChildElements.Where(Function(c) TypeOf c Is W.Text OrElse TypeOf c Is W.TabChar OrElse TypeOf c Is W.Break OrElse TypeOf c Is W.CarriageReturn).ToList()
                    oChild.Remove()
                Next
                If Not oRun.ChildElements.Any(Function(c) Not TypeOf c Is W.RunProperties) Then oRun.Remove()
            Next
            Dim sPart As String = ""
            For Each sChar As Char In sText & ChrW(0)
                If sChar <> vbTab AndAlso sChar <> ChrW(11) AndAlso sChar <> ChrW(12) AndAlso sChar <> ChrW(0) Then
                    sPart &= sChar
                    Continue For
                End If
                If sPart <> "" Then oNew.AppendChild(New W.Text(sPart) With {.Space = SpaceProcessingModeValues.Preserve})
                sPart = ""
                If sChar = vbTab Then oNew.AppendChild(New W.TabChar())
                If sChar = ChrW(11) Then oNew.AppendChild(New W.Break())
                If sChar = ChrW(12) Then oNew.AppendChild(New W.Break() With {.Type = W.BreakValues.Page})
            Next
        End Sub

        ''' <summary> Puts sText, one paragraph a vbCr-separated part, in place of a cell's or text box's paragraphs. </summary>
        Friend Shared Sub SetStoryText(oStory As OpenXmlCompositeElement, sText As String)
            Dim oParas = oStory.Elements(Of W.Paragraph)().ToList()
            Dim sParts() As String = Split(sText, vbCr)
            Dim oFirst As W.Paragraph = oParas(0)
            For Each oPara In oParas.Skip(1)
                oPara.Remove()
            Next
            Dim oTemplate = CType(oFirst.CloneNode(True), W.Paragraph)
            SetParagraphText(oFirst, sParts(0))
            Dim oPrevious As W.Paragraph = oFirst
            For Each sPart In sParts.Skip(1)
                Dim oNew = CType(oTemplate.CloneNode(True), W.Paragraph)
                SetParagraphText(oNew, sPart)
                oPrevious.InsertAfterSelf(oNew)
                oPrevious = oNew
            Next
        End Sub

    End Class

    ''' <summary> The font of some runs; Color is Word's RGB value (red + green * 256 + blue * 65536). </summary>
    Public Class Font
        Private ReadOnly _Runs As List(Of W.Run)
        Private _Color As Integer

        Friend Sub New(oRuns As List(Of W.Run))
            _Runs = oRuns
        End Sub

        Public Property Color As Integer
            Get
                ' Gives back only the last value set through this Font object, or 0 before any,
                ' not the runs' colour as Word reports it.
                Return _Color
            End Get
            Set(value As Integer)
                _Color = value
                Dim sHex As String = (value And &HFF).ToString("X2") & ((value >> 8) And &HFF).ToString("X2") & ((value >> 16) And &HFF).ToString("X2")
                For Each oRun In _Runs
                    If oRun.RunProperties Is Nothing Then oRun.RunProperties = New W.RunProperties()
                    oRun.RunProperties.Color = New W.Color() With {.Val = sHex}
                Next
            End Set
        End Property
    End Class

    ''' <summary> The selected range or shape of the active document. </summary>
    Public Class Selection
        Private _Range As Range
        Friend Shape As Shape

        Friend Sub SetTo(oRange As Range, oShape As Shape)
            _Range = oRange
            Shape = oShape
        End Sub

        Public ReadOnly Property Text As String
            Get
                If Shape IsNot Nothing Then Return Shape.TextFrame.TextRange.Text
                Return If(_Range?.Text, "")
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                If Shape IsNot Nothing Then Return Shape.TextFrame.TextRange.Font
                Return New Font(If(_Range?.Runs(), New List(Of W.Run)))
            End Get
        End Property

        Public Sub TypeText(Text As String)
            ' Nothing is typed when no range has been selected through Select, whereas Word always
            ' has an insertion point to type at.
            _Range?.TypeText(Text)
        End Sub

        ''' <summary> Scrolls to the selection: nothing to do without a screen. </summary>
        Public Function [GoTo](Optional What As Object = Nothing) As Selection
            ' Word's Selection.GoTo moves the insertion point to the item named and returns a
            ' Range; here What is ignored and the Selection itself comes back.
            Return Me
        End Function
    End Class

    ''' <summary>
    ''' The floating shapes of a document. Ungrouped groups leave the list and their members join its
    ''' end; Range(names).Group puts a new group in their place.
    ''' </summary>
    Public Class Shapes
        Implements IEnumerable

        Private ReadOnly _Doc As Document

        Friend Sub New(oDoc As Document)
            _Doc = oDoc
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Doc.ShapeList.Count
            End Get
        End Property

        Public Function Item(Index As Integer) As Shape
            Return _Doc.ShapeList(Index - 1)
        End Function

        Public Function Range(Index As Object) As ShapeRange
            Dim sNames = CType(Index, IEnumerable).Cast(Of Object)().Select(Function(o) CStr(o)).ToList()
            Return New ShapeRange(_Doc, _Doc.ShapeList.Where(Function(s) sNames.Contains(s.Name)).ToList())
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Doc.ShapeList.ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary> Some shapes; members that were ungrouped since drop out. </summary>
    Public Class ShapeRange
        Implements IEnumerable

        Private ReadOnly _Doc As Document
        Private ReadOnly _Items As List(Of Shape)

        Friend Sub New(oDoc As Document, oItems As List(Of Shape))
            _Doc = oDoc
            _Items = oItems
        End Sub

        Private ReadOnly Property Live As List(Of Shape)
            Get
                Return _Items.Where(Function(s) Not s.Ungrouped).ToList()
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Live.Count
            End Get
        End Property

        Public Function Item(Index As Integer) As Shape
            Return Live(Index - 1)
        End Function

        Public Function Group() As Shape
            Dim oGroup As New Shape(_Doc, Nothing, "Group " & (_Doc.ShapeList.Count + 1))
            oGroup.Children.AddRange(Live)
            Dim iAt As Integer = _Doc.ShapeList.IndexOf(Live(0))
            _Doc.ShapeList.RemoveAll(Function(s) oGroup.Children.Contains(s))
            _Doc.ShapeList.Insert(System.Math.Min(System.Math.Max(iAt, 0), _Doc.ShapeList.Count), oGroup)
            Return oGroup
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Live.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' A floating shape: a text box (Type 17), another shape (1), a group (6) or a picture (13).
    ''' </summary>
    Public Class Shape
        Private ReadOnly _Doc As Document
        Private ReadOnly _Story As W.TextBoxContent
        Private ReadOnly _TextBox As Boolean
        Private ReadOnly _Picture As Boolean
        Friend ReadOnly Children As New List(Of Shape)
        Friend Ungrouped As Boolean = False

        Public Property Name As String

        Friend Sub New(oDoc As Document, oElement As OpenXmlElement, sName As String)
            _Doc = oDoc
            Name = sName
            If TypeOf oElement Is WPS.WordprocessingShape Then
                Dim oShape = CType(oElement, WPS.WordprocessingShape)
                If Name Is Nothing Then Name = oShape.GetFirstChild(Of WPS.NonVisualDrawingProperties)()?.Name?.Value
                _Story = oShape.GetFirstChild(Of WPS.TextBoxInfo2)()?.TextBoxContent
                _TextBox = If(oShape.GetFirstChild(Of WPS.NonVisualDrawingShapeProperties)()?.TextBox?.Value, False)
            ElseIf TypeOf oElement Is WPG.WordprocessingGroup OrElse TypeOf oElement Is WPG.GroupShape Then
                If Name Is Nothing Then Name = oElement.GetFirstChild(Of WPG.NonVisualDrawingProperties)()?.Name?.Value
                For Each oChild In oElement.ChildElements
                    If TypeOf oChild Is WPS.WordprocessingShape OrElse TypeOf oChild Is WPG.GroupShape Then Children.Add(New Shape(oDoc, oChild, Nothing))
                Next
            Else
                _Picture = oElement IsNot Nothing
            End If
        End Sub

        Public ReadOnly Property Type As Integer
            Get
                If _TextBox Then Return 17
                If _Picture Then Return 13
                If _Story Is Nothing AndAlso Children.Count > 0 Then Return 6
                Return 1
            End Get
        End Property

        Public ReadOnly Property TextFrame As TextFrame
            Get
                Return New TextFrame(_Story)
            End Get
        End Property

        Public ReadOnly Property GroupItems As ShapeRange
            Get
                Return New ShapeRange(_Doc, Children)
            End Get
        End Property

        Public Sub [Select]()
            _Doc.App.Selection.SetTo(Nothing, Me)
        End Sub

        ''' <summary> The group leaves the document's shapes and its members join their end. </summary>
        Public Function Ungroup() As ShapeRange
            If Type <> 6 Then Throw New COMException("This member can only be accessed for a group.")
            _Doc.ShapeList.Remove(Me)
            _Doc.ShapeList.AddRange(Children)
            Ungrouped = True
            Return New ShapeRange(_Doc, Children.ToList())
        End Function
    End Class

    Public Class TextFrame
        Private ReadOnly _Story As W.TextBoxContent

        Friend Sub New(oStory As W.TextBoxContent)
            _Story = oStory
        End Sub

        Public ReadOnly Property TextRange As TextRange
            Get
                Return New TextRange(_Story)
            End Get
        End Property
    End Class

    ''' <summary> A shape's text: its paragraphs, each ended by vbCr. </summary>
    Public Class TextRange
        Private ReadOnly _Story As W.TextBoxContent

        Friend Sub New(oStory As W.TextBoxContent)
            _Story = oStory
        End Sub

        Public Property Text As String
            Get
                If _Story Is Nothing Then Return ""
                Return String.Concat(_Story.Elements(Of W.Paragraph)().Select(Function(p) Range.TextOf(p) & vbCr))
            End Get
            Set(value As String)
                If _Story Is Nothing Then Throw New COMException("This shape has no text frame.")
                If value.EndsWith(vbCr) Then value = value.Substring(0, value.Length - 1)
                Range.SetStoryText(_Story, value)
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                If _Story Is Nothing Then Return New Font(New List(Of W.Run))
                Return New Font(_Story.Elements(Of W.Paragraph)().SelectMany(AddressOf Range.RunsOf).ToList())
            End Get
        End Property
    End Class

End Namespace

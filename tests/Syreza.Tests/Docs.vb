''' <summary> Makes small .docx and .xlsx files as Office writes them, and reads a document's text back. </summary>
Friend Module Docs

    ''' <summary>
    ''' Every prefix the fragments below use (w, wp, a, wps, wpg) is declared once on the document
    ''' element by Make. That lets P, Table, Shape and Group return bare fragments, which are valid
    ''' only inside it.
    ''' </summary>
    Private Const NS As String = "xmlns:w=""http://schemas.openxmlformats.org/wordprocessingml/2006/main"" xmlns:wp=""http://schemas.openxmlformats.org/drawingml/2006/wordprocessingDrawing"" xmlns:a=""http://schemas.openxmlformats.org/drawingml/2006/main"" xmlns:wps=""http://schemas.microsoft.com/office/word/2010/wordprocessingShape"" xmlns:wpg=""http://schemas.microsoft.com/office/word/2010/wordprocessingGroup"""

    ''' <summary> A fresh folder for one test's documents. </summary>
    Public Function Folder() As String
        ' The GUID in N format adds 32 hex digits without dashes, so tests running at the same
        ' time get separate folders; nothing here deletes them.
        Dim sDir = Path.Combine(Path.GetTempPath(), "syreza-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Return sDir
    End Function

    Public Function P(sText As String) As String
        ' sText goes in as raw XML, so characters such as < or & must come already escaped.
        ' xml:space preserve keeps leading and trailing spaces in the text.
        Return "<w:p><w:r><w:t xml:space=""preserve"">" & sText & "</w:t></w:r></w:p>"
    End Function

    Public Function Table(ParamArray sRows()() As String) As String
        ' Each inner array is one row, and each string is one cell holding a single paragraph.
        ' Table({"a", "b"}, {"c"}) gives a first row of two cells and a second row of one; no
        ' table properties or grid are written.
        Return "<w:tbl>" & String.Concat(sRows.Select(Function(r) "<w:tr>" & String.Concat(r.Select(Function(c) "<w:tc>" & P(c) & "</w:tc>")) & "</w:tr>")) & "</w:tbl>"
    End Function

    ''' <summary> A paragraph anchoring a floating text box (or, with bTextBox False, a rectangle with text). </summary>
    Public Function Shape(sName As String, sText As String, Optional bTextBox As Boolean = True) As String
        ' sName goes both into docPr, where the stub's Document reads shape names first, and into
        ' the shape's own cNvPr.
        Return Anchor(sName, "wordprocessingShape", Wsp(sName, sText, bTextBox))
    End Function

    ''' <summary> A paragraph anchoring a group of text boxes, each given as name and text. </summary>
    Public Function Group(sName As String, ParamArray sBoxes()() As String) As String
        ' Each box is an array of name then text. The group gets its name only through docPr,
        ' since its cNvGrpSpPr is empty.
        Return Anchor(sName, "wordprocessingGroup", "<wpg:wgp><wpg:cNvGrpSpPr/><wpg:grpSpPr/>" & String.Concat(sBoxes.Select(Function(b) Wsp(b(0), b(1), True))) & "</wpg:wgp>")
    End Function

    Private Function Wsp(sName As String, sText As String, bTextBox As Boolean) As String
        ' txBox="1" is what the stub's Shape reads as a text box (Type 17); without it, the same
        ' shape with a text story is Type 1.
        Return "<wps:wsp><wps:cNvPr id=""2"" name=""" & sName & """/><wps:cNvSpPr" & If(bTextBox, " txBox=""1""", "") & "/><wps:txbx><w:txbxContent>" & P(sText) & "</w:txbxContent></wps:txbx><wps:bodyPr/></wps:wsp>"
    End Function

    Private Function Anchor(sName As String, sKind As String, sGraphic As String) As String
        ' Position, wrapping and size are fixed, and the extent of 914400 by 457200 EMU is one
        ' inch by half an inch.
        Return "<w:p><w:r><w:drawing><wp:anchor simplePos=""0"" relativeHeight=""1"" behindDoc=""0"" locked=""0"" layoutInCell=""1"" allowOverlap=""1""><wp:simplePos x=""0"" y=""0""/>" &
               "<wp:positionH relativeFrom=""column""><wp:posOffset>0</wp:posOffset></wp:positionH><wp:positionV relativeFrom=""paragraph""><wp:posOffset>0</wp:posOffset></wp:positionV>" &
               "<wp:extent cx=""914400"" cy=""457200""/><wp:wrapNone/><wp:docPr id=""1"" name=""" & sName & """/><a:graphic><a:graphicData uri=""http://schemas.microsoft.com/office/word/2010/" & sKind & """>" &
               sGraphic & "</a:graphicData></a:graphic></wp:anchor></w:drawing></w:r></w:p>"
    End Function

    Public Function Make(sDir As String, sName As String, ParamArray sBody() As String) As String
        ' The body fragments go in the order given, followed by an empty sectPr, and the file's
        ' full path is returned.
        Return Zip(Path.Combine(sDir, sName), "word/document.xml", "application/vnd.openxmlformats-officedocument.wordprocessingml.document.main+xml",
                   "<w:document " & NS & "><w:body>" & String.Concat(sBody) & "<w:sectPr/></w:body></w:document>")
    End Function

    ''' <summary> A workbook of one sheet; each row is given from column A, "" leaves a cell empty. </summary>
    Public Function Workbook(sDir As String, sName As String, ParamArray sRows()() As String) As String
        ' Zip writes the workbook part and its content types, including the override for sheet1
        ' because the main part starts with xl. The archive is then reopened in Update mode to add
        ' the workbook's relationship and the sheet.
        Dim sPath = Zip(Path.Combine(sDir, sName), "xl/workbook.xml", "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml",
                        "<workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships""><sheets><sheet name=""Sheet1"" sheetId=""1"" r:id=""rId1""/></sheets></workbook>")
        Using oZip = ZipFile.Open(sPath, ZipArchiveMode.Update)
            Write(oZip, "xl/_rels/workbook.xml.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet1.xml""/></Relationships>")
            ' A cell's reference is the letter with code 65 + j followed by row number i + 1, so
            ' the second string of the first row lands in B1. Only columns A to Z are reachable,
            ' and an empty string leaves out the c element without shifting later cells.
            Write(oZip, "xl/worksheets/sheet1.xml", "<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData>" &
                  String.Concat(sRows.Select(Function(r, i) "<row r=""" & (i + 1) & """>" & String.Concat(r.Select(Function(c, j) If(c = "", "", "<c r=""" & ChrW(65 + j) & (i + 1) & """ t=""inlineStr""><is><t>" & c & "</t></is></c>"))) & "</row>")) &
                  "</sheetData></worksheet>")
        End Using
        Return sPath
    End Function

    ''' <summary> An Office package whose main part sMain, of content type sType, holds sXml. </summary>
    Private Function Zip(sPath As String, sMain As String, sType As String, sXml As String) As String
        ' Create mode makes a new archive and raises an error if the file already exists, so each
        ' name can be made only once per folder.
        Using oZip = ZipFile.Open(sPath, ZipArchiveMode.Create)
            Write(oZip, "[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/" & sMain & """ ContentType=""" & sType & """/>" &
                  If(sMain.StartsWith("xl"), "<Override PartName=""/xl/worksheets/sheet1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/>", "") & "</Types>")
            Write(oZip, "_rels/.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""" & sMain & """/></Relationships>")
            Write(oZip, sMain, sXml)
        End Using
        Return sPath
    End Function

    ''' <summary> The document's text runs, in order. </summary>
    Public Function Texts(sPath As String) As List(Of String)
        Using oZip = ZipFile.OpenRead(sPath)
            Using oReader As New StreamReader(oZip.GetEntry("word/document.xml").Open())
                ' The match needs > or a space right after <w:t, so w:tbl, w:tc and w:tr are not
                ' taken. The captured text is raw XML with entities still escaped, self-closing
                ' w:t elements are missed, and text-box runs count too because they sit in the
                ' same part.
                Return Regex.Matches(oReader.ReadToEnd(), "<w:t(?: [^>]*)?>([^<]*)</w:t>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
            End Using
        End Using
    End Function

    Private Sub Write(oZip As ZipArchive, sName As String, sXml As String)
        Using oWriter As New StreamWriter(oZip.CreateEntry(sName).Open())
            ' The XML declaration is written ahead of each part, and StreamWriter's default UTF-8
            ' encoding has no byte order mark.
            oWriter.Write("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & sXml)
        End Using
    End Sub

End Module

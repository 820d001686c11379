Namespace MSOffice.Excel

    ' The Excel wrappers, run against the Excel stand-in (stubs/Excel). Each test quits the
    ' instance it started, so none stays registered as running.
    Public Class ExcelTests
        Implements IDisposable

        ''' <summary>
        ''' xUnit builds a new instance for each test, so each test starts its own Excel and a fresh
        ''' temp folder; Dispose quits that Excel and deletes the folder with everything saved into
        ''' it.
        ''' </summary>
        Private ReadOnly app As Application = Application.ConnectToNew()
        Private ReadOnly folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName

        Public Sub Dispose() Implements IDisposable.Dispose
            app.Quit()
            IO.Directory.Delete(folder, True)
        End Sub

        Private Function PathOf(name As String) As String
            Return IO.Path.Combine(folder, name)
        End Function

        ' A new, active workbook with one sheet for each name, which also stands in its cell A1.
        Private Function BookWith(ParamArray names As String()) As Workbook
            ' Set before Add so the book gets exactly one sheet per name; the setting stays on app
            ' for any later book.
            app.SheetsInNewWorkbook = names.Length
            Dim book = app.Workbooks.Add()
            For i = 1 To names.Length
                book.Worksheets(i).Name = names(i - 1)
                book.Worksheets(i).Range("A1").Value = names(i - 1)
            Next
            Return book
        End Function

        ''' <summary>
        ''' Sheet names joined in sheet order, such as "Data,Notes"; Worksheets is indexed from 1.
        ''' </summary>
        Private Shared Function Order(book As Workbook) As String
            Return String.Join(",", Enumerable.Range(1, book.Worksheets.Count).Select(Function(i) book.Worksheets(i).Name))
        End Function

        <Fact>
        Public Sub StartsAttachesAndSetsTheApplication()
            app.Visible = True
            app.DisplayAlerts = False
            app.SheetsInNewWorkbook = 2
            ' Connect attaches to the running instance, so the settings made through app show
            ' there, and the book it adds becomes app's active one with the two sheets set above.
            Dim attached = Application.Connect()
            Assert.True(attached.Visible)
            Assert.False(attached.DisplayAlerts)
            attached.Workbooks.Add().Worksheets(1).Range("A1").Value = "shared"
            Assert.Equal(2, app.ActiveWorkbook.Worksheets.Count)
            Assert.Equal("shared", app.ActiveWorkbook.Worksheets(1).Range("A1").Value)
            ' Quitting through the attached object ends the one instance, so a further Connect
            ' finds nothing to attach to.
            attached.Quit()
            Assert.ThrowsAny(Of Exception)(Function() Application.Connect())
        End Sub

        <Fact>
        Public Sub SavesOpensAndProtectsWorkbooks()
            Dim book = BookWith("data")
            Dim sheet = book.Worksheets(1)
            ' A3 first evaluates to 2*3+1 = 7, which book.xlsx and copy.xlsx both get; with A1 = 5
            ' it becomes 16, and app.Save writes that into book.xlsx only, hence 16 and 7 on
            ' reopening.
            sheet.Range("A1").Value = 2
            sheet.Range("A2").Value = 3
            sheet.Range("A3").Formula = "=A1*A2+1"
            book.Author = "Ann"
            book.SaveAs(PathOf("book.xlsx"))
            book.SaveCopyAs(PathOf("copy.xlsx"))
            sheet.Range("A1").Value = 5
            app.Save()
            book.Protect("pw")
            Assert.ThrowsAny(Of Exception)(Sub() book.Unprotect("other"))
            book.Unprotect("pw")
            app.Workbooks.Close()
            Assert.Equal(0, app.Workbooks.Count)

            Dim saved = app.Workbooks.Open(PathOf("book.xlsx"))
            Assert.Equal("book.xlsx", saved.Name)
            Assert.Equal("Ann", saved.Author)
            Assert.Equal(16.0, saved.Worksheets(1).Range("A3").Value)
            ' Setting Name renames the file on disk; FullName then reports the moved path.
            saved.Name = "renamed.xlsx"
            saved.FullName = PathOf("moved.xlsx")
            Assert.True(IO.File.Exists(PathOf("renamed.xlsx")))
            Assert.Equal(PathOf("moved.xlsx"), saved.FullName)
            Dim copy = app.Workbooks.Open(PathOf("copy.xlsx"), [readOnly]:=True)
            Assert.True(copy.ReadOnly)
            Assert.Equal(7.0, copy.Worksheets(1).Range("A3").Value)
            Assert.Equal("copy.xlsx", app.ActiveWorkbook.Name)
        End Sub

        <Fact>
        Public Sub AddsCopiesMovesAndDeletesWorksheets()
            Dim book = BookWith("Data")
            Dim sheets = book.Worksheets
            Dim first = sheets(1)
            ' Order becomes Data,Notes; CopyToAfter with no argument places the copy, named "Notes
            ' (2)", right after Notes.
            Dim added = sheets.Add(after:=first)
            added.Name = "Notes"
            added.Range("A1").Value = "note"
            Dim copy = added.CopyToAfter()
            Assert.Equal("Notes (2)", copy.Name)
            Assert.Equal("note", copy.Range("A1").Value)
            ' Moving the copy in front of Data makes it the first sheet, so its Previous is
            ' Nothing.
            copy.Move(before:=first)
            Assert.Equal("Notes (2),Data,Notes", Order(book))
            Assert.Equal("Data", copy.Next.Name)
            Assert.Null(copy.Previous)
            Assert.Equal("Data", sheets("Notes").Previous.Name)

            ' Compared by ARGB because Color equality also compares the name, which a colour
            ' rebuilt from an OLE value lacks; sheets(1) is the copy after the move.
            copy.Tab.Color = Drawing.Color.Red
            Assert.Equal(Drawing.Color.Red.ToArgb(), sheets(1).Tab.Color.ToArgb())
            added.Visible = XlSheetVisibility.xlSheetHidden
            Assert.Equal(XlSheetVisibility.xlSheetHidden, sheets("Notes").Visible)
            ' True replaces the selection, so Data becomes the active sheet.
            first.Select(True)
            Assert.Equal("Data", app.ActiveSheet.Name)
            copy.Delete()
            Assert.Equal("Data,Notes", Order(book))
        End Sub

        <Fact>
        Public Sub ReadsAndWritesCells()
            Dim sheet = BookWith("Cells").Worksheets(1)
            Dim block = sheet.Range("A1:B2")
            ' The 2x2 array fills row by row, A1=1, B1=2, A2=3, B2=4, so the SUM in A3 (Cells(3,
            ' 1)) is 10.
            block.Value = New Object(,) {{1, 2}, {3, 4}}
            sheet.Cells(3, 1).Formula = "=SUM(A1:B2)"
            ' A string starting with = is taken as a formula, so B3 is A3*2 = 20.
            sheet.Range("B3").Value2 = "=A3*2"
            ' The formula is relative to C2, so C3 receives =A3*2, which is 20.
            sheet.Range("C2:C3").Formula = "=A2*2"
            sheet.Range("C1").Value = New Date(2024, 1, 2)
            ' Text shows the formatted value "10.00" while Value stays 10.
            sheet.Range("A3").NumberFormat = "0.00"
            app.Calculate()

            Assert.Equal(10.0, sheet.Range("A3").Value)
            Assert.Equal("=SUM(A1:B2)", sheet.Range("A3").Formula)
            Assert.Equal("10.00", sheet.Range("A3").Text)
            Assert.Equal(20.0, sheet.Rows(3).Cells(1, 2).Value)
            Assert.Equal("=A3*2", sheet.Range("C3").Formula)
            Assert.Equal(20.0, sheet.Range("C3").Value)
            ' Item counts along each row first within A1:B2, so 3 is A2; Columns(2).Item(2) is B2.
            Assert.Equal(3.0, block(3).Value)
            Assert.Equal(4.0, sheet.Columns(2).Item(2).Value)
            ' Value2 returns the date as its OLE Automation number, while Value returns the Date.
            Assert.Equal(New Date(2024, 1, 2).ToOADate(), sheet.Range("C1").Value2)
            Dim used = sheet.UsedRange
            ' The used range is A1:C3, read as a 1-based array: (3, 2) is B3 = 20 and (1, 3) is
            ' the date in C1; 9 cells over 3 rows.
            Dim values As Object(,) = used.Value
            Assert.Equal(1, values.GetLowerBound(0))
            Assert.Equal(20.0, values(3, 2))
            Assert.Equal(New Date(2024, 1, 2), values(1, 3))
            Assert.Equal(9, used.Count)
            Assert.Equal(3, used.Rows.Count)
            Assert.Equal(3, sheet.Range("B3").Row)
            Assert.Equal(2, sheet.Range("B3").Column)
        End Sub

        <Fact>
        Public Sub FormatsAndEditsCells()
            Dim book = BookWith("Hello world")
            Dim sheet = book.Worksheets(1)
            Dim cell = sheet.Range("A1")
            cell.Font.Bold = True
            cell.Font.Size = 14
            cell.Font.Color = Drawing.Color.Blue
            ' Characters counts from 1, so start 7 with length 5 covers "world" in "Hello world".
            cell.Characters(7, 5).Font.Italic = True
            Assert.Equal("world", cell.Characters(7, 5).Text)
            sheet.Range("B1:C1").ColumnWidth = 20
            sheet.Range("A2").RowHeight = 30
            sheet.Range("B2").Value = "merged away"
            ' Merging keeps only A2's value, so B2's text is gone after reopening.
            sheet.Range("A2:B2").Merge()
            ' Copy carries value and font formatting into D1, checked after reopening.
            cell.Copy(sheet.Range("D1"))
            sheet.Range("E2").Value = "gone"
            sheet.Range("E2").Font.Italic = True
            ' Clear removes both value and formatting; ClearContents further down keeps the bold
            ' font until ClearFormats.
            sheet.Range("E2").Clear()
            Assert.Null(sheet.Range("E2").Value)
            Assert.False(sheet.Range("E2").Font.Italic)
            sheet.Range("A3:B3").Merge()
            ' After UnMerge, B3 takes its own value again and keeps it through the save.
            sheet.Range("A3:B3").UnMerge()
            sheet.Range("B3").Value = "kept"
            book.SaveAs(PathOf("format.xlsx"))

            Dim again = app.Workbooks.Open(PathOf("format.xlsx")).Worksheets(1)
            Assert.Equal("Hello world", again.Range("D1").Value)
            Assert.True(again.Range("D1").Font.Bold)
            Assert.Equal(14.0, again.Range("D1").Font.Size)
            Assert.Equal(Drawing.Color.Blue.ToArgb(), again.Range("A1").Font.Color.ToArgb())
            Assert.True(again.Range("A1").Characters(7, 5).Font.Italic)
            Assert.False(again.Range("A1").Characters(1, 5).Font.Italic)
            Assert.Equal(20.0, again.Range("B1:C1").ColumnWidth)
            Assert.Equal(30.0, again.Range("A2").RowHeight)
            Assert.Null(again.Range("B2").Value)
            Assert.Equal("kept", again.Range("B3").Value)

            again.Range("A1").Insert(XlInsertShiftDirection.xlShiftDown, XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Assert.Equal("Hello world", again.Range("A2").Value)
            again.Range("D1").ClearContents()
            Assert.Null(again.Range("D1").Value)
            Assert.True(again.Range("D1").Font.Bold)
            again.Range("D1").ClearFormats()
            Assert.False(again.Range("D1").Font.Bold)
            ' Two comma-separated areas; the second, D4, starts in row 4.
            Dim areas = again.Range("A1:B2,D4").Areas
            Assert.Equal(2, areas.Count)
            Assert.Equal(4, areas(2).Row)
        End Sub

        <Fact>
        Public Sub AddsPicturesAndCallouts()
            ' A small PNG written to disk for both picture calls; each Add call adds one shape,
            ' three in all.
            Using bitmap As New Drawing.Bitmap(40, 20)
                bitmap.Save(PathOf("dot.png"), Drawing.Imaging.ImageFormat.Png)
            End Using
            Dim shapes = BookWith("Shapes").Worksheets(1).Shapes
            shapes.AddPicture(PathOf("dot.png"), False, True, 0, 0)
            shapes.AddPicture2(PathOf("dot.png"), True, False, 30, 30, 60, 30)
            shapes.AddCallout(MSOffice.Shared.MsoCalloutType.msoCalloutTwo, 10, 10, 80, 40)
            Assert.Equal(3, shapes.Count)
        End Sub

        <Fact>
        Public Sub PrintsToFile()
            Dim book = BookWith("one", "two", "three")
            book.Worksheets(2).Range("B1").Formula = "=1+1"
            ' From 2 to 2 prints only sheet two; each row comes out as its values joined by tabs
            ' with a trailing LF, the formula as its result 2.
            book.Worksheets.PrintOut(2, 2, printToFile:=True, prToFileName:=PathOf("printed.txt"))
            Assert.Equal("two" & vbTab & "2" & vbLf, IO.File.ReadAllText(PathOf("printed.txt")))
        End Sub

        <Fact>
        Public Sub PrintOutLeavesOutToBelowFrom()
            BookWith("one", "two", "three")
            ' With To below From, printing runs from sheet 2 to the last; app.Worksheets are those
            ' of the active book BookWith just made.
            app.Worksheets.PrintOut(2, 1, printToFile:=True, prToFileName:=PathOf("a.txt"))
            Assert.Equal("two" & vbLf & "three" & vbLf, IO.File.ReadAllText(PathOf("a.txt")))
            app.Worksheets.PrintOutEx(3, 1, printToFile:=True, prToFileName:=PathOf("b.txt"))
            Assert.Equal("three" & vbLf, IO.File.ReadAllText(PathOf("b.txt")))
            app.Worksheets.PrintOutEx(1, 1, printToFile:=True, prToFileName:=PathOf("c.txt"))
            Assert.Equal("one" & vbLf, IO.File.ReadAllText(PathOf("c.txt")))
        End Sub

        <Fact>
        Public Sub BeforeWinsOverAfterWhenPlacingSheets()
            Dim other = BookWith("z")
            Dim book = BookWith("a", "b")
            Dim a = book.Worksheets("a"), b = book.Worksheets("b")
            ' Before wins each time: s and w land before a, giving s,w,a,b; b's copy goes before a
            ' and a moves before s, giving a,s,w,b (2),b. With other active, app.Sheets is its one
            ' sheet z, copied in before a.
            app.Sheets.Add(before:=a, after:=b).Name = "s"
            book.Worksheets.Add(before:=a, after:=b).Name = "w"
            b.Copy(before:=a, after:=b)
            a.Move(before:=book.Worksheets(1), after:=b)
            other.Activate()
            app.Sheets.Copy(before:=a, after:=b)
            Assert.Equal("z,a,s,w,b (2),b", Order(book))
        End Sub

        <Fact>
        Public Sub BlankNamesAreLeftOut()
            Dim book = BookWith("kept")
            Dim sheet = book.Worksheets(1)
            ' A whitespace second cell is ignored, leaving A1:B2 with 4 cells; the reversed pair
            ' B2, A1 spans the same block.
            Assert.Equal(4, sheet.Range("A1:B2", " ").Count)
            Assert.Equal(4, sheet.Range("B2", "A1").Count)
            book.SaveAs(PathOf("named.xlsx"))
            sheet.Range("A1").Value = "saved"
            ' A blank file name leaves the book at named.xlsx.
            book.SaveAs(" ")
            Assert.Equal(PathOf("named.xlsx"), book.FullName)
            sheet.Range("A1").Value = "copied"
            book.SaveCopyAs("")
            Assert.Equal("copied", app.Workbooks.Open(PathOf("named.xlsx")).Worksheets(1).Range("A1").Value)
        End Sub
    End Class

End Namespace

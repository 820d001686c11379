' Usage: Example.exe <book.xlsx> <text> <value> [<value> ...]
' Writes the values under the heading "Value" into a new workbook through Excel and saves it at the
' path given, reads that sheet back as a table through ADO, then engraves the text into a new
' pattern in PowerMILL and prints the pattern's size. Run with ODBCSYSINI pointing at stubs/ADODB.

Module Example

    Sub Main(ByVal args As String())
        Dim file As String = IO.Path.GetFullPath(args(0))
        Dim excel = MSOffice.Excel.Application.ConnectToNew()
        Dim book = excel.Workbooks.Add()
        Dim sheet = book.Worksheets(1)
        sheet.Range("A1").Value = "Value"
        For i = 2 To args.Length - 1
            sheet.Range("A" & i).Value = args(i)
        Next
        book.SaveAs(file)
        Dim table As String = "[" & sheet.Name & "$]"
        excel.Quit()

        Dim db As New MSOffice.ADODB.Connection()
        db.OpenExcel(file)
        Dim rows As New MSOffice.ADODB.Recordset()
        rows.ActiveConnection = db
        rows.Open("SELECT * FROM " & table)
        Do While Not rows.EOF
            Console.WriteLine(table & " row: " & rows("Value"))
            rows.MoveNext()
        Loop
        rows.Close()
        db.Close()

        Dim pm As New VELTELIO.PowerMILL.Application()
        pm.ConnectToNew()
        Dim pattern = pm.Project.Patterns.CreatePattern()
        pattern.InsertSketch()
        pattern.WriteText(New Double() {0, 0, 0}, 10, 6, args(1))
        pattern.QuitSketch()
        Dim x0, x1, y0, y1, z0, z1 As Double
        If pm.Project.GetEntitySize(EntityType.pmPattern, pattern.Name, x0, x1, y0, y1, z0, z1) Then
            Console.WriteLine("Pattern " & pattern.Name & ": X " & x0 & " to " & x1 & ", Y " & y0 & " to " & y1 & ", Z " & z0 & " to " & z1)
        End If
        pm.Quit()
    End Sub

End Module

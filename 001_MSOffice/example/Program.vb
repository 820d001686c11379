' Writes a small stock sheet through Excel, saves it, then queries it through ADO.
' Run with ODBCSYSINI pointing at stubs/ADODB (see the README).
Module Example

    Sub Main()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "stock.xlsx")
        Dim excel = MSOffice.Excel.Application.ConnectToNew()
        Dim book = excel.Workbooks.Add()
        Dim sheet = book.Worksheets(1)
        sheet.Name = "Stock"
        sheet.Range("A1:B4").Value = New Object(,) {{"Item", "Qty"}, {"Bolt", 12}, {"Nut", 3}, {"Washer", 40}}
        sheet.Range("A5").Value = "Total"
        sheet.Range("B5").Formula = "=SUM(B2:B4)"
        Console.WriteLine("Total quantity: " & sheet.Range("B5").Value)
        book.SaveAs(file)
        excel.Quit()

        Dim db As New MSOffice.ADODB.Connection()
        db.OpenExcel(file)
        Dim rows As New MSOffice.ADODB.Recordset()
        rows.ActiveConnection = db
        rows.Open("SELECT Item, Qty FROM [Stock$] WHERE Qty > 5")
        Do While Not rows.EOF
            Console.WriteLine(rows("Item") & ": " & rows("Qty"))
            rows.MoveNext()
        Loop
        rows.Close()
        db.Close()
    End Sub

End Module

Imports NPOI.HSSF.UserModel
Imports Xunit

''' <summary>The site's jobs, run against the started site loaded with TestData.sql.</summary>
Public Class SiteTests
    ''' <summary>
    ''' xUnit builds a new SiteTests for each test, so each test gets its own Browser, cookie and
    ''' session.
    ''' </summary>
    Private ReadOnly b As New Browser

    <Fact>
    Public Sub WebForm1Button2AddsFourNumberedRowsOfTextBoxes()
        b.Open("WebForm1.aspx")
        b.Post("Button2")
        ' Each row shows only its number, because stripping the tags leaves nothing of the text
        ' box cells.
        Assert.Equal({"1|", "2|", "3|", "4|"}, b.Table("TableCtrl"))
        For i = 1 To 4
            Assert.Contains($"name=""TB0{i}""", b.Html)
        Next
    End Sub

    <Fact>
    Public Sub WebForm1Button3ListsOnlyTheYear99PaymentDetails()
        b.Open("WebForm1.aspx")
        b.Post("Button3")
        ' Skip(1) drops the header row, so only data rows are compared.
        Assert.Equal({"99|P99001|A01|文具|舊年度|111", "99|P99002|B02|書籍|舊年度|222"}, b.Table("GridView1").Skip(1))
    End Sub

    <Fact>
    Public Sub WebForm2ListsThePaymentDetails()
        b.Open("WebForm2.aspx")
        ' Seven rows are the header plus six detail rows.
        Assert.Equal(7, b.Table("GridView1").Length)
        Assert.Contains("115|P115004|C03|文具|獎狀|20", b.Table("GridView1"))
    End Sub

    <Theory, InlineData("FrmPrint01.aspx"), InlineData("FrmPrint01.aspx?MenuID=99")>
    Public Sub WithoutAKnownMenuOnlyTheNoRightsAlertIsShown(url As String)
        ' Trim removes the whitespace around the script, and the whole response must be only the
        ' alert, both without a MenuID and with an unknown one.
        Assert.Equal("<script type=""text/javascript"">alert('您沒有權限進入此單元。');</script>", b.Open(url).Trim())
    End Sub

    <Fact>
    Public Sub ARuleSetsThePickersAndListsTheUnitsSums()
        b.Open("FrmPrint01.aspx?MenuID=10")
        Assert.Equal("傳票號碼", b.Options("UCSelect$LBUnSelect"))
        Assert.Equal("預算單位,金額", b.Options("UCSelect$LBSelect"))
        ' The disabled attribute shows that the rule made the group picker read-only, and UCOrder
        ' does not appear in the page at all.
        Assert.Contains("name=""UCGroup$BtnAdd"" value=""加入 >"" disabled", b.Html)
        Assert.DoesNotContain("UCOrder", b.Html)
        Assert.Equal("A01", b.Options("UCWhere$DDLBgtDep"))
        ' The read-only group picker can't be changed; the hidden order picker keeps its default.
        b.Post("UCGroup$BtnAdd", "UCGroup$LBUnSelect", "會計科目")
        b.Post("BtnList")
        Assert.Equal({"預算單位|金額", "A01|150"}, b.Table("GridView1"))
    End Sub

    <Fact>
    Public Sub WithoutARuleThePickersOfferTheFlaggedFields()
        b.Open("FrmPrint01.aspx?MenuID=20")
        Assert.Equal("傳票號碼,預算單位,會計科目,摘要,金額", b.Options("UCSelect$LBUnSelect"))
        Assert.Equal("預算單位,會計科目", b.Options("UCGroup$LBUnSelect"))
        Assert.Equal("傳票號碼,預算單位,會計科目,金額", b.Options("UCOrder$LBUnSelect"))
        ' The leading comma comes from the empty value of the 全部 entry that is inserted first when
        ' every department is loaded.
        Assert.Equal(",A01,B02,C03,D04", b.Options("UCWhere$DDLBgtDep"))
    End Sub

    <Fact>
    Public Sub PickedFieldsOrderAndDepartmentShapeTheList()
        b.Open("FrmPrint01.aspx?MenuID=20")
        b.Post("UCSelect$BtnAdd", "UCSelect$LBUnSelect", "傳票號碼", "UCSelect$LBUnSelect", "金額")
        b.Post("UCOrder$BtnAdd", "UCOrder$LBUnSelect", "金額")
        b.Post("BtnList")
        ' Ordering by 金額 sorts ascending: 20, 50, 100, 300.
        Assert.Equal({"傳票號碼|金額", "P115004|20", "P115002|50", "P115001|100", "P115003|300"}, b.Table("GridView1"))
        b.Post("UCSelect$BtnDel", "UCSelect$LBSelect", "金額")
        b.Post("BtnList", "UCWhere$DDLBgtDep", "B02")
        ' Only 傳票號碼 is still chosen, and filtering on B02 leaves one detail row.
        Assert.Equal({"傳票號碼", "P115003"}, b.Table("GridView1"))
        b.Post("BtnList", "UCWhere$DDLBgtDep", "D04")
        ' D04 is offered in the list but matches no details, so the no-data alert is written
        ' instead.
        Assert.Contains("alert('本條件查無資料。')", b.Html)
    End Sub

    <Fact>
    Public Sub BtnPrintDownloadsTheListedRowsAsXls()
        b.Open("FrmPrint01.aspx?MenuID=20")
        b.Post("UCSelect$BtnAdd", "UCSelect$LBUnSelect", "傳票號碼", "UCSelect$LBUnSelect", "金額")
        Dim response = b.Post("BtnPrint", "UCWhere$DDLBgtDep", "A01")
        Assert.Equal("PayList.xls", response.Content.Headers.ContentDisposition.FileName)
        Dim sheet = New HSSFWorkbook(response.Content.ReadAsStream()).GetSheetAt(0)
        ' LastRowNum 2 is the header in row 0 plus two A01 rows. Row 2 holds P115002, and its
        ' amount is a numeric cell because ShowExcel writes numbers as doubles.
        Assert.Equal(2, sheet.LastRowNum)
        Assert.Equal("傳票號碼|金額", sheet.GetRow(0).GetCell(0).StringCellValue & "|" & sheet.GetRow(0).GetCell(1).StringCellValue)
        Assert.Equal("P115002", sheet.GetRow(2).GetCell(0).StringCellValue)
        Assert.Equal(50, sheet.GetRow(2).GetCell(1).NumericCellValue)
    End Sub
End Class

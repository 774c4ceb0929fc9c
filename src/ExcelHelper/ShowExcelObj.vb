Imports System.Data
Imports System.IO
Imports System.Web
Imports NPOI.HSSF.UserModel

Namespace Global.ExcelHelper

    Public Class ShowExcelObj
        ''' <summary>Sends the table as an .xls download under the given file name and ends the response.</summary>
        Public Shared Sub ShowExcel(ByVal parDT As DataTable, ByVal parFileName As String, ByVal parArg3 As Object, ByVal parArg4 As Object, ByVal parArg5 As Object, ByVal parArg6 As Object, ByVal parArg7 As Object, ByVal parArg8 As Object, ByVal parArg9 As Object, ByVal parArg10 As Object, ByVal parArg11 As Object, ByVal parArg12 As Object)
            ' HSSF writes the binary .xls format that the content type below announces. Column
            ' names fill row 0 and data starts at row 1, so a two-row table ends with LastRowNum
            ' 2.
            Dim wb As New HSSFWorkbook
            Dim sheet = wb.CreateSheet()
            Dim row = sheet.CreateRow(0)
            For c As Integer = 0 To parDT.Columns.Count - 1
                row.CreateCell(c).SetCellValue(parDT.Columns(c).ColumnName)
            Next
            For r As Integer = 0 To parDT.Rows.Count - 1
                row = sheet.CreateRow(r + 1)
                For c As Integer = 0 To parDT.Columns.Count - 1
                    Dim objValue As Object = parDT.Rows(r)(c)
                    ' Strings stay text even when they look numeric, and other numeric values are
                    ' stored as doubles. DBNull and any other non-numeric value leave the cell
                    ' unset.
                    If TypeOf objValue Is String Then
                        row.CreateCell(c).SetCellValue(CStr(objValue))
                    ElseIf IsNumeric(objValue) Then
                        row.CreateCell(c).SetCellValue(CDbl(objValue))
                    End If
                Next
            Next
            Dim ms As New MemoryStream
            wb.Write(ms)
            With HttpContext.Current.Response
                .Clear()
                .ContentType = "application/vnd.ms-excel"
                ' The name is URL-encoded so that non-ASCII file names survive in the header.
                .AddHeader("Content-Disposition", "attachment; filename=" & HttpUtility.UrlEncode(parFileName))
                .BinaryWrite(ms.ToArray)
                ' Response.End stops the request here, so no page markup follows the file bytes
                ' and the caller's code after this call does not run. Arguments 3 to 12 are
                ' ignored.
                .End()
            End With
        End Sub
    End Class

End Namespace

' Handles two button clicks on a web page. One appends four numbered rows to a table control, each
' with a text box in its second cell. The other gets a query from a SQL builder, runs it with one
' year parameter and binds the returned table to a grid. The handlers share no state.
Imports ToolsFun
Imports System.Data
Imports System.Data.SqlClient
Imports AppCtrlSearch
Public Class WebForm1
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    Protected Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        Dim rowIndex As Integer = 0
        Dim cell As HtmlControls.HtmlTableCell
        Dim row As HtmlControls.HtmlTableRow
        Dim tb As WebControls.TextBox

        ' The test comes after the body, so rows 1 through 4 are added.
        Do
            row = New HtmlControls.HtmlTableRow
            cell = New HtmlControls.HtmlTableCell()
            row.Cells.Add(cell)
            cell = New HtmlControls.HtmlTableCell()
            row.Cells.Add(cell)

            tb = New WebControls.TextBox
            ' Format pads to two digits, giving IDs TB01 through TB04.
            tb.ID = "TB" & Format(rowIndex + 1, "0#")
            row.Cells(0).InnerText = rowIndex + 1
            row.Cells(1).Controls.Add(tb)

            TableCtrl.Rows.Add(row)
            rowIndex = rowIndex + 1
        Loop While (rowIndex < 4)

    End Sub

    Protected Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        Dim tb As DataTable
        Dim Cmd As New SqlCommand
        Dim sql As String
        sql = DB.ActBaseSQL.DAT.ActData.GetPayDetailSQL(Nothing, Nothing, 9, 99, True, True, True, True, True, Nothing, 5, Nothing)

        With Cmd
            .CommandText = sql
            .CommandType = CommandType.Text
            .Parameters.Add(New SqlParameter("@acmYear", SqlDbType.SmallInt, 0))
            ' Same value 99 as the fourth argument passed to the SQL builder.
            Cmd.Parameters("@acmYear").Value = 99
        End With

        tb = MsDbFun.GetDbTable(Cmd, Nothing, Nothing, Nothing)
        With GridView1
            .DataSource = tb
            .DataBind()

        End With

    End Sub
End Class

Imports System.Data
Imports System.Data.SqlClient
Imports ToolsFun.MsDbFun

Namespace Global.DB.SystemData.DAT

    Public Module SysDataDT
        ''' <summary>The menu row's columns by name; an empty list when there is no such menu.</summary>
        Public Function GetMenuModeDT(ByVal parMenuID As String, ByVal parConn As SqlConnection) As SortedList
            ' parConn is ignored; GetDbTable opens its own connection.
            Dim cmd As New SqlCommand("SELECT * FROM [SysMenu] WHERE [PK_MnuNo]=@MnuNo")
            cmd.Parameters.AddWithValue("@MnuNo", parMenuID)
            Dim dtbA As DataTable = GetDbTable(cmd, Nothing, Nothing, Nothing)
            Dim htR As New SortedList
            ' Only the first row is copied. An unknown menu gives an empty list rather than
            ' Nothing, so a caller can test Count.
            If dtbA.Rows.Count > 0 Then
                For Each col As DataColumn In dtbA.Columns
                    htR(col.ColumnName) = dtbA.Rows(0)(col)
                Next
            End If
            Return htR
        End Function
    End Module

End Namespace

Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports ToolsFun.MsDbFun

Namespace Global.DB.ActDataSearch.DAT

    Public Module ActSearchFun
        ''' <summary>The search rule's rows; FullFieldValue is the comma list of the fields each row offers.</summary>
        Public Function GetSeaRuleDataDT(ByVal parRuleNo As Integer, ByVal parArg2 As Object, ByVal parArg3 As Object, ByVal parArg4 As Object, ByVal parArg5 As Object, ByVal parArg6 As Object) As DataTable
            ' FullFieldValue repeats srdFieldValue under a second name. An unknown rule number
            ' gives an empty table, not an error.
            Dim cmd As New SqlCommand("SELECT *, [srdFieldValue] AS [FullFieldValue] FROM [SeaRuleData] WHERE [srdRuleNo]=@RuleNo")
            cmd.Parameters.AddWithValue("@RuleNo", parRuleNo)
            Return GetDbTable(cmd, Nothing, Nothing, Nothing)
        End Function

        ''' <summary>The searchable fields with their select, group and order flags.</summary>
        Public Function GetSearchFieldDataDT(ByVal parArg1 As Object, ByVal parArg2 As Object, ByVal parArg3 As Object, ByVal parArg4 As Object, ByVal parArg5 As Object, ByVal parArg6 As Object, ByVal parArg7 As Object, ByVal parArg8 As Object, ByVal parArg9 As Object, ByVal parArg10 As Object, ByVal parArg11 As Object, ByVal parArg12 As Object, ByVal parArg13 As Object) As DataTable
            ' Every argument is ignored; all searchable fields come back in seaSortNo order.
            Return GetDbTable(New SqlCommand("SELECT * FROM [SearchField] ORDER BY [seaSortNo]"), Nothing, Nothing, Nothing)
        End Function

        ''' <summary>The year's payment details with the chosen columns; with group fields the other chosen fields are summed.</summary>
        Public Function GetSearchDT(ByVal parYear As Integer, ByVal parSelectField As String, ByVal parOrderField As String, ByVal parGroupField As String, ByVal parWhereSql As String) As DataTable
            ' FieldArray brackets the group and select names alike, so Contains compares bracketed
            ' forms. For example, group "預算單位" with select "預算單位,金額" builds SELECT
            ' [預算單位],SUM([金額]) AS [金額] … GROUP BY [預算單位].
            Dim lstGroup As New List(Of String)(FieldArray(parGroupField))
            Dim lstSelect As New List(Of String)
            For Each strField As String In FieldArray(parSelectField)
                If lstGroup.Count = 0 OrElse lstGroup.Contains(strField) Then
                    lstSelect.Add(strField)
                Else
                    ' Once there are group fields, every chosen field that is not grouped is
                    ' summed under its own name, so SQL Server only accepts numeric fields here. A
                    ' group field that is not chosen still groups but is not returned.
                    lstSelect.Add("SUM(" & strField & ") AS " & strField)
                End If
            Next
            Dim strSql As String = "SELECT " & IIf(lstSelect.Count = 0, "*", Join(lstSelect.ToArray, ",")) & " FROM [ActPayDetail] WHERE [acmYear]=@acmYear"
            ' parWhereSql is appended as raw SQL and must be a complete condition, such as
            ' UCWhere's "[預算單位]='A01'". An empty string adds nothing.
            If parWhereSql <> "" Then strSql &= " AND " & parWhereSql
            If lstGroup.Count > 0 Then strSql &= " GROUP BY " & Join(lstGroup.ToArray, ",")
            ' Order fields sort ascending, in the order they are listed.
            If parOrderField <> "" Then strSql &= " ORDER BY " & Join(FieldArray(parOrderField), ",")
            Dim cmd As New SqlCommand(strSql)
            ' The year is the only bound parameter, sent as a smallint.
            cmd.Parameters.Add("@acmYear", SqlDbType.SmallInt).Value = parYear
            Return GetDbTable(cmd, Nothing, Nothing, Nothing)
        End Function

        ''' <summary>A comma list of field names as bracketed names.</summary>
        Private Function FieldArray(ByVal parFieldList As String) As String()
            Dim lstR As New List(Of String)
            For Each strField As String In Split(parFieldList & "", ",")
                ' Blank entries and surrounding spaces are dropped, so " 金額,,預算單位" gives [金額] and
                ' [預算單位], and Nothing gives an empty array. Names are bracketed but not escaped.
                If Trim(strField) <> "" Then lstR.Add("[" & Trim(strField) & "]")
            Next
            Return lstR.ToArray
        End Function
    End Module

End Namespace

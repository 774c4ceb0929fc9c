Namespace Global.DB.ActBaseSQL.DAT

    Public Module ActData
        ''' <summary>The payment-detail query; the caller adds the year as @acmYear.</summary>
        Public Function GetPayDetailSQL(ByVal parArg1 As Object, ByVal parArg2 As Object, ByVal parArg3 As Object, ByVal parYear As Object, ByVal parArg5 As Object, ByVal parArg6 As Object, ByVal parArg7 As Object, ByVal parArg8 As Object, ByVal parArg9 As Object, ByVal parArg10 As Object, ByVal parArg11 As Object, ByVal parArg12 As Object) As String
            ' Every argument is ignored, even parYear. The caller must add @acmYear to the
            ' command, or the query fails; rows come back sorted by 傳票號碼.
            Return "SELECT * FROM [ActPayDetail] WHERE [acmYear]=@acmYear ORDER BY [傳票號碼]"
        End Function
    End Module

End Namespace

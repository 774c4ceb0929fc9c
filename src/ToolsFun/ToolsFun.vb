Imports System.Configuration
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web

Namespace Global.ToolsFun

    Public Module WebMsgFun
        ''' <summary>Writes an alert straight to the response.</summary>
        Public Sub Show(ByVal parMsg As String)
            HttpContext.Current.Response.Write("<script type=""text/javascript"">alert('" & parMsg & "');</script>")
        End Sub
    End Module

    Public Module MsDbFun
        ''' <summary>Runs the command on the ActData connection string of Web.config and returns its rows.</summary>
        Public Function GetDbTable(ByVal parCmd As SqlCommand, ByVal parConn As SqlConnection, ByVal parTrans As SqlTransaction, ByVal parTableName As String) As DataTable
            Dim dtbR As New DataTable
            Using cn As New SqlConnection(ConfigurationManager.ConnectionStrings("ActData").ConnectionString)
                parCmd.Connection = cn
                Using da As New SqlDataAdapter(parCmd)
                    da.Fill(dtbR)
                End Using
            End Using
            Return dtbR
        End Function
    End Module

End Namespace

Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports ToolsFun.MsDbFun

Namespace Global.AppCtrlSearch

    ''' <summary>The search condition: a budget department.</summary>
    Public Class UCWhere
        Inherits System.Web.UI.UserControl

        Public strCtrlDefModFlag As String
        ''' <summary>"1" offers every department and an entry for all; else only the session's unit.</summary>
        Public strLoadAllBgtDepData As String

        Protected WithEvents DDLBgtDep As DropDownList

        Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            If IsPostBack Then Return
            Dim cmd As New SqlCommand("SELECT [bgtDepCode], [bgtDepName] FROM [BgtDep]")
            If strLoadAllBgtDepData <> "1" Then
                cmd.CommandText &= " WHERE [bgtDepCode]=@UnitNo"
                cmd.Parameters.AddWithValue("@UnitNo", CStr(Session("Default_UnitNo")))
            End If
            cmd.CommandText &= " ORDER BY [bgtDepCode]"
            DDLBgtDep.DataSource = GetDbTable(cmd, Nothing, Nothing, Nothing)
            DDLBgtDep.DataBind()
            If strLoadAllBgtDepData = "1" Then DDLBgtDep.Items.Insert(0, New ListItem("全部", ""))
        End Sub

        ''' <summary>The condition on the chosen department for GetSearchDT, or "" for all.</summary>
        Public Function GetAllWhereSql() As String
            If DDLBgtDep.SelectedValue = "" Then Return ""
            Return "[預算單位]='" & Replace(DDLBgtDep.SelectedValue, "'", "''") & "'"
        End Function
    End Class

End Namespace

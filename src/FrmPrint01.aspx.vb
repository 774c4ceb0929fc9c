Imports System.Data
Imports DB.SystemData.DAT.SysDataDT
Imports ToolsFun.WebMsgFun
Imports System.Data.SqlClient
Imports DB.ActDataSearch.DAT
Imports System.Web.UI.WebControls

Partial Class FrmPrint01
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Year sent to ActSearchFun.GetSearchDT by GetDataDT; it is filled from the session in
    ''' Page_Load.
    ''' </summary>
    Private intDefYear As Integer
    Private intDefMonth As Integer
    ''' <summary>
    ''' Value of the mod entry in the menu mode string; it is forwarded to the where control, and
    ''' "2" also sets strLoadAllBgtDepData to "1".
    ''' </summary>
    Private strModFlag As String
    Private strDefDepCode As String
    ''' <summary>
    ''' Rule number from the menu mode string; it starts empty, so a menu without a ruleno entry
    ''' ends up as rule "0" after the Val step in Page_Load.
    ''' </summary>
    Private strRuleNo As String = ""
    ''' <summary>
    ''' Typed references to the page's display, order and group list controls, set in Page_Load so
    ''' that the button handlers can read the user's choices.
    ''' </summary>
    Dim objUCSelect, objUCOrder, objUCGroup As AppCtrlSearch.UCSelect
    Dim objUCWhere As AppCtrlSearch.UCWhere
    ''' <summary>
    ''' Report file name from the RptName menu entry, rebuilt on each request because a new page
    ''' instance serves each one.
    ''' </summary>
    Dim strRptName As String
    Dim strMenuID As String
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' CInt of a missing session entry yields 0 rather than failing.
        intDefYear = CInt(Session("Default_Year"))
        intDefMonth = CInt(Session("Default_Month"))
        strDefDepCode = CStr(Session("Default_UnitNo"))

        ' These casts run on every load, before any button handler, which is why GetDataDT can
        ' rely on the four references.
        objUCSelect = CType(Me.UCSelect, AppCtrlSearch.UCSelect)
        objUCOrder = CType(Me.UCOrder, AppCtrlSearch.UCSelect)
        objUCGroup = CType(Me.UCGroup, AppCtrlSearch.UCSelect)
        objUCWhere = CType(Me.UCWhere, AppCtrlSearch.UCWhere)


        ' Comparing with Nothing treats an empty MenuID the same as a missing one, so both go to
        ' the no-permission branch.
        strMenuID = Request.QueryString("MenuID")
        If strMenuID <> Nothing Then
            Dim htMenuMode As SortedList
            htMenuMode = GetMenuModeDT(strMenuID, Nothing)

            ' A menu ID with no matching record comes back without PK_MnuNo; appending an empty
            ' string turns that missing value into "", so the request is refused.
            If htMenuMode("PK_MnuNo") & "" = "" Then
                Show("您沒有權限進入此單元。")
                ' Response.End stops the request here, so none of the setup below runs for a
                ' refused user.
                Response.End()
            Else
                ' mnuMode is a list of key=value pairs joined by &, and keys match
                ' case-insensitively; for example "mod=2&RuleNo=5&RptName=Summary" sets strModFlag
                ' to "2", strRuleNo to "5" and strRptName to "Summary", and unknown keys are
                ' ignored.
                Dim strMnuMode() As String = Split(CStr(htMenuMode("mnuMode") & ""), "&")
                For i As Integer = 0 To UBound(strMnuMode)
                    If LCase(Split(strMnuMode(i), "=")(0)) = "mod" Then
                        strModFlag = Split(strMnuMode(i), "=")(1)
                    ElseIf LCase(Split(strMnuMode(i), "=")(0)) = LCase("ruleno") Then
                        strRuleNo = Split(strMnuMode(i), "=")(1)
                    ElseIf LCase(Split(strMnuMode(i), "=")(0)) = LCase("RptName") Then
                        strRptName = Split(strMnuMode(i), "=")(1)
                    ElseIf LCase(Split(strMnuMode(i), "=")(0)) = LCase("HisListFlag") Then

                    End If
                Next
            End If
        Else
            Show("您沒有權限進入此單元。")
            Response.End()
        End If
        ' Val keeps only a leading number, so "" becomes "0" and "12abc" becomes "12", which gives
        ' the later CInt a numeric string.
        strRuleNo = CStr(Val(strRuleNo))
        With objUCWhere
            .strCtrlDefModFlag = strModFlag
            ' Only mode "2" sets strLoadAllBgtDepData to "1"; any other value, including a missing
            ' mod entry, gives "0".
            If strModFlag = "2" Then
                .strLoadAllBgtDepData = "1"
            Else
                .strLoadAllBgtDepData = "0"
            End If
        End With

        ' The list controls are configured only on the first request; postbacks skip this block
        ' entirely.
        If IsPostBack = False Then
            Dim strDefSelectFieldList As String = ""
            Dim strDefGroupFieldList As String = ""
            Dim strDefOrderFieldList As String = ""

            ' When the rule has rows, each list is built from the rule row whose srdFieldName
            ' names that list; with no rows, all three lists fall back to the general search field
            ' table below.
            Dim dtSeaRule As DataTable = ActSearchFun.GetSeaRuleDataDT(CInt(strRuleNo), Nothing, Nothing, Nothing, Nothing, Nothing)

            ' These two values are reused for the display, group and order sections in turn; each
            ' section's Else resets them, so one section's settings never carry into the next.
            Dim bolShowFlag As Boolean = False
            Dim strReadFlag As String = "0"
            If dtSeaRule.Rows.Count > 0 Then
                With dtSeaRule.DefaultView
                    Dim strFieldValue() As String
                    .RowFilter = "srdFieldName='[顯示欄位]'"
                    If .Count > 0 Then  '有設定帶出來的預設值
                        strDefSelectFieldList = CStr(.Item(0)("srdSelectValue") & "")
                        ' Val turns an empty or non-numeric flag into 0, so only a nonzero
                        ' srdShowFlag makes the control visible.
                        bolShowFlag = IIf(Val(.Item(0)("srdShowFlag") & "") = 0, False, True)
                        strReadFlag = CStr(Val(.Item(0)("srdReadFlag") & ""))
                        ' FullFieldValue holds the candidate fields separated by commas, and
                        ' ArrayToDataTable turns them into a one-column table.
                        strFieldValue = .Item(0)("FullFieldValue").ToString.Split(","c)
                        With Me.objUCSelect
                            .SetLBTitle = "顯示欄位"
                            .SetUnSelectDataSource(ArrayToDataTable(strFieldValue))
                            .SelectFieldVal = strDefSelectFieldList
                            .UCReadFlag = CInt(strReadFlag)
                        End With
                    Else
                        bolShowFlag = False
                        strReadFlag = "0"
                    End If

                    ' This is applied whether or not a rule row was found, so a list with no row
                    ' in the rule is hidden and left with read flag 0.
                    With Me.objUCSelect
                        .Visible = bolShowFlag
                        .UCReadFlag = CInt(strReadFlag)
                    End With

                    ' Setting RowFilter replaces the previous filter on the same view, so .Item(0)
                    ' now refers to the group row.
                    .RowFilter = "srdFieldName='[群組欄位]'"
                    If .Count > 0 Then  '有設定帶出來的預設值
                        strDefGroupFieldList = CStr(.Item(0)("srdSelectValue") & "")
                        bolShowFlag = IIf(Val(.Item(0)("srdShowFlag") & "") = 0, False, True)
                        strReadFlag = CStr(Val(.Item(0)("srdReadFlag") & ""))
                        strFieldValue = .Item(0)("FullFieldValue").ToString.Split(","c)
                        With Me.objUCGroup
                            .SetLBTitle = "群組欄位"
                            .SetUnSelectDataSource(ArrayToDataTable(strFieldValue))
                            .SelectFieldVal = strDefGroupFieldList
                            .UCReadFlag = CInt(strReadFlag)
                        End With
                    Else
                        bolShowFlag = False
                        strReadFlag = "0"
                    End If
                    With Me.objUCGroup
                        .Visible = bolShowFlag
                        .UCReadFlag = CInt(strReadFlag)
                    End With

                    .RowFilter = "srdFieldName='[排序欄位]'"
                    If .Count > 0 Then  '有設定帶出來的預設值
                        strDefOrderFieldList = CStr(.Item(0)("srdSelectValue") & "")
                        bolShowFlag = IIf(Val(.Item(0)("srdShowFlag") & "") = 0, False, True)
                        strReadFlag = CStr(Val(.Item(0)("srdReadFlag") & ""))
                        strFieldValue = .Item(0)("FullFieldValue").ToString.Split(","c)
                        With Me.objUCOrder
                            .SetLBTitle = "排序欄位"
                            .SetUnSelectDataSource(ArrayToDataTable(strFieldValue))
                            .SelectFieldVal = strDefOrderFieldList
                            .UCReadFlag = CInt(strReadFlag)
                        End With
                    Else
                        bolShowFlag = False
                        strReadFlag = "0"
                    End If
                    With Me.objUCOrder
                        .Visible = bolShowFlag
                        .UCReadFlag = CInt(strReadFlag)
                    End With
                End With
            Else
                ' Without rule rows the default lists are empty and the read flag stays "0";
                ' Visible is not set here, so the controls keep the visibility they already have.
                Dim dtSeaField As DataTable = ActSearchFun.GetSearchFieldDataDT(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                ' IsNull maps a null flag to '0', so only fields whose seaSelectFlag is exactly
                ' '1' are offered; the group and order filters below work the same way with their
                ' own flags.
                dtSeaField.DefaultView.RowFilter = " IsNull(seaSelectFlag, '0')='1' "
                With Me.objUCSelect
                    .SetLBTitle = "顯示欄位"
                    .SetUnSelectDataSource(dtSeaField.DefaultView)
                    .SelectFieldVal = strDefSelectFieldList
                    .UCReadFlag = CInt(strReadFlag)
                End With

                dtSeaField.DefaultView.RowFilter = " IsNull(seaGroupFlag, '0')='1'"
                With Me.objUCGroup
                    .SetLBTitle = "群組欄位"
                    .SetUnSelectDataSource(dtSeaField.DefaultView)
                    .SelectFieldVal = strDefGroupFieldList
                    .UCReadFlag = CInt(strReadFlag)
                End With

                dtSeaField.DefaultView.RowFilter = " IsNull(seaOrderFlag, '0')='1'"
                With Me.objUCOrder
                    .SetLBTitle = "排序欄位"
                    .SetUnSelectDataSource(dtSeaField.DefaultView)
                    .SelectFieldVal = strDefOrderFieldList
                    .UCReadFlag = CInt(strReadFlag)
                End With
            End If

        End If
    End Sub

    Private Sub GridView1_RowCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowCreated
    End Sub

    Protected Sub GridView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.SelectedIndexChanged
    End Sub

    Private Sub SetGridColFormat(ByRef parGrid As GridView, ByVal parDT As DataTable)
    End Sub

    ''' <summary>
    ''' Builds a single seaFieldName column with one trimmed row per element; for example "A, B ,C"
    ''' split on commas gives rows A, B and C, and an empty FullFieldValue gives one blank row.
    ''' </summary>
    Private Function ArrayToDataTable(ByVal parArrayData() As String) As DataTable
        Dim dtbA As New DataTable
        With dtbA
            .Columns.Add("seaFieldName")
        End With

        Dim rowA As DataRow
        For i As Integer = 0 To UBound(parArrayData)
            rowA = dtbA.NewRow
            ' Appending "" turns a Nothing element into an empty string before Trim.
            rowA("seaFieldName") = Trim(parArrayData(i) & "")
            dtbA.Rows.Add(rowA)
        Next

        Return dtbA
    End Function

    ''' <summary>
    ''' Shared by the list and print buttons so both run the same query, built from the current
    ''' selections of the three lists, the where clause from the where control, and the default
    ''' year.
    ''' </summary>
    Private Function GetDataDT() As DataTable
        Dim tmpSelectField As String = objUCSelect.SelectFieldVal
        Dim tmpGroupField As String = objUCGroup.SelectFieldVal
        Dim tmpOrderField As String = objUCOrder.SelectFieldVal
        Dim tmpWhere As String = objUCWhere.GetAllWhereSql
        Dim dtbR As DataTable
        dtbR = ActSearchFun.GetSearchDT(intDefYear, tmpSelectField, tmpOrderField, tmpGroupField, tmpWhere)

        Return dtbR
    End Function

    Protected Sub BtnList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnList.Click
        Dim dtbR As DataTable
        dtbR = GetDataDT()
        ' An empty result only shows a message, and the grid keeps whatever it displayed before.
        If dtbR.Rows.Count > 0 Then
            With GridView1
                .DataSource = dtbR
                .DataBind()
            End With
        Else
            Show("本條件查無資料。")
        End If


    End Sub

    Protected Sub BtnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        Dim dtbR As DataTable
        dtbR = GetDataDT()
        ' A name without any dot gets .xls appended, so "Summary" becomes "Summary.xls" while
        ' "Summary.xlsx" is left alone; an empty name is passed on unchanged.
        If strRptName <> "" Then
            If strRptName.IndexOf(".") = -1 Then
                strRptName = strRptName & ".xls"
            End If
        End If
        ' Unlike BtnList_Click, the table is passed on without checking for rows.
        ExcelHelper.ShowExcelObj.ShowExcel(dtbR, strRptName, Nothing, True, Nothing, True, Nothing, 1, 0, "1", Nothing, Nothing)
    End Sub

End Class
